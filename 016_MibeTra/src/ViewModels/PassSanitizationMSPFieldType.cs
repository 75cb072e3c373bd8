/*
 * Prism event carrying an MSPFieldDataType value used by sanitization.
 */
using MSProjectUtilities;
using Prism.Events;

namespace MibeTra.ViewModels
{
    public class PassSanitizationMSPFieldType : PubSubEvent<MSPFieldDataType> { }
}
