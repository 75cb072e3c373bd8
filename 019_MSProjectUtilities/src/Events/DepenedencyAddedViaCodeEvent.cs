/*
 * Prism pub-sub event whose subscribers receive an AddedDependencyModel payload.
 */
using MSProjectUtilities.Models;
using Prism.Events;

namespace MSProjectUtilities.Events
{
  public class DepenedencyAddedViaCodeEvent : PubSubEvent<AddedDependencyModel>
  { }
}
