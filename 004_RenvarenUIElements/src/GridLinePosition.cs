using System;
using System.Xml.Serialization;

namespace Renvaren.UIElements
{
	/// <summary>
	/// Represents the properties of a column or row in a grid panel.
	/// </summary>
	public class GridLinePosition : IUISerializable
	{
        /// <summary>
        /// Size type of the column or row.
        /// </summary>
        private GridLineValueType m_valueType;

        /// <summary>
        /// Width of the column or height of the row.
        /// </summary>
        private double m_size;

        /// <summary>
        /// Beginning of the column or row in the corrent logical coordinates.
        /// </summary>
        internal int m_from;

        /// <summary>
        /// End of the column or row in the corrent logical coordinates.
        /// </summary>
        internal int m_to;

        /// <summary>
        /// Visibility of the column or row.
        /// </summary>
        internal bool m_visible = true;

		/// <summary>
		/// Creates a _column or row definition with the size equal to 100%.
		/// </summary>
        public GridLinePosition()
        {
            // The parameterless constructor leaves the type at its default value and the size at
            // 100, matching the defaults ReadXml restores.
            m_size = 100;
        }

		/// <summary>
		/// Creates a _column or row definition with a size based on the number of physical pixels.
		/// </summary>
		/// <param name="size">Width or height of the _column or row in physical pixels.</param>
        public GridLinePosition(int size)
        {
            m_size = size;
            // The int overload is the only constructor that forces the Absolute type; the double
            // overload keeps the default type.
            m_valueType = GridLineValueType.Absolute;
        }

		
		/// <summary>
		/// Creates a _column or row definition with a relative size based on a percent value. The value can be greater than 100, but this will cause the last _column or row to be cut off,
		/// </summary>
		/// <param name="size">Width or height of the _column or row in physical pixels.</param>
        public GridLinePosition(double size)
        {
            m_size = size;
        }

		/// <summary>
		/// Creates a _column or row definition with a relative size based on a percent value or an absolute based on the number of physical pixels. The value can be greater than 100, but this will cause the last _column or row to be cut off,
		/// </summary>
		/// <param name="size">Width or height of the _column or row in physical pixels.</param>
		/// <param name="valueType">Type of size, absolute or relative.</param>
        public GridLinePosition(double size, GridLineValueType valueType)
        {
            m_size = size;
            m_valueType = valueType;
        }

		/// <summary>
		/// Creates a _column or row definition with a relative size based on a percent value or an absolute based on the number of physical pixels. The value can be greater than 100, but this will cause the last _column or row to be cut off,
		/// </summary>
		/// <param name="size">Width or height of the _column or row in physical pixels.</param>
		/// <param name="valueType">Type of size, absolute or relative.</param>
		/// <param name="visible">Visibility of the _column or row.</param>
        public GridLinePosition(double size, GridLineValueType valueType, bool visible)
        {
            m_size = size;
            m_valueType = valueType;
            m_visible = visible;
        }

		
		/// <summary>
		/// Gets or sets the value of the size (width or height) of the _column or row.
		/// </summary>
		/// <remarks>
		/// If the <see cref="ValueType"/> is set to absolute, this property returns the size in physical pixels. If the <see cref="ValueType"/> is referenced, the size is returned in percent.
		/// </remarks>
        public double Value
        {
            get
            {
                return m_size;
            }
            set
            {
                // Nothing validates or clamps the value, so negative or zero sizes are stored as
                // given.
                this.m_size = value;
            }
        }

		/// <summary>
		/// Gets or sets the type of the size (absolute or or relative).
		/// </summary>
        /// <remarks>
        /// If the type is relative, the value is in percents and significates relative width or height of the panel. If the type is absolute, the value is in physical pixels.
        /// </remarks>
        public GridLineValueType ValueType
        {
            get
            {
                return m_valueType;
            }
            set
            {
                this.m_valueType = value;
            }
        }

		
		/// <summary>
		/// Gets or sets a value indicating if the _column or row is visible or not.
		/// </summary>
        /// <remarks>
        /// If the _column or row is not visible, it is cut off from the panel and set to collapse. The absolute borders in pixels is not changed.
        /// </remarks>
        public bool Visible
        {
            get
            {
                return m_visible;
            }
            set
            {
                this.m_visible = value;
            }
        }

        /// <summary>
        /// Gets the location of the _column or row in the parent panel.
        /// </summary>
        public int Location
        {
            get
            {
                return this.m_from;
            }
        }

		/// <summary>
		/// Method implemented for the <see cref="IUISerializable"/> interface, reads the property from the XML reader.
		/// </summary>
		/// <param name="reader">XML reader.</param>
		public void ReadXml(UIReader reader)
		{
			// Defaults are reset first, so missing attributes give a 100 size, Percentage type and
			// visible, which is the state WriteXml leaves out.
			m_valueType = GridLineValueType.Percentage;
			m_visible = true;
			m_size = 100;
			while (reader.MoveToNextAttribute())
			{
				switch (reader.Name)
				{
					// If both size attributes are present, the one read last sets both the size
					// and the type.
					case "Percentage":
						// Convert uses the current culture, so the parsed format has to match the
						// culture used by string.Format when writing.
						m_size = Convert.ToDouble(reader.Value);
						m_valueType = GridLineValueType.Percentage;
						break;
					case "Absolute":
						m_size = Convert.ToDouble(reader.Value);
						m_valueType = GridLineValueType.Absolute;
						break;
					case "Visible":
						m_visible = Convert.ToBoolean(reader.Value);
						break;
				}

			}
		}

		/// <summary>
		/// Method implemented for the <see cref="IUISerializable"/> interface, writes the property to the XML writer.
		/// </summary>
		/// <param name="writer">XML writer.</param>
		/// <param name="name">The string used for the XML element name.</param>
		public void WriteXml(UIWriter writer, string name)
		{
			writer.WriteStartElement(name);
			// A Percentage size of 100 is left out, because ReadXml restores it as the default.
			if (m_size != 100 || this.m_valueType != GridLineValueType.Percentage)
			{
				if (this.m_valueType == GridLineValueType.Percentage)
				{
					writer.WriteAttributeString("Percentage", string.Format("{0}", this.m_size));
				}
				else
				{
					// Absolute sizes are truncated to int and written through the unscaled helper,
					// so any fractional pixel is lost.
					writer.WriteUnscaledX("Absolute", (int)this.m_size);
				}	
			}
			// Only false is written, because ReadXml treats a missing attribute as visible.
			if (m_visible == false)
			{
				writer.WriteAttributeString("Visible", "false");
			}
			writer.WriteEndElement();
		}
	}
}
