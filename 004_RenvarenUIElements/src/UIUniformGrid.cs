using System;
using System.ComponentModel;
using System.Drawing;
using System.Xml.Serialization;
using System.Windows.Forms;

namespace Renvaren.UIElements
{
    /// <summary>
    /// Displays its content in a rectangle that is divided into horizontal rows and vertical columns.
    /// </summary>
	public class UIUniformGrid : UIPanel
	{
		private int m_firsColum;
		private Thickness m_childPadding = Thickness.Empty;
		private Size m_cellSize = Size.Empty;
		private int m_colums = 2;
		private int m_rows = 2;

        ///<summary>
        /// Creates a new instance with 2 rows and 2 columns.
        ///</summary>
		public UIUniformGrid()
		{
			// The grid sizes its children itself, so a child's own layout change need not
			// rearrange the whole grid.
			this.SetFlags(ElementInternalFlags.RearrangeOnChildLayoutChanged, false);
		}

        ///<summary>
        /// Copy all properties from source element to new instance.
        /// The tree element structure is NOT copied. This includes the parent pointer and children elements.
        ///</summary>
		public UIUniformGrid(UIScrollView src)
			: base(src)
		{
			this.SetFlags(ElementInternalFlags.RearrangeOnChildLayoutChanged, false);
		}

        /// <summary>
        /// Gets or sets which column is the first column used to place child tiles
        /// </summary>
        [DefaultValue(0)]
		public int FirstColumn
		{
			get { return m_firsColum; }
			set
			{
				if (m_firsColum != value)
				{
					if (value < 0)
						throw new ArgumentException("Value must be a positive number.");

					m_firsColum = value;
					Rearrange();
				}
			}
		}

        /// <summary>
        /// Gets or sets columns number of grid
        /// </summary>
        [DefaultValue(2)]
		public int Columns
		{
			get { return m_colums; }
			set
			{
				if (m_colums != value)
				{
					if (value < 1)
						throw new ArgumentException("Value must be a positive number.");

					m_colums = value;
                    // Cell width is content width divided by columns; with width 200 and 3 columns
                    // each cell is 66 wide, and the remainder is left unused.
                    m_cellSize.Width = this.ContentSize.Width / m_colums;
					Rearrange();
				}
			}
		}

        /// <summary>
        /// Gets or sets rows number of grid
        /// </summary>
        [DefaultValue(2)]
		public int Rows
		{
			get { return m_rows; }
			set
			{
				if (m_rows != value)
				{
					if (value < 1)
						throw new ArgumentException("Value must be a positive number.");

					m_rows = value;
					m_cellSize.Height = this.ContentSize.Height / m_rows;
					Rearrange();
				}
			}
		}

        /// <summary>
        /// Gets cell size of grid
        /// </summary>
		public Size CellSize
		{
			get { return m_cellSize; }
		}

        /// <summary>
        /// Gets or sets  the cell padding for the child elements. 
        /// </summary>
        [DefaultValue("0,0,0,0")]
		public Thickness CellPadding
		{
			get { return m_childPadding; }
			set
			{
				if (m_childPadding != value)
				{
					m_childPadding = value;
					Rearrange();
				}
			}
		}

		internal override void SetDefaultChildBehavior(UIElement element)
		{
			element.SetLayoutBehavior(LayoutBehaviorRules.Sizeable); //child is sizable by default and positioned by grid
		}

		internal override void InitChildLayout(UIElement element)
		{
			element.m_layout = ElementLayout.Empty;
		}

		/// <summary>
		/// Gives the cell of a child from its index plus FirstColumn, filling row by row. With 3
		/// columns and FirstColumn 1, child 4 lands at row 1, column 2.
		/// </summary>
		protected internal override Rectangle GetElementArea(UIElement ctrl)
		{
			if (IsScroller(ctrl))
				return base.GetElementArea(ctrl);

			Size contendSize = this.ChildrenArea;
			if (contendSize.Width <= 0 || contendSize.Height <= 0)
				return Rectangle.Empty;

			int index = Children.IndexOf(ctrl);
			if (index < 0)
				return Rectangle.Empty;

			// Padding is taken from the cell size, so a padding larger than the cell gives a
			// negative width or height.
			Rectangle rct = new Rectangle(0, 0, m_cellSize.Width - m_childPadding.Horizontal, m_cellSize.Height - m_childPadding.Vertical);

			//caluclate position of item in grid
			index = index + m_firsColum;
			int row = index / m_colums;
			int colum = index % m_colums;

			rct.X = m_childPadding.Left + colum * m_cellSize.Width;
			rct.Y = m_childPadding.Top + row * m_cellSize.Height;

			return rct;
		}

		internal override bool ChildPositionChanged(UIElement ctrl)
		{
			Rectangle rct = GetElementArea(ctrl);
			if (!rct.IsEmpty)
			{
				ctrl.SetGridPanelPosition(rct);
				return true;
			}
			return false;
		}

		/// <summary>
		/// Cells are recomputed from the content size on each rearrange. Hidden children still use
		/// up a cell, so the children after them keep their places.
		/// </summary>
		protected override Size OnRearrange(Size contentSize)
		{
			m_cellSize = new Size(contentSize.Width / m_colums, contentSize.Height / m_rows);

			if (Children == null || Children.Count == 0)
				return this.Padding.Size;

			int width = m_cellSize.Width;
			int height = m_cellSize.Height;

			Rectangle rct = new Rectangle(0, 0, width - m_childPadding.Horizontal, height - m_childPadding.Vertical);
			// FirstColumn is used as the starting column and is never wrapped; a value of Columns
			// or more places the first row past the right edge.
			int col = m_firsColum;
			int row = 0;
			for (int i = 0, count = Children.Count; i < count; i++)
			{
				UIElement el = Children[i];
				if (el.ElementIsVisible)
				{
					rct.X = m_childPadding.Left + col * width;
					rct.Y = m_childPadding.Top + row * height;
					el.SetGridPanelPosition(rct);
				}

				if (col == m_colums - 1)
				{
					col = 0;
					++row;
				}
				else
				{
					++col;
				}
			}

			// The reported size is whole cells times rows and columns, which can be less than the
			// given size because of integer division.
			contentSize.Width = width * m_colums;
			contentSize.Height = height * m_rows;
			return contentSize;
		}
	}
}
