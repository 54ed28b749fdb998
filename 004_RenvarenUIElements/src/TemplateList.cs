using System;
using System.Collections;
using System.Drawing;
using Renvaren.UIElements.Internals;

namespace Renvaren.UIElements
{
	/// <summary>
	/// The template elements of a control (list rows, scroller parts, bar items), by slot. Slots
	/// may be empty.
	/// </summary>
	internal class TemplateList : IDisposable
	{
		ArrayList m_list;

		public TemplateList(int count)
		{
			m_list = new ArrayList(new object[count]);
		}

		public ArrayList List
		{
			get { return m_list; }
		}

		public bool IsDisposed
		{
			get { return m_list == null; }
		}

		public UIControl this[int i]
		{
			get { return m_list != null && i >= 0 && i < m_list.Count ? (UIControl)m_list[i] : null; }
			set { m_list[i] = value; }
		}

		/// <summary>Disposes every template.</summary>
		public void Dispose()
		{
			if (m_list == null)
				return;
			foreach (UIControl c in m_list)
				if (c != null)
					c.Dispose();
			m_list = null;
		}

		/// <summary>Enables or disables every template, as its owner is.</summary>
		public void Enabled(bool enabled)
		{
			foreach (UIControl c in m_list)
				if (c != null)
					c.Enabled = enabled;
		}

		public void ResetDrawObjects(DrawObjects.Flags f)
		{
			if (m_list == null)
				return;
			foreach (UIControl c in m_list)
				if (c != null)
				{
					c.ResetActualDrawObjects(f);
					c.ResetChildrenDrawObject(f);
				}
		}

		/// <summary>Lets every template take its owner's font again.</summary>
		public void ResetFont()
		{
			foreach (UIControl c in m_list)
				if (c != null)
					c.ResetFont();
		}

		public void Scale(SizeF factor)
		{
			foreach (UIControl c in m_list)
				if (c != null)
					c.Scale(factor);
		}

		public void SetDataContext(object o)
		{
			foreach (UIControl c in m_list)
				if (c != null)
					c.DataContext = o;
		}
	}
}
