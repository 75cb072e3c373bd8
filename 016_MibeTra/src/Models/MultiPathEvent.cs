/*
 * Prism event whose payload is a list of trace paths.
 */
using Prism.Events;
using TalteRo.DependencyAnalysis;
using System.Collections.Generic;

namespace MibeTra.Models
{
    public class MultiPathEvent : PubSubEvent<List<TracePath>>
    {
    }
}
