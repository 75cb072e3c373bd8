/*
 * Holder pairing a key handler with a collection-changed handler, both settable internally.
 */
using System.Collections.Specialized;
using System.Windows.Input;

namespace MibeTra.Views
{
	internal class BRASATECListBoxEvents
	{
		internal KeyEventHandler KeyHandler { get; set; }
		internal NotifyCollectionChangedEventHandler CollectionChangedHandler { get; set; }
	}
}
