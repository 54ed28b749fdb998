/*
 * Lays out the children of panels. UIGridPanel turns its column and row lines into pixel ranges
 * and gives each child the rectangle covering its cells. UIStackPanel gives each visible child a
 * slot after the previous one along its orientation. Both do this in OnRearrange, which returns
 * the size the content takes.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Renvaren.UIElements.Themes;

namespace Renvaren.UIElements
{
	/// <summary>
	/// A panel divided into columns and rows; each child fills the cells of its grid location.
	/// Absolute lines take their size in pixels, percentage lines share what is left.
	/// </summary>
	public class UIGridPanel : UIPanel
	{
		readonly List<GridLinePosition> m_columns = new List<GridLinePosition>();
		readonly List<GridLinePosition> m_rows = new List<GridLinePosition>();

		public UIGridPanel()
		{
		}

		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public List<GridLinePosition> Columns { get { return m_columns; } }

		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public List<GridLinePosition> Rows { get { return m_rows; } }

		/// <summary>The cell of a child changed: lay the grid out again.</summary>
		internal void UpdateGridPosition(UIElement e)
		{
			Rearrange();
		}

		/// <summary>
		/// Absolute lines take Value pixels; percentage lines share what is left of size in
		/// proportion to Value, and hidden lines take none but still get a range. Positions are
		/// truncated from the running sum, so no gaps open. Example: size 300 with Absolute 100,
		/// Percent 1, Percent 3 gives ranges 0–100, 100–150 and 150–300. When absolute lines exceed
		/// size, percentage lines get zero.
		/// </summary>
		static int Place(List<GridLinePosition> lines, int size)
		{
			double fixedSum = 0, percentSum = 0;
			foreach (GridLinePosition l in lines)
				if (l.Visible)
				{
					if (l.ValueType == GridLineValueType.Absolute)
						fixedSum += l.Value;
					else
						percentSum += l.Value;
				}
			double rest = Math.Max(0, size - fixedSum);
			double pos = 0;
			foreach (GridLinePosition l in lines)
			{
				double len = !l.Visible ? 0 : l.ValueType == GridLineValueType.Absolute ? l.Value : percentSum > 0 ? rest * l.Value / percentSum : 0;
				l.m_from = (int)pos;
				pos += len;
				l.m_to = (int)pos;
			}
			return (int)pos;
		}

		/// <summary>
		/// Gives the extent of span lines from first in X and Width only, for columns and rows
		/// alike. A span past the last line stops there, and an index out of range sets valid
		/// false. With no lines the whole size is one cell, valid only at index 0.
		/// </summary>
		static Rectangle Span(List<GridLinePosition> lines, int first, int span, int size, out bool valid)
		{
			valid = first >= 0 && first < lines.Count;
			if (lines.Count == 0)
			{
				valid = first <= 0;
				return new Rectangle(0, 0, size, 0);
			}
			if (!valid)
				return Rectangle.Empty;
			int last = Math.Min(lines.Count - 1, first + span - 1);
			return new Rectangle(lines[first].m_from, 0, lines[last].m_to - lines[first].m_from, 0);
		}

		protected override Size OnRearrange(Size contentSize)
		{
			int w = Place(m_columns, contentSize.Width), h = Place(m_rows, contentSize.Height);
			foreach (UIElement child in Children)
			{
				GridLocation g = child.GridLocation;
				bool vc, vr;
				Rectangle c = Span(m_columns, Math.Max(0, g.Column), g.ColumnSpan, contentSize.Width, out vc);
				Rectangle r = Span(m_rows, Math.Max(0, g.Row), g.RowSpan, contentSize.Height, out vr);
				// A child whose column or row is past the last line gets an empty rectangle. The
				// row's top and height are in r.X and r.Width, because Span fills only those.
				child.SetGridPanelPosition(vc && vr ? new Rectangle(c.X, r.X, c.Width, r.Width == 0 && m_rows.Count == 0 ? contentSize.Height : r.Width) : Rectangle.Empty);
			}
			// An axis without lines takes the full content size.
			return new Size(m_columns.Count > 0 ? w : contentSize.Width, m_rows.Count > 0 ? h : contentSize.Height);
		}
	}

	/// <summary>A panel that stacks its children one after another, top down or left to right.</summary>
	public class UIStackPanel : UIPanel
	{
		Orientation m_orientation = Orientation.Vertical;

		public UIStackPanel()
		{
		}

		[DefaultValue(Orientation.Vertical)]
		public Orientation Orientation
		{
			get { return m_orientation; }
			set { if (m_orientation != value) { m_orientation = value; Rearrange(); } }
		}

		/// <summary>
		/// Hidden children take no space. Each slot spans the full cross size and the estimated
		/// length, moved in by the leading margin; the next slot starts after it and its trailing
		/// margin. The cross size is read from Bounds after SetStackPanelPosition. Example:
		/// vertical, heights 20 and 30, margins top 2 and bottom 3, gives slots at y 2 and 27 and
		/// height 60.
		/// </summary>
		protected override Size OnRearrange(Size contentSize)
		{
			bool vertical = m_orientation == Orientation.Vertical;
			int pos = 0, across = 0;
			foreach (UIElement child in Children)
			{
				if (!child.ElementIsVisible)
					continue;
				Thickness m = child.Margin;
				Size s = child.EstimatedSize(contentSize);
				Rectangle slot = vertical ? new Rectangle(0, pos + m.Top, contentSize.Width, s.Height)
					: new Rectangle(pos + m.Left, 0, s.Width, contentSize.Height);
				child.SetStackPanelPosition(slot, vertical);
				Rectangle b = child.Bounds;
				pos = vertical ? slot.Bottom + m.Bottom : slot.Right + m.Right;
				across = Math.Max(across, vertical ? b.Right : b.Bottom);
			}
			return vertical ? new Size(across, pos) : new Size(pos, across);
		}
	}

	/// <summary>A panel made up by the user, used as a row template of list views.</summary>
	public class UIUserPanel : UIPanel
	{
		public UIUserPanel()
		{
		}
	}

	/// <summary>A check box drawn as an on/off switch with the theme's switch images.</summary>
	public class UISwitchButton : UICheckBox
	{
		public UISwitchButton()
		{
			m_bitmap = UIThemeManager.CurrentTheme.SwitchBitmaps.StateIcons;
			m_boxAlignment = Renvaren.Drawing.Alignment.MiddleCenter;
		}

		protected internal override Size DefaultSize
		{
			get
			{
				Bitmap b = CheckedBoxImage;
				return b != null ? b.Size : new Size(Constants.DPIScaleX(40), Constants.DPIScaleY(16));
			}
		}
	}
}
