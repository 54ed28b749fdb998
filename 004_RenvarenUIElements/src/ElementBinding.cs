/*
 * Copies a value from the current item of a data source into a named property of an element and
 * keeps it in step. A binding finds its list manager through its owner's BindingContext and pushes
 * a new value on every CurrentChanged. The collection gives each added binding its owner and
 * unhooks bindings that are removed or cleared. UpdateDataBindings rebinds them all to a new data
 * context. A binding does nothing in BindTo until it has an owner, which it gets on being added to
 * a collection.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;
using Renvaren.UIElements.Binding;

namespace Renvaren.UIElements
{
	/// <summary>An element that can take values from its data context.</summary>
	public interface IBindableElement
	{
	}

	/// <summary>
	/// Keeps a property of an element equal to a member of the current item of its data context.
	/// An empty data member binds the item itself.
	/// </summary>
	public class ElementBinding : IUISerializable
	{
		string m_propertyName;
		string m_dataMember;
		UIControl m_owner;
		BindingManagerBase m_manager;

		public ElementBinding(string propertyName, string dataMember)
		{
			m_propertyName = propertyName;
			m_dataMember = dataMember;
		}

		internal ElementBinding(UIReader reader)
		{
			ReadXml(reader);
		}

		public string PropertyName { get { return m_propertyName; } }
		public string DataMember { get { return m_dataMember; } }

		internal UIControl Owner
		{
			get { return m_owner; }
			set { m_owner = value; }
		}

		/// <summary>Follows the current item of dataContext from now on, and takes its value.</summary>
		internal void BindTo(object dataContext)
		{
			// Dropping the old subscription first keeps a second BindTo from leaving a handler on
			// the previous manager or adding a duplicate one.
			Unhook();
			// On this early return m_manager stays null, so Push and later CurrentChanged events
			// have no effect.
			if (m_owner == null || dataContext == null || m_owner.BindingContext == null)
				return;
			// Within one BindingContext the same data source maps to the same manager, so bindings
			// on one source share its current position.
			m_manager = m_owner.BindingContext[dataContext];
			m_manager.CurrentChanged += OnCurrentChanged;
			// The property takes the current value at once instead of waiting for the next change
			// of position.
			Push();
		}

		void OnCurrentChanged(object sender, EventArgs e)
		{
			Push();
		}

		void Push()
		{
			// An empty list or a manager with no current position leaves the property as it was.
			if (m_manager == null || m_manager.Count == 0 || m_manager.Position < 0)
				return;
			object item = m_manager.Current;
			// An empty member binds the whole item, for example each string of a List<string>.
			object value = string.IsNullOrEmpty(m_dataMember) ? item : BindingHelper.GetPropertyValue(m_manager, m_dataMember, item);
			// The property lookup is case-sensitive, and a property that is not found makes the
			// push a no-op.
			PropertyDescriptor pd = TypeDescriptor.GetProperties(m_owner).Find(m_propertyName, false);
			if (pd == null)
				return;
			// An int 5 pushed into a string property becomes "5". Other type mismatches go through
			// the property's TypeConverter, and a null value is set as it is.
			if (value != null && !pd.PropertyType.IsInstanceOfType(value))
				value = pd.PropertyType == typeof(string) ? value.ToString() : pd.Converter.ConvertFrom(value);
			pd.SetValue(m_owner, value);
		}

		internal void Unhook()
		{
			if (m_manager != null)
				m_manager.CurrentChanged -= OnCurrentChanged;
			m_manager = null;
		}

		public void ReadXml(UIReader reader)
		{
			m_propertyName = reader.GetAttribute("Property");
			m_dataMember = reader.GetAttribute("DataMember");
		}

		public void WriteXml(UIWriter writer, string name)
		{
			writer.WriteStartElement(name);
			writer.WriteAttributeString("Property", m_propertyName);
			if (!string.IsNullOrEmpty(m_dataMember))
				writer.WriteAttributeString("DataMember", m_dataMember);
			writer.WriteEndElement();
		}
	}

	/// <summary>The data bindings of an element.</summary>
	public class ElementBindingsCollection : CollectionBase, IDisposable
	{
		UIControl m_owner;

		public ElementBindingsCollection(UIControl owner)
		{
			m_owner = owner;
		}

		public event CollectionChangeEventHandler CollectionChanged;

		public ElementBinding this[int index]
		{
			get { return (ElementBinding)List[index]; }
		}

		public void Add(ElementBinding b)
		{
			List.Add(b);
		}

		public void Add(string propertyName, string dataMember)
		{
			Add(new ElementBinding(propertyName, dataMember));
		}

		protected override void OnInsertComplete(int index, object value)
		{
			((ElementBinding)value).Owner = m_owner;
			if (CollectionChanged != null)
				CollectionChanged(this, new CollectionChangeEventArgs(CollectionChangeAction.Add, value));
		}

		protected override void OnRemoveComplete(int index, object value)
		{
			((ElementBinding)value).Unhook();
			if (CollectionChanged != null)
				CollectionChanged(this, new CollectionChangeEventArgs(CollectionChangeAction.Remove, value));
		}

		protected override void OnClear()
		{
			// CollectionBase.Clear does not call OnRemoveComplete for each item, so cleared
			// bindings are unhooked here, and no CollectionChanged event is raised for a clear.
			foreach (ElementBinding b in List)
				b.Unhook();
		}

		/// <summary>Binds every binding to dataContext.</summary>
		internal void UpdateDataBindings(object dataContext)
		{
			foreach (ElementBinding b in List)
				b.BindTo(dataContext);
		}

		public void Dispose()
		{
			// Disposing clears the collection, which unhooks every binding from its manager.
			Clear();
		}
	}
}
