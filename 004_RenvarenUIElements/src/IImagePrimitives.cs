/*
 * Hides where image parts are drawn: one implementation draws through a Graphics, the other writes
 * straight into a VirtualBitmap back buffer, and both apply the given ImageAttributes.
 * GetImagePrimitives picks one per paint, and the layout code then calls only DrawImage and, for
 * background fills, Graphics.
 */
using System.Drawing;
using System.Drawing.Imaging;

namespace Renvaren.UIElements
{
	/// <summary>Draws image parts to a Graphics or straight into a back buffer.</summary>
	internal interface IImagePrimitives
	{
		/// <summary>The Graphics used for fills around the images.</summary>
		Graphics Graphics { get; }

		/// <summary>
		/// Copies the srcRect part of img, in image pixels, into destRect; the layout code sizes
		/// both to clipped tiles or areas.
		/// </summary>
		void DrawImage(Image img, Rectangle destRect, Rectangle srcRect);
	}

	internal struct AttrImageToGraphics : IImagePrimitives
	{
		private ImageAttributes m_imageAttr;
		private Graphics m_graphics;

		public AttrImageToGraphics(Graphics graphics, ImageAttributes imageAttr)
		{
			m_graphics = graphics;
			m_imageAttr = imageAttr;
		}

		public Graphics Graphics
		{
			get
			{
				return m_graphics;
			}
		}
		
		public void DrawImage(System.Drawing.Image img, System.Drawing.Rectangle destRect, System.Drawing.Rectangle srcRect)
		{
            // The Graphics overload of DrawImageEx takes the source rectangle as separate X, Y,
            // Width and Height values.
            Renvaren.Drawing.GraphicsEx.DrawImageEx(m_graphics, img, destRect, srcRect.X, srcRect.Y, srcRect.Width, srcRect.Height, m_imageAttr);
		}
	}
	
	internal struct AttrImageToVirtualBuffer : IImagePrimitives
	{
		private ImageAttributes m_imageAttr;
		private Renvaren.Drawing.VirtualBitmap m_graphics;
		/// <summary>
		/// Kept apart from the buffer because background fills still go through Graphics while
		/// images go into the buffer.
		/// </summary>
		private Graphics m_gr;

		public AttrImageToVirtualBuffer(Renvaren.Drawing.VirtualBitmap graphics, Graphics gr, ImageAttributes imageAttr)
		{
			m_gr = gr;
			m_graphics = graphics;
			m_imageAttr = imageAttr;
		}

		public Graphics Graphics
		{
			get
			{
				return m_gr;
			}
		}
		
		public void DrawImage(System.Drawing.Image img, System.Drawing.Rectangle destRect, System.Drawing.Rectangle srcRect)
		{
			Renvaren.Drawing.GraphicsEx.DrawImageEx(m_graphics, img, destRect, srcRect, m_imageAttr);
		}
	}
}
