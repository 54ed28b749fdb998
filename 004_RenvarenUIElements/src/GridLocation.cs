using System;
using System.Xml.Serialization;

namespace Renvaren.UIElements
{
	/// <summary>
	/// Defines the position and the span of an element in a grid panel in logical coordinates.
	/// </summary>
	public struct GridLocation : IUISerializable
	{
        /// <summary>
        /// Number of rows the element spans.
        /// </summary>
        private int m_rowSpan;

        /// <summary>
        /// Number of columns the element spans.
        /// </summary>
        private int m_columnSpan;

        /// <summary>
        /// Column number of the starting position.
        /// </summary>
        private int m_column;

        /// <summary>
        /// Number of the top row of the element.
        /// </summary>
        private int m_row;

		/// <summary>
		/// Gets an empty location (-1, -1).
		/// </summary>
		public static readonly GridLocation Empty = new GridLocation(-1, -1);

		/// <summary>
		/// Creates an instance and sets the position of an element in the grid.
		/// </summary>
		/// <param name="col">Column number of the element.</param>
		/// <param name="row">Row number of the element.</param>
        public GridLocation(int col, int row)
        {
            m_row = row;
            m_column = col;
            m_rowSpan = 1;
            m_columnSpan = 1;
        }

		/// <summary>
		/// Creates an instance and sets the position and the span of an element in the grid.
		/// </summary>
		/// <param name="col">Column number of the element.</param>
		/// <param name="row">Row number of the element.</param>
		/// <param name="colSpan">Number of columns the element spans.</param>
		/// <param name="rowSpan">Number of  rows the element spans.</param>
        public GridLocation(int col, int row, int colSpan, int rowSpan)
        {
            m_row = row;
            m_column = col;
            m_rowSpan = rowSpan;
            m_columnSpan = colSpan;
        }


		/// <summary>
		/// Gets or sets the column number of the column the element is placed in.
		/// </summary>
        public int Column
        {
            get
            {
                return m_column;
            }
            set
            {
                m_column = value;
            }
        }
		
		/// <summary>
		/// Gets or sets the row number of the row the element is placed in.
		/// </summary>
        public int Row
        {
            get
            {
                return m_row;
            }
            set
            {
                m_row = value;
            }
        }


		/// <summary>
		/// Gets or sets number of rows the element spans.
		/// </summary>
        /// <remarks>
        /// The minimum value is 1. The elements which exceed the size of the panel are clipped.
        /// </remarks>
        public int RowSpan
        {
            get
            {
                // A span below 1, including the 0 of a default struct, is reported as 1 but kept
                // in the field as stored.
                return m_rowSpan >= 1 ? m_rowSpan : 1;
            }
            set
            {
                this.m_rowSpan = value;
            }
        }

		/// <summary>
		/// Gets or sets number of colums the element spans.
		/// </summary>
		/// <remarks>
		/// The minimum value is 1. The elements which exceed the size of the panel are clipped.
		/// </remarks>
        public int ColumnSpan
        {
            get
            {
                return m_columnSpan >= 1 ? m_columnSpan : 1; 
            }
            set
            {
                this.m_columnSpan = value;
            }
        }


		/// <summary>
		/// Returns a string representation of the obect. There is one ultility converter defined for this object. If you need to store a string value, use the .Net conversion methods only.
		/// </summary>
		/// <returns></returns>
        public override string ToString()
        {
            // This uses the raw span fields, so a default struct shows 0 spans even though the
            // getters return 1.
            return string.Format("{0}, {1};{2}, {3}", m_column, m_row, m_columnSpan, m_rowSpan);
        }


		/// <summary>
		/// Overrides the equality operator.
		/// </summary>
		/// <param name="p1">Left operand.</param>
		/// <param name="p2">Right operand.</param>
		/// <returns>True if both locations are equal, false otherwisse.</returns>
        public static bool operator ==(GridLocation p1, GridLocation p2)
        {
            // Comparison goes through the span getters, so span 0 and span 1 count as equal.
            return p1.Row == p2.Row && p1.Column == p2.Column && p1.RowSpan == p2.RowSpan && p1.ColumnSpan == p2.ColumnSpan;
        }

		/// <summary>
		/// Overrides the not equal operator.
		/// </summary>
		/// <param name="p1">Left operand.</param>
		/// <param name="p2">Right operand.</param>
		/// <returns>True if the locations are not equal, false otherwisse.</returns>
        public static bool operator !=(GridLocation p1, GridLocation p2)
        {
            return !(p1 == p2);
        }

		/// <summary>
		/// Determines whether the specified obect is equal to the system.object.
		/// </summary>
		/// <param name="other">Object to be tested, must be a CGridLocation object.</param>
		/// <returns></returns>
        public override bool Equals(object other)
        {
			return (other is GridLocation) ? (((GridLocation)other) == this) : false;
        }

		/// <summary>
		/// Returns the hash code for this instance.
		/// </summary>
		/// <returns></returns>
        public override int GetHashCode()
        {
			// The hash uses the span getters, so two locations equal by == (span 0 and span 1)
			// hash alike.
			return m_row ^ RotateLeft(m_column, 8) ^ RotateLeft(RowSpan, 16) ^ RotateLeft(ColumnSpan, 24);
        }

        private int RotateLeft(int value, int nBits)
        {
            nBits %= 32;
            // The right shift is arithmetic, so a negative value such as the -1 of Empty floods
            // the upper bits instead of rotating them in.
            return ((value << nBits) | (value >> (32 - nBits)));
        }

		/// <summary>
		/// Method implemented for the <see cref="IUISerializable"/> interface, reads the property from the XML reader.
		/// </summary>
		/// <param name="reader">XML reader.</param>
		public void ReadXml(UIReader reader)
		{
			string nattr;
			// A missing or empty attribute resets the whole struct to Empty, meaning column and
			// row -1 with span 1.
			if (!string.IsNullOrEmpty(nattr = reader["GridLocation"]))
			{
				// Any element count other than 4 resets the spans to 1; fewer than 2 elements
				// leaves the struct unchanged.
				string[] arr = nattr.Split(new char[] { ',' });
				if (arr != null && arr.Length >= 2)
				{
					m_column = Convert.ToInt32(arr[0]);
					m_row = Convert.ToInt32(arr[1]);
					if (arr.Length == 4)
					{
						m_columnSpan = Convert.ToInt32(arr[2]);
						m_rowSpan = Convert.ToInt32(arr[3]);
					}
					else
					{
						m_columnSpan = m_rowSpan = 1;
					}
				}
			}
			else
			{
				this = Empty;
			}
		}

		/// <summary>
		/// Method implemented for the <see cref="IUISerializable"/> interface, writes the property to the XML writer.
		/// </summary>
		/// <param name="writer">XML writer.</param>
		/// <param name="name">The string used for the XML element name.</param>
		public void WriteXml(UIWriter writer, string name)
		{
			// The short two-value form is written only when both raw spans are exactly 1, so a
			// span of 0 is written in the four-value form.
			if (this.m_columnSpan == 1 && this.m_rowSpan == 1)
			{
				writer.WriteAttributeString("GridLocation", string.Format("{0},{1}", m_column, m_row));
			}
			else
			{
				writer.WriteAttributeString("GridLocation", string.Format("{0},{1},{2},{3}", m_column, m_row, m_columnSpan, m_rowSpan));
			}
		}
	}
}
