/*
 * Interface whose one method hands out a list that raises collection-change notifications.
 */
using Prism.Commands;
using MibeTra.Models;
using System.Collections.Specialized;
using System.Windows;
using System.Windows.Controls;


namespace MibeTra.ViewModels.FourteenPoint
{
	public interface IListWithClearableItems
	{
		INotifyCollectionChanged GetList();
	}
}
