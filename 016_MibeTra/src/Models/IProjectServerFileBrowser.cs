/*
 * Declares one call that returns enterprise projects as a list of strings.
 */
using System.Collections.Generic;

namespace MibeTra.Models
{
	public interface IProjectServerFileBrowser
	{
		List<string> BrowseForEnterpriseProjects();
	}
}
