using System.ComponentModel;
using System;

namespace Renvaren.UIElements
{
	public class DataTemplateSelector : Component
	{
		public DataTemplateSelector() : base()
		{
		}

		/// <summary>
		/// The container's default template is filled in first, so handlers can keep it, replace
		/// it, or set it to null.
		/// </summary>
		public UIControl SelectTemplate(UIBaseListView container, object item, int itemIndex)
		{
			SelectTemplateEventArgs e = new SelectTemplateEventArgs(container, item, itemIndex);
			e.UIControl = container.SelectDefaultTemplate(item, itemIndex);
			// Handlers run in subscription order, and the last one to set UIControl decides the
			// result.
			OnSelectTemplate(e);
			return e.UIControl;
		}

		protected virtual void OnSelectTemplate(SelectTemplateEventArgs e)
		{
			if (SelectTamplate != null)
				SelectTamplate(this, e);
		}

		public event SelectTemplateEventHandler	SelectTamplate;
	}

	#region SelectTemplateEventArgs

	/// <summary>
	/// Represents the select template event data for a <see cref="DataTemplateSelector"/> instance
	/// of the <see cref="Container"/>.
	/// </summary>
	public class SelectTemplateEventArgs : EventArgs
	{
		#region Fields

		private UIBaseListView m_container;
		private object m_item;
		private int m_itemIndex;
		private UIControl m_uiControl;

		#endregion

		#region Constructors

		/// <summary>
		/// Initializes a new instance of the <see cref="SelectTemplateEventArgs"/> class.
		/// </summary>
		/// <param name="container">Container whose template is being selected.</param>
		/// <param name="item">Item for which the template is selected.</param>
		/// <param name="itemIndex">Item index.</param>
		public SelectTemplateEventArgs(UIBaseListView container, object item, int itemIndex)
		{
			m_container = container;
			m_item = item;
			m_itemIndex = itemIndex;
			// Starts with no template until the selector fills in the container's default.
			m_uiControl = null;
		}

		#endregion

		#region Properties

		public UIBaseListView Container
		{
			get { return m_container; }
		}

		public object Item
		{
			get { return m_item; }
		}

		public int ItemIndex
		{
			get { return m_itemIndex; }
		}

		public UIControl UIControl
		{
			get { return m_uiControl; }
			set { m_uiControl = value; }
		}

		#endregion
	}
	#endregion
}
