/*
 * Prism event carrying a bool option about deleting the resource sheet.
 */
using Prism.Events;

namespace MibeTra.ViewModels
{
    public class PassDeleteResourceSheetOption : PubSubEvent<bool> { }
}
