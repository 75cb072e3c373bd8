/*
 * Prism event carrying the selected SanitizerProjectItemType tab.
 */
using Prism.Events;
using MibeTra.Models;

namespace MibeTra.ViewModels
{
    public class PassSelectedProjectItemTab : PubSubEvent<SanitizerProjectItemType> { }
}
