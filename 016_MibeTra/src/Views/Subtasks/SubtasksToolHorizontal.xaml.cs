/*
 * Builds the horizontal subtasks task pane from its XAML and sets its data context to a
 * SubtasksToolViewModel resolved from the Prism container after the content is loaded.
 */
using MibeTra.ViewModels.Subtasks;
using Prism.Ioc;
using System.Windows;
using System.Windows.Controls;
using CyraVik.WPF.Extended;

namespace MibeTra.Views.Subtasks
{
    /// <summary>
    /// Interaction logic for SubtasksToolHorizontal.xaml
    /// </summary>
    public partial class SubtasksToolHorizontal : SSIUserControl, ITaskPaneView
    {
        public SubtasksToolHorizontal() : base()
        {
            InitializeComponent();
            var _container = ContainerLocator.Container;
            DataContext = _container.Resolve<SubtasksToolViewModel>();
        }
    }
}
