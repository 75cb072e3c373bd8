/*
 * Two enums: chat entry kinds (prompt or response) and the kinds of project item.
 */
namespace MibeTra.Models
{
	public enum CasperChatType
	{
		Prompt,
		Response
		
	}

	public enum SanitizerProjectItemType
	{
		View,
		TaskTable,
		ResourceTable,
		TaskGroup,
		ResourceGroup,
		TaskFilter,
		ResourceFilter,
		Macro,
		SummaryProperty,
		CustomProperty
	}
}
