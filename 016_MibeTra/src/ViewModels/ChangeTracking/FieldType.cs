/*
 * An enum of three field levels, Task, Assignment and Resource, in the change-tracking namespace.
 */
using Microsoft.Office.Interop.MSProject;
using Prism.Commands;
using Prism.Mvvm;
using MibeTra.Models;
using System.Threading.Tasks;
using System.Windows.Controls;
using System.Windows.Forms;
using System.Windows.Ink;

namespace MibeTra.ViewModels.ChangeTracking
{
	public enum FieldType
	{
		Task,
		Assignment,
		Resource
	}
	

}
