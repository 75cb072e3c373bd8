/*
 * Holds the bindable display settings of one chat entry: its type, horizontal alignment, border
 * thickness, corner radius, pulsing flag and text. Each setter goes through Prism's SetProperty,
 * which stores the value and raises PropertyChanged only when the new value differs from the old
 * one.
 */
using Prism.Mvvm;
using System.Windows;

namespace MibeTra.Models
{
    public class CasperChat : BindableBase
    {
        private CasperChatType _chatType;
        private HorizontalAlignment _horizontalAlignment;
        /// <summary>
        /// Border thickness and corner radius are kept as whole numbers, not as WPF Thickness or
        /// CornerRadius structs.
        /// </summary>
        private int _borderThickness;
        private int _cornerRadius;
        private bool _isPulsing;
        private string _text;

        public CasperChatType ChatType
        {
            get { return _chatType; }
            set { SetProperty(ref _chatType, value); }
        }
        public HorizontalAlignment HorizontalAlignment
        {
            get { return _horizontalAlignment; }
            set { SetProperty(ref _horizontalAlignment, value); }
        }
        public int BorderThickness
        {
            get { return _borderThickness; }
            set { SetProperty(ref _borderThickness, value); }
        }
        public int CornerRadius
        {
            get { return _cornerRadius; }
            set { SetProperty(ref _cornerRadius, value); }
        }
        public bool IsPulsing
        {
            get { return _isPulsing; }
            set { SetProperty(ref _isPulsing, value); }
        }
        public string Text
        {
            get { return _text; }
            set { SetProperty(ref _text, value); }
        }
    }
}
