/*
 * Callback that receives the paths of the files dropped on a view.
 */
namespace MibeTra.Views {
    public interface IFileDragDropTarget {
        void OnFileDrop(string[] filepaths);
    }
}
