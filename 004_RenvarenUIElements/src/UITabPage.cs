/*
 * Keeps a tab page's text on its tool bar item, and runs a tool bar on which one item at a time is
 * checked. A mouse press checks the pressed item at once. The release asks SelectedIndexChanging
 * listeners, then either moves the selection or puts back the checks of the current one.
 */
using System;
using System.ComponentModel;
using System.Drawing;

namespace Renvaren.UIElements
{
	/// <summary>A page of a tab panel; its tool bar item carries the page's text.</summary>
	public class UITabPage : UIPanel
	{
		readonly UIBarItem m_item = new UIBarItem();

		public UITabPage()
		{
		}

		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public UIBarItem ToolbarItem
		{
			get { return m_item; }
		}

		protected override void OnTextChanged(EventArgs e)
		{
			// The item's text is set before the base handling runs.
			m_item.Text = Text;
			base.OnTextChanged(e);
		}
	}

	/// <summary>A button bar with one selected item, as the tabs of a tab panel.</summary>
	public class UIToolBar : UIBaseButtonBar
	{
		public UIToolBar()
		{
		}

		public event SelectedIndexChangingEventHandler SelectedIndexChanging;
		public event EventHandler SelectedIndexChanged;
		public event BarItemPropertyChangedEventHandler ItemPropertyChanged;

		/// <summary>The selected item (-1 for none); only it is shown checked.</summary>
		public int SelectedIndex
		{
			get { return m_selectedIndex; }
			set
			{
				// Out-of-range values become -1, no selection. The focused button follows the
				// selection.
				if (value < -1 || value >= Items.Count)
					value = -1;
				if (m_selectedIndex != value)
				{
					m_selectedIndex = value;
					m_focusedButton = value;
					ShowChecks();
					if (SelectedIndexChanged != null)
						SelectedIndexChanged(this, EventArgs.Empty);
				}
			}
		}

		void ShowChecks()
		{
			for (int i = 0; i < Items.Count; i++)
				Items[i].Check = i == m_selectedIndex;
			Invalidate();
		}

		internal override void OnItemChecked(int itemIndex, CheckAction action)
		{
			if (action == CheckAction.MouseDown)
			{
				Items[itemIndex].Check = true;
				return;
			}
			// A cancelled change, a release on the selected item or any other action reaches
			// ShowChecks, which unchecks an item checked by the press.
			if (action == CheckAction.MouseUp && itemIndex != m_selectedIndex)
			{
				SelectedIndexChangingEventArgs e = new SelectedIndexChangingEventArgs(itemIndex, m_selectedIndex, ChangeAction.Mouse);
				if (SelectedIndexChanging != null)
					SelectedIndexChanging(this, e);
				if (!e.Cancel)
				{
					SelectedIndex = itemIndex;
					return;
				}
			}
			ShowChecks();
		}

		internal override void OnItemPropertyChanged(UIBarItem item, BarItemPropertyName name)
		{
			base.OnItemPropertyChanged(item, name);
			if (ItemPropertyChanged != null)
				ItemPropertyChanged(this, new BarItemPropertyChangedEventArgs(item, name));
		}
	}
}
