/*
 * Maps style entries onto the properties of one owned UIBrush, decoding lazily when Brush is read
 * and only from the decode index onward, so unchanged entries are not applied twice. Serialization
 * goes through the brush, not the entry list.
 */
using System;

namespace Renvaren.UIElements.Themes
{
	public class UIBrushStyle : UIBaseStyle
	{
		public override void Dispose()
		{
			if (m_brush != null)
			{
				m_brush.Dispose();
				m_brush = null;
			}
		}

		public UIBrush Brush
		{
			get 
			{
				// Decodes only when entries were added or reset by Set since the last pass.
				if (m_lastDecodedIndex < m_styleValues.Count)
					DecodeBrushStyle();
				return m_brush;
			}
		}

		private void DecodeBrushStyle()
		{
			for (int i = m_lastDecodedIndex; i < m_styleValues.Count; i++)
			{
				StyleValue sv = m_styleValues[i];
				switch (sv.Name)
				{
					case "BackColor":
						// The cast requires a boxed Color; a value of another type makes it throw.
						m_brush.BackColor = (System.Drawing.Color)sv.Value;
						sv.KnownProperty = true;
						break;
					case "BorderThickness":
						m_brush.BorderThickness = (int)sv.Value;
						sv.KnownProperty = true;
						break;
					case "BorderColor":
						m_brush.BorderColor = (System.Drawing.Color)sv.Value;
						sv.KnownProperty = true;
						break;
					case "Gradient":
						m_brush.Gradient = sv.Value as Renvaren.Drawing.GradientColor;
						sv.KnownProperty = true;
						break;
					case "Image":
						// A non-Image value is ignored, but the entry is still marked known and so
						// is not written by the base WriteXml.
						if (sv.Value is System.Drawing.Image)
						{
							m_brush.Image = sv.Value as System.Drawing.Image;
							m_brush.SharedImage = true;
						}
						sv.KnownProperty = true;
						break;
					case "ImageProperties":
						m_brush.ImageBrushProperties = (ImageBrushProperties)sv.Value;
						sv.KnownProperty = true;
						break;
					case "ImageLayout":
						m_brush.ImageLayout = (ImageLayout)sv.Value;
						sv.KnownProperty = true; 
						break;
				}
				// Any unrecognized name sets the CustomProperty flag on the style.
				if (!sv.KnownProperty)
					m_flags |= InternalStyleFlags.CustomProperty;
			}
			m_lastDecodedIndex = m_styleValues.Count;
		}

		public override void WriteXml(UIWriter writer, string name)
		{
			UIBrush brush = Brush;
			if (brush != null && !brush.IsNULL)
			{
				brush.WriteXml(writer, name);
			}
		}

		public override void ReadXml(UIReader reader)
		{
			// Reads straight into the brush, without adding style entries.
			m_brush.ReadXml(reader); 
		}

		private UIBrush m_brush = new UIBrush();
	}
}
