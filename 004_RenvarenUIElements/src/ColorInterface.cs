/*
 * Connects a UIListView to lists of ColorObject entries. It looks colors up in the bound list,
 * reads and sets the selected color, and builds the item templates that draw each entry. In
 * ColorSets mode each row holds a ColorList, and a color is identified by the row index plus a
 * position within that row's list. In the other modes each row holds one Color. The owning control
 * supplies the CurrencyManager on every call and keeps it in step with the view's DataSource,
 * which the constructors fill.
 */
using System;
using System.Xml.Serialization;
using System.Drawing;
using System.Windows.Forms;

using Renvaren.UIElements.Templates;

namespace Renvaren.UIElements
{
	#region Color classes

	/// <summary>
	/// The list view is shared with its owning control; template and layout changes made here act
	/// on that view directly.
	/// </summary>
	internal class ColorInterface
	{
		public ColorPickerMode m_colorPickerMode;
		UIListView m_listView;
		/// <summary>
		/// Both constructors overwrite this initializer. The field is internal so that
		/// UIColorRoller.ScaleElement can resize it without going through the ColorBoxSize setter.
		/// </summary>
		internal Size m_colorBoxSize = DefaultColorBoxSize;
		bool m_bShowColorName = true;

		public static Size DefaultColorBoxSize = new Size(30, 0); // no Constants.DPIScaleX(), it is used in deserializer

		public ColorInterface(UIListView view, ColorPickerMode mode, Size colorBox)
		{
			m_listView = view;
			m_colorBoxSize = colorBox;
			m_colorPickerMode = mode;

			// ColorSets uses the default color sets; every other mode given here uses the default
			// color list.
			m_listView.DataSource = (m_colorPickerMode == ColorPickerMode.ColorSets) ? ColorList.DefaultColorSets : ColorList.DefaultColors;
		}

		/// <summary>
		/// A caller-supplied list always puts the interface in UserDefined mode, so colors are
		/// compared per row and never per set.
		/// </summary>
		public ColorInterface(UIListView view, ColorList customData, Size colorBox)
		{
			m_listView = view;
			m_colorBoxSize = colorBox;
			m_colorPickerMode = ColorPickerMode.UserDefined;

			m_listView.DataSource = customData;
		}

		/// <summary>
		/// Returns the first matching row index, or -1 when the manager is null or nothing matches.
		/// In ColorSets mode it also reports the match's position in that row's ColorList; for
		/// example, a color found at position 4 of row 2 returns 2 with indexInSet 4. In the other
		/// modes indexInSet stays -1.
		/// </summary>
		public int GetColorIndex(Color col, ref int indexInSet, CurrencyManager m_bindingManager)
		{
			indexInSet = -1;
			if (m_bindingManager != null)
			{
				if (m_colorPickerMode == ColorPickerMode.ColorSets)
				{
					for (int i = 0; i < m_listView.DataObjectCount; i++)
					{
						ColorObject obj = (ColorObject)m_bindingManager.List[i];
						if (obj.ColorList != null)
						{
							for (int j = 0; j < obj.ColorList.Count; j++)
							{
								if (obj.ColorList[j] == col)
								{
									indexInSet = j;
									return i;
								}
							}
						}
					}
				}
				else
				{
					for (int i = 0; i < m_listView.DataObjectCount; i++)
					{
						if (((ColorObject)m_bindingManager.List[i]).Color == col)
						{
							return i;
						}
					}
				}
			}
			return -1;
		}

		/// <summary>
		/// The position within a set is discarded, so in ColorSets mode this returns the whole row
		/// that contains the color.
		/// </summary>
		public ColorObject ColorToObject(CurrencyManager m_bindingManager, Color value)
		{
			int index = -1;
			int ret = this.GetColorIndex(value, ref index, m_bindingManager);
			if (ret >= 0)
			{
				return ((ColorObject)m_bindingManager.List[ret]);
			}
			else
			{
				return ColorObject.Empty;
			}
		}

		public ColorObject GetSelectedColorObject(CurrencyManager m_bindingManager)
		{
			int index = m_listView.SelectedIndex;
			if (index >= 0 && m_bindingManager != null)
			{
				Object obj = m_bindingManager.List[index];
				if (obj is ColorObject)
				{
					return ((ColorObject)obj);
				}
			}
			return ColorObject.Empty;
		}

		/// <summary>
		/// In ColorSets mode the result depends on UIColorList.m_selectionInSet. It is Color.Empty
		/// if the view is not a UIColorList or no position in the set is chosen.
		/// </summary>
		public Color GetSelectedColor(CurrencyManager m_bindingManager)
		{
			ColorObject selColor = GetSelectedColorObject(m_bindingManager);
			if (!selColor.IsEmpty)
			{
				if (m_colorPickerMode == ColorPickerMode.ColorSets)
				{
					int selection = (m_listView is UIColorList) ? ((UIColorList)this.m_listView).m_selectionInSet : -1;
					if (selection >= 0)
					{
						Color retColor = (selColor.ColorList)[selection];
						return retColor;
					}
				}
				else
				{
					return selColor.Color;
				}
			}

			return Color.Empty;
		}

		/// <summary>
		/// If the color is not found, ret is -1 and that value still goes to Select. In ColorSets
		/// mode the selected set template is updated before the row selection moves.
		/// </summary>
		public void SelectColor(CurrencyManager m_bindingManager, Color value, bool ensureVisible, int animationDelay)
		{
			if (this.GetSelectedColor(m_bindingManager) == value)
			{
				return;
			}
			int index = -1;
			int ret = this.GetColorIndex(value, ref index, m_bindingManager);
			if (m_colorPickerMode == ColorPickerMode.ColorSets && m_listView.SelectedDataTemplate is UIColorSet)
			{
				UIColorSet cs = (UIColorSet)m_listView.SelectedDataTemplate;
				cs.SelectedIndex = index;
				cs.Color = value;
			}
			m_listView.Select(ret, ensureVisible, animationDelay);
		}

		/// <summary>
		/// An index outside the selected set's ColorList leaves the object unchanged.
		/// </summary>
		public void SetSelectionInColorSet(CurrencyManager m_bindingManager, int setIndex)
		{
			ColorObject selObj = GetSelectedColorObject(m_bindingManager);
			if (!selObj.IsEmpty && m_colorPickerMode == ColorPickerMode.ColorSets)
			{
				if (setIndex >= 0 && setIndex < selObj.ColorList.Count)
				{
					selObj.Color = selObj.ColorList[setIndex];
				}
			}
		}
		#region Rendering and layouting propeties and methods

		public bool ShowColorName
		{
			get { return m_bShowColorName; }
			set
			{
				if (m_bShowColorName != value)
				{
					m_bShowColorName = value;
					foreach (UIControl elem in m_listView.m_templates.List)
					{
						if (elem is UIColorItem)
						{
							((UIColorItem)elem).ShowColorName = value;
						}
					}
					// Showing or hiding names changes item size, so auto cell sizes are recomputed
					// before repainting.
					m_listView.ResetAutoCellSize(true);
					m_listView.Invalidate();
				}
			}
		}

		public Size ColorBoxSize
		{
			get { return m_colorBoxSize; }
			set
			{
				if (m_colorBoxSize != value)
				{
					m_colorBoxSize = value;
					bool setFlags = false;
					foreach (UIControl elem in m_listView.m_templates.List)
					{
						if (elem is UIColorItem)
						{
							((UIColorItem)elem).OnColorBoxSizeChanged(value);
							setFlags = true;
						}
					}
					// Cell sizes are reset only if at least one color template took the new size.
					if (setFlags)
					{
						m_listView.ResetAutoCellSize(true);
					}
				}
			}
		}

		/// <summary>
		/// Text binds to ColorName, and either ColorList or Color binds to the data row by mode. A
		/// view with no data source gets the default list for the mode. Box size is copied only
		/// when it differs from the default, which leaves the template's own size alone otherwise.
		/// </summary>
		public UIControl CreateDataTemplate()
		{
			UIColorItem ent;
			if (m_colorPickerMode == ColorPickerMode.ColorSets)
			{
				ent = new UIColorSet();
				ent.DataBindings.Add("Text", "ColorName");
				ent.DataBindings.Add("ColorList", "ColorList");

				if (m_listView.DataSource == null)
					m_listView.DataSource = ColorList.DefaultColorSets;
			}
			else
			{
				ent = new UIColorItem();
				ent.DataBindings.Add("Text", "ColorName");
				ent.DataBindings.Add("Color", "Color");

				if (m_listView.DataSource == null)
					m_listView.DataSource = ColorList.DefaultColors;
			}

			ent.ShowColorName = this.m_bShowColorName;
			if (this.ColorBoxSize != DefaultColorBoxSize)
				ent.ColorBoxSize = this.ColorBoxSize;

			return ent;
		}

		/// <summary>
		/// Builds the same binding as CreateDataTemplate but never assigns a fallback data source.
		/// </summary>
		public UIControl CreateSelectedDataTemplate()
		{
			UIColorItem ent;
			if (m_colorPickerMode == ColorPickerMode.ColorSets)
			{
				ent = new UIColorSet();
				ent.DataBindings.Add("Text", "ColorName");
				ent.DataBindings.Add("ColorList", "ColorList");
			}
			else
			{
				ent = new UIColorItem();
				ent.DataBindings.Add("Text", "ColorName");
				ent.DataBindings.Add("Color", "Color");
			}
			ent.ShowColorName = this.m_bShowColorName;
			if (this.ColorBoxSize != DefaultColorBoxSize)
				ent.ColorBoxSize = this.ColorBoxSize;

			return ent;
		}

		#endregion

	}
	#endregion
}
