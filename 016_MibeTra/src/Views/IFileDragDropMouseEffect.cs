/*
 * A single read-write Show flag, which the browse page view model implements.
 */
namespace MibeTra.Views {
    public interface IFileDragDropMouseEffect {
        bool Show { get; set; }
    }
}
