/*
 * Prism pub-sub event whose payload is a list of multi-directional path results.
 */
using System.Collections.Generic;
using Newtonsoft.Json;
using Prism.Events;
using TalteRo.DependencyAnalysis;
using TalteRo.DependencyAnalysis.DirectionalPath;

namespace MibeTra.Models
{
	public class DirectionalPathRanEvent : PubSubEvent<List<MultiDirectionalPath>>
	{
	}
}
