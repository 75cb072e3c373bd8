/*
 * Attached properties that let XAML turn on file drag and drop for a control and name the object
 * that receives the files. Enabling it hooks the control's drag events. Entering and dragging over
 * set Show true on a target implementing IFileDragDropMouseEffect, and leaving sets it false. A
 * drop carrying file data clears Show and passes the file paths to the target's OnFileDrop.
 */
using System.Windows;
using System.Windows.Controls;

namespace MibeTra.Views
{
	public class FileDragDropHelper
	{
		/// <summary>
		/// Its change callback is what wires up the drag handlers; the handlers themselves never
		/// read this flag.
		/// </summary>
		public static readonly DependencyProperty IsFileDragDropEnabledProperty =
			DependencyProperty.RegisterAttached(
				"IsFileDragDropEnabled",
				typeof(bool),
				typeof(FileDragDropHelper),
				new PropertyMetadata(OnFileDragDropEnabled));

		public static bool GetIsFileDragDropEnabled(DependencyObject obj)
		{
			return (bool)obj.GetValue(IsFileDragDropEnabledProperty);
		}
		public static void SetIsFileDragDropEnabled(DependencyObject obj, bool value)
		{
			obj.SetValue(IsFileDragDropEnabledProperty, value);
		}
		public static readonly DependencyProperty FileDragDropTargetProperty =
			DependencyProperty.RegisterAttached(
				"FileDragDropTarget",
				typeof(object),
				typeof(FileDragDropHelper),
				null);

		public static bool GetFileDragDropTarget(DependencyObject obj)
		{
			return (bool)obj.GetValue(FileDragDropTargetProperty);
		}
		public static void SetFileDragDropTarget(DependencyObject obj, bool value)
		{
			obj.SetValue(FileDragDropTargetProperty, value);
		}
		private static void OnFileDragDropEnabled(DependencyObject d, DependencyPropertyChangedEventArgs e)
		{
			if (e.NewValue == e.OldValue)
				return;

			// Only Control instances get the handlers, so other dependency objects accept the
			// property with no effect.
			if (d is Control control)
			{
				control.Drop += OnDrop;
				control.DragEnter += Control_DragEnter;
				control.DragLeave += Control_DragLeave;
				control.DragOver += Control_DragOver;
			}
		}
		private static void Control_DragOver(object sender, DragEventArgs e)
		{
			if (!(sender is DependencyObject control))
				return;

			// A target that does not implement IFileDragDropMouseEffect gives null here and shows
			// no highlight.
			IFileDragDropMouseEffect view = control.GetValue(FileDragDropTargetProperty) as IFileDragDropMouseEffect;
			if (view != null) view.Show = true;
		}
		private static void Control_DragLeave(object sender, DragEventArgs e)
		{
			if (!(sender is DependencyObject control))
				return;

			IFileDragDropMouseEffect view = control.GetValue(FileDragDropTargetProperty) as IFileDragDropMouseEffect;
			if (view != null) view.Show = false;
		}
		private static void Control_DragEnter(object sender, DragEventArgs e)
		{
			if (!(sender is DependencyObject control))
				return;

			IFileDragDropMouseEffect view = control.GetValue(FileDragDropTargetProperty) as IFileDragDropMouseEffect;
			if (view != null) view.Show = true;
		}

		private static void OnDrop(object _sender, DragEventArgs _dragEventArgs)
		{
			DependencyObject dependencyObject = _sender as DependencyObject;
			if (dependencyObject == null)
				return;

			object value = dependencyObject.GetValue(FileDragDropTargetProperty);

			// A target that is not an IFileDragDropTarget, including an unset or null one, makes
			// every drop throw, even a drop without file data.
			if (value is IFileDragDropTarget fileDragDropTarget)
			{
				// Drops without file data are ignored here and leave Show unchanged.
				if (_dragEventArgs.Data.GetDataPresent(DataFormats.FileDrop))
				{
					if (value is IFileDragDropMouseEffect effect) effect.Show = false;
					fileDragDropTarget.OnFileDrop((string[])_dragEventArgs.Data.GetData(DataFormats.FileDrop));
				}
			}
			else
			{
				throw new System.Exception("FileDragDropTarget object must be of type IFileDragDropTarget");
			}
		}
	}
}
