namespace CyraVik.WPF.Core
{
    /// <summary>
    /// A themed control: parents pass their theme and the Windows 11 look down to it.
    /// </summary>
    public interface ISSIControl
    {
        Theme_e Theme { get; set; }
        bool Windows11Style { get; set; }
    }

    /// <summary>
    /// A control that can be asked to take the keyboard focus.
    /// </summary>
    public interface IFocusable
    {
        void GainFocus();
    }
}
