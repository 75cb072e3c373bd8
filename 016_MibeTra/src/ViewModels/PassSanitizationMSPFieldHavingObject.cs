/*
 * Prism event carrying an MS Project PjFieldType value for sanitization.
 */
using Microsoft.Office.Interop.MSProject;
using Prism.Events;

namespace MibeTra.ViewModels
{
    public class PassSanitizationMSPFieldHavingObject : PubSubEvent<PjFieldType> { }
}
