/*
 * Enum choosing which dependencies to keep: predecessors, successors or all.
 */
namespace MibeTra.ViewModels
{
	public enum DependencyFilterType
	{
		predecessors,
		successors,
		all
	}
}
