/*
 * Holds the sections of an option view and keeps each section's owner and the owner view in step
 * through CollectionBase's completion hooks. Adding or setting a section gives it this collection
 * as its owner and reports it to the view, while removing or clearing reports the removal and
 * clears the owner. The indexers look sections up by position or by name.
 */
using System;
using System.Collections;

namespace Renvaren.UIElements
{

	public class UIOptionSectionEventArgs
	{
		private OptionSection m_item;

		public UIOptionSectionEventArgs(OptionSection element)
		{
			m_item = element;
		}

		public OptionSection OptionSection { get { return m_item; } }
	}

	public class OptionSectionCollection : CollectionBase
	{
		internal UIOptionView m_owner;

		public OptionSectionCollection(UIOptionView owner)
		{
			m_owner = owner;
		}		

		public UIOptionView Owner { get { return m_owner; } }

		internal void SetOwner(UIOptionView owner)
		{
			m_owner = owner;
			// Every item is rebound to its section's item collection when the owner view changes.
			foreach (OptionSection section in this)
			{
				foreach (OptionItem item in section.Items)
					item.SetParentCollection(section.Items);
			}
		}

		public int Add(OptionSection value)
		{
			return List.Add(value);
		}

		public void Insert(int index, OptionSection value)
		{
			List.Insert(index, value);
		}

		public void Remove(OptionSection value)
		{
			List.Remove(value);
		}

		public bool Contains(OptionSection value)
		{
			return List.Contains(value);
		}

		public int IndexOf(OptionSection value)
		{
			return List.IndexOf(value);
		}

		public OptionSection this[int index]
		{
			// An index out of range returns null on get and is ignored on set, instead of
			// throwing.
			get { if (index >= 0 && index < List.Count) return (OptionSection)InnerList[index]; else return null; }
			set { if (index >= 0 && index < List.Count) List[index] = value; }
		}

		public OptionSection this[string name]
		{
			get
			{
				for (int i = 0; i < Count; i++)
				{
					OptionSection section = InnerList[i] as OptionSection;
					// The first section whose name matches exactly, with a case-sensitive
					// comparison, is used.
					if (section != null && String.Equals(section.Name, name))
						return section;
				}
				return null;
			}
			set
			{
				for (int i = 0; i < Count; i++)
				{
					OptionSection section = InnerList[i] as OptionSection;
					if (section != null && String.Equals(section.Name, name))
					{
						List[i] = value;
						break;
					}
				}
			}
		}

		public OptionLabel FindItem(string name)
		{
			for (int i = 0; i < Count; i++)
			{
				// Sections are searched in order, and the first named item that is an OptionLabel
				// is returned.
				OptionLabel item = this[i].Items[name] as OptionLabel;
				if (item != null)
					return item;
			}
			return null;
		}

		protected override void OnInsertComplete(Int32 index, Object value)
		{
			OptionSection element = (OptionSection)value;
			if (element != null)
			{
				element.SetOwner(this);
				if (m_owner != null)
					m_owner.OnSectionAdded(new UIOptionSectionEventArgs(element));
			}
			base.OnInsertComplete(index, value);
		}

		protected override void OnRemoveComplete(Int32 index, Object value)
		{
			OptionSection element = (OptionSection)value;
			if (element != null)
			{
				// The view is told before the owner is cleared, so it still sees the section as
				// attached.
				if (m_owner != null)
					m_owner.OnSectionRemoved(new UIOptionSectionEventArgs(element));
				element.SetOwner(null);
			}
			base.OnRemoveComplete(index, value);
		}

		protected override void OnSetComplete(Int32 index, Object oldValue, Object newValue)
		{
			// Replacing a section is handled as removing the old one and inserting the new one at
			// the same index.
			OnRemoveComplete(index, oldValue);
			OnInsertComplete(index, newValue);
			base.OnSetComplete(index, oldValue, newValue);
		}

		protected override void OnClear()
		{
			// Runs before the list is emptied, so every section is reported as removed while it is
			// still in the list.
			for (int i = 0; i < Count; i++)
				OnRemoveComplete(i, this[i]);
			base.OnClear();
		}

	}
}
