/*
 * Wraps a caller-supplied IList so it can be used as a binding list for Windows Forms data
 * binding. Add, Clear, Remove, RemoveAt and the indexer setter check that the inner list is
 * writable. Insert, RemoveAt and the setter also check index ranges. Each of these then routes
 * through one of four protected virtual hooks, which a subclass can override to step into every
 * change. The IBindingList members forward to the inner list when it also implements IBindingList,
 * and otherwise return fixed defaults. This class raises no ListChanged event of its own.
 */
using System;
using System.ComponentModel;
using System.Collections;
using System.Windows.Forms;

namespace Renvaren.UIElements.Internals
{
	internal class TemplateDataCollection : IBindingList, IList, ICollection, IEnumerable, ITypedList
	{
		#region Fields
		/// <summary>
		/// The wrapped list itself, not a copy taken here, so changes made through other references
		/// to it show up here too.
		/// </summary>
		private IList m_items;
		#endregion
		#region Constructors
		/// <summary>
		/// Null is rejected so that every later member can use m_items without checking it.
		/// </summary>
		public TemplateDataCollection (IList list)
		{
			if (list == null)
				throw new ArgumentNullException ("list");

			m_items = list;
		}
		#endregion
		#region Protected Methods
		/// <summary>
		/// Called by Add and Insert only after their checks have passed.
		/// </summary>
		protected virtual void InsertItem(int index, object value) 
		{
			m_items.Insert (index, value);
		}
		protected virtual void ClearItems ()
		{
			m_items.Clear ();
		}
		protected virtual void RemoveItem(int index)
		{
			m_items.RemoveAt (index);
		}
		protected virtual void SetItem(int index, object value)
		{
			m_items [index] = value;
		}
		#endregion
		#region IList Members
		/// <summary>
		/// Appends by inserting at the current count: with three items the new one goes to index 3,
		/// and 3 is returned.
		/// </summary>
		public int Add(object value)
		{
			if (m_items.IsReadOnly)
					throw new NotSupportedException ("ReadOnlyCollection");

			int index = m_items.Count;
			InsertItem (index, value); 
			return index;
		}
		public void Clear()
		{
			if (m_items.IsReadOnly)
				throw new NotSupportedException ("ReadOnlyCollection");

			ClearItems();
		}
		public bool Contains(object value)
		{
			return m_items.Contains( value);
		}
		public int IndexOf(object value)
		{
			return m_items.IndexOf (value);
		}
		/// <summary>
		/// The allowed range includes Count, so with three items any index from 0 to 3 is valid.
		/// Unlike Add, there is no read-only check here.
		/// </summary>
		public void Insert(int index, object value)
		{
			if ((index<0) || (index>m_items.Count))
				throw new ArgumentOutOfRangeException ("index");

			InsertItem(index, value);
		}
		bool IList.IsFixedSize
		{
			get {return m_items.IsFixedSize;}
		}
		bool IList.IsReadOnly
		{
			get {return m_items.IsReadOnly;}
		}
		/// <summary>
		/// A value that is not found is ignored silently. Only the first match that IndexOf reports
		/// is removed.
		/// </summary>
		public void Remove(object value)
		{
			if (m_items.IsReadOnly)
				throw new NotSupportedException ("ReadOnlyCollection");

			int index = m_items.IndexOf(value);
			if (index<0)
				return;

			RemoveItem (index);
		}
		public void RemoveAt(int index)
		{
			if (m_items.IsReadOnly)
				throw new NotSupportedException ("ReadOnlyCollection");

			// The upper bound is exclusive here, unlike in Insert.
			if ((index < 0) || (index >= m_items.Count))
				throw new ArgumentOutOfRangeException("index");

			RemoveItem(index);
		}
		public object this[ int index ]  
		{
			// The getter does no range check of its own, so the inner list decides what happens
			// with a bad index.
			get	{ return m_items[ index ]; }
			set
			{
				if (m_items.IsReadOnly)
					throw new NotSupportedException ("ReadOnlyCollection");

				if ((index < 0) || (index >= m_items.Count))
					throw new ArgumentOutOfRangeException("index");

				SetItem (index, value);
			}
		}
		#endregion
		#region ICollection Members
		public void CopyTo(Array array, int index) 
		{
			m_items.CopyTo (array, index);
		}
		public int Count 
		{
			get {return m_items.Count;}
		}
		/// <summary>
		/// Always reports false, even though SyncRoot is still taken from the inner list.
		/// </summary>
		bool ICollection.IsSynchronized
		{
			get {return false;}
		}
		object ICollection.SyncRoot
		{
			get {return m_items.SyncRoot;}
		}
		#endregion
		#region IEnumerable Members
		public IEnumerator GetEnumerator()
		{
			return m_items.GetEnumerator();
		}
		#endregion
		#region IBindingList Members
		void IBindingList.AddIndex (PropertyDescriptor property)
		{
			if (m_items is IBindingList)
				(m_items as IBindingList).AddIndex (property);
		}
		/// <summary>
		/// The new item is created and added by the inner list itself, so it does not pass through
		/// InsertItem. Returns null when the inner list is not an IBindingList.
		/// </summary>
		object IBindingList.AddNew ()
		{
			if (m_items is IBindingList)
				return (m_items as IBindingList).AddNew ();
			return null;
		}
		bool IBindingList.AllowEdit
		{
			get {return (m_items is IBindingList) ? (m_items as IBindingList).AllowEdit : false;}
		}
		bool IBindingList.AllowNew
		{
			get {return (m_items is IBindingList) ? (m_items as IBindingList).AllowNew : false;}
		}
		bool IBindingList.AllowRemove
		{
			get {return (m_items is IBindingList) ? (m_items as IBindingList).AllowRemove : false;}
		}
		void IBindingList.ApplySort (PropertyDescriptor property, ListSortDirection direction)
		{
			if (m_items is IBindingList)
				(m_items as IBindingList).ApplySort (property, direction);
		}
		/// <summary>
		/// -1 means not found, and it is also the answer when the inner list cannot search.
		/// </summary>
		int IBindingList.Find (PropertyDescriptor property, object key)
		{
			if (m_items is IBindingList)
				return (m_items as IBindingList).Find (property, key);
			return -1;
		}
		bool IBindingList.IsSorted
		{
			get {return (m_items is IBindingList) ? (m_items as IBindingList).IsSorted : false;}
		}
		/// <summary>
		/// Handlers are attached directly to the inner list, so they receive whatever sender it
		/// passes. If the inner list is not an IBindingList, subscriptions are dropped silently.
		/// </summary>
		public event ListChangedEventHandler ListChanged
		{
			add
			{
				if (m_items is IBindingList)
					(m_items as IBindingList).ListChanged += value;
			}
			remove
			{
				if (m_items is IBindingList)
					(m_items as IBindingList).ListChanged -= value;
			}
		}
		void IBindingList.RemoveIndex (PropertyDescriptor property)
		{
			if (m_items is IBindingList)
				(m_items as IBindingList).RemoveIndex (property);
		}
		void IBindingList.RemoveSort ()
		{
			if (m_items is IBindingList)
				(m_items as IBindingList).RemoveSort ();
		}
		ListSortDirection IBindingList.SortDirection
		{
			// Falls back to Ascending when the inner list has no sort support.
			get {return (m_items is IBindingList) ? (m_items as IBindingList).SortDirection : ListSortDirection.Ascending;}
		}
		PropertyDescriptor IBindingList.SortProperty
		{
			get {return (m_items is IBindingList) ? (m_items as IBindingList).SortProperty : null;}
		}
		bool IBindingList.SupportsChangeNotification
		{
			get {return (m_items is IBindingList) ? (m_items as IBindingList).SupportsChangeNotification : false;}
		}
		bool IBindingList.SupportsSearching
		{
			get {return (m_items is IBindingList) ? (m_items as IBindingList).SupportsSearching : false;}
		}
		bool IBindingList.SupportsSorting
		{
			get {return (m_items is IBindingList) ? (m_items as IBindingList).SupportsSorting : false;}
		}
		#endregion
		#region ITypedList Members
		/// <summary>
		/// Item properties are resolved by ListBindingHelper from the inner list with the given
		/// accessors, not from this wrapper.
		/// </summary>
		PropertyDescriptorCollection ITypedList.GetItemProperties (PropertyDescriptor[] listAccessors)
		{
			return ListBindingHelper.GetListItemProperties (m_items, listAccessors);
		}
		string ITypedList.GetListName (PropertyDescriptor[] listAccessors)
		{
			// Gives an empty name when the inner list does not implement ITypedList.
			if (m_items is ITypedList)
				return (m_items as ITypedList).GetListName(listAccessors);
			return string.Empty;
		}
		#endregion
	}
}
