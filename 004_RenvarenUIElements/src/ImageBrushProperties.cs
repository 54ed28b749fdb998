using System;
using System.Drawing;
using System.Windows.Forms;
using System.Drawing.Imaging;

namespace Renvaren.UIElements
{
	/// <summary>
	/// Represents the transparency of the image and the size of the repeating block.
	/// </summary>
	/// <remarks>
	/// <para type="warning">Repeat block is available in WM SDK only.</para>
	/// </remarks>
	public struct ImageBrushProperties
	{
		/// <summary>
		/// This flag is not part of Equals or IsEmpty; in drawing it forces the background to be
		/// filled under the image.
		/// </summary>
		internal bool HasAlphaChannel;

		/// <summary>
		/// Color which will be considered transparent when the image is drawn. The value is set to <see cref="Color.Transparent"/> when you pass color with <see cref="Color.A"/> equal to zero.
		/// </summary>
		private Color m_transparentColor;

		/// <summary>
		/// Center of the repeating block.
		/// </summary>
		private Point m_repeatBlockCenter;

		/// <summary>
		/// Size of the repeating block.
		/// </summary>
		private Size m_repeatBlockSize;

		/// <summary>
		/// Creates the structure with the defined transparency.
		/// </summary>
		/// <param name="transparentColor">Transparency color.</param>
        public ImageBrushProperties(Color transparentColor)
        {
			// An empty Color is stored as Transparent, whose alpha of 0 turns colour keying off
			// when drawing.
			m_transparentColor = (!transparentColor.IsEmpty) ? transparentColor : Color.Transparent;
			HasAlphaChannel = false;
			// A center of (-1, -1) and an empty size form the no-repeat-block state that IsEmpty
			// checks for.
			m_repeatBlockCenter = new Point(-1, -1);
			m_repeatBlockSize = Size.Empty;
		}

		/// <summary>
		/// Creates the structure with the defined size of the repeating block.
		/// </summary>
        /// <param name="resize">Size of the block.</param>
		/// <param name="resizeCenter">Center of the repeating block.</param>
        public ImageBrushProperties(Size resize, Point resizeCenter)
        {
			m_transparentColor = Color.Transparent;
			HasAlphaChannel = false;
            m_repeatBlockCenter = resizeCenter;
            m_repeatBlockSize = resize;
        }

		/// <summary>
		/// Creates the structure with the defined transparency and the size of the repeating block.
		/// </summary>
        /// <param name="transparentColor">Transparency color.</param>
        /// <param name="resize">Size of the block.</param>
		/// <param name="resizeCenter">Center of the repeating block.</param>
        public ImageBrushProperties(Color transparentColor, Size resize, Point resizeCenter)
        {
            m_transparentColor = (!transparentColor.IsEmpty) ? transparentColor : Color.Transparent;
            HasAlphaChannel = false;
            m_repeatBlockCenter = resizeCenter;
            m_repeatBlockSize = resize;
        }

		/// <summary>
		/// Creates the structure with the defined size of the repeating block.
		/// </summary>
        /// <param name="resizeCenterX">Coordinate for the center horizontal axis of the repeating block.</param>
        /// <param name="resizeCenterY">Coordinate for the center vertical axis of the repeating block.
        /// </param>
		/// <param name="resizeWidth">Width of the repeating block.</param>
		/// <param name="resizeHeight">Height of the repeating block.</param>
        public ImageBrushProperties(int resizeCenterX, int resizeCenterY, int resizeWidth, int resizeHeight)
        {
			m_transparentColor = Color.Transparent;
			HasAlphaChannel = false;
            m_repeatBlockCenter = new Point(resizeCenterX, resizeCenterY);
            m_repeatBlockSize = new Size(resizeWidth, resizeHeight);
        }

		/// <summary>
		/// Color which will be considered transparent when the image is drawn.
		/// </summary>
		public Color TransparentColor
		{
			get
			{
				return m_transparentColor;
			}
			set
			{
				m_transparentColor = (!value.IsEmpty) ? value : Color.Transparent;
			}
		}

        /// <summary>
        /// Gets or sets the position of the center of the repeated block.
        /// </summary>
		/// <remarks>
		/// <para type="warning">Available only in WM SDK.</para>
		/// <para>When you want the repeat block to start from an specific point, you need to set <see cref="ImageBrush.Layout"/> to original and set the repeat block center +half of the <see cref="RepeatBlockSize"/>.</para>
		/// </remarks>
        public Point RepeatBlockCenter
        {
            get
            {
                return m_repeatBlockCenter;
            }
            set
            {
                m_repeatBlockCenter = value;
            }
        }

		/// <summary>
		/// Gets or sets the size of the repeating block.
		/// </summary>
		/// <remarks>
		/// The repeating block is has the size defined by this property, starts at the position defined by <see cref="RepeatBlockCenter"/> position and is repeated inside the control area.
		/// <para type="warning">Available only in WM SDK.</para>
		/// </remarks>
        public Size RepeatBlockSize
        {
            get
            {
                return m_repeatBlockSize;
            }
            set
            {
                m_repeatBlockSize = value;
            }
        }

		/// <summary>
		/// Determines whether two properties objects are equal.
		/// </summary>
		/// <param name="src">Objet to compare with this instance.</param>
		/// <returns>True if equal.</returns>
        public bool Equals(ImageBrushProperties src)
        {
            // HasAlphaChannel is not compared, so two values that differ only in that flag are
            // equal.
            return (m_transparentColor == src.m_transparentColor && 
				m_repeatBlockCenter.Equals(src.m_repeatBlockCenter) &&
                m_repeatBlockSize.Equals(src.m_repeatBlockSize));
        }

		/// <summary>
		/// Gets an empty brush image properties struct.
		/// </summary>
		public static readonly ImageBrushProperties Empty = new ImageBrushProperties(Size.Empty, new Point(-1, -1));

		/// <summary>
		/// Gets a value indicating whether the properties structure is empty or not.
		/// </summary>
		public bool IsEmpty
		{
			get
			{
				// Any colour with alpha 0 counts as empty, not only Color.Transparent.
				return m_transparentColor.A == 0 &&
						m_repeatBlockCenter.X == -1 &&
						m_repeatBlockCenter.Y == -1 &&
						m_repeatBlockSize == Size.Empty;
			}
		}

		/// <summary>
		/// Returns a string representation of the obect. There is one ultility converter defined for this object. If you need to store a string value, use the .Net conversion methods only.
		/// </summary>
		/// <returns>Returns a string representation of the object.</returns>
        public override string ToString()
        {
			return string.Format("#{0:X},Center[{1},{2}],Size[{3},{4}]",
				m_transparentColor.ToArgb(), m_repeatBlockCenter.X, m_repeatBlockCenter.Y, m_repeatBlockSize.Width, m_repeatBlockSize.Height);
        }

        /// <summary>
        /// Sets the values to ImageBrushProperties.
        /// </summary>
        /// <param name="str">A string representation of ImageBrushProperties.</param>
        /// <returns>True if successfull.</returns>
		public bool FromString(string str)
		{
			// This always returns false and leaves the struct unchanged.
			return false;
		}

		#region Support for low level drawing

		/// <summary>
		/// Gets native image primitives which uses the graphics defiined by <see cref="UIPaintEventArgs"/> 
		/// and applies filters defined by <see cref="ImageAttributes"/>.
		/// </summary>
		/// <param name="e">Paint event data.</param>
		/// <param name="attr">Image attributes.</param>
		/// <returns>Structure which draws images using the system native functionality.</returns>
        internal IImagePrimitives GetImagePrimitives(UIPaintEventArgs e, ImageAttributes attr)
        {
			// The virtual buffer is used only while no rounded clip is active; otherwise drawing
			// goes through Graphics so the clip applies.
			Renvaren.Drawing.VirtualBitmap vg = (e.RoundClipCounter == 0) ? e.VirtualBuffer : null;
            if (attr == null)
            {
				if (vg != null)
				{
				    return new NormalImageToVirtualBuffer(vg, e.Graphics);
				}
			    return new NormalImageToGraphics(e.Graphics);
            }
			if (vg != null)
			{
				return new AttrImageToVirtualBuffer(vg, e.Graphics, attr);
			}
            return new AttrImageToGraphics(e.Graphics, attr); 
		}
		#endregion

		#region Tooling

		/// <summary>
		/// Draws the image manually via GDI at the given the place considering the fast clip rectangle.
		/// </summary>
		/// <param name="e">Draw event argument.</param>
		/// <param name="image">Image to be drawn.</param>
		/// <param name="dstPos">Destination rectangle.</param>
		internal static void DrawImage(UIPaintEventArgs e, System.Drawing.Image image, System.Drawing.Point dstPos)
		{
			System.Drawing.Size imgSize = image.Size;
			System.Drawing.Rectangle cr = e.Clip.Rectangle;
			int offsetX = 0, offsetY = 0;
			// Each edge that lies outside the clip is cut off, and the same amount moves the
			// source offset. Example: clip left at 10 and image at x = 4 gives a source x of 6 and
			// a width 6 smaller.
			if (cr.Left > dstPos.X)
			{
				offsetX = cr.Left - dstPos.X;
				imgSize.Width -= offsetX;
				dstPos.X = cr.X;
			}
			if (cr.Top > dstPos.Y)
			{
				offsetY = cr.Top - dstPos.Y;
				imgSize.Height -= offsetY;
				dstPos.Y = cr.Y;
			}
			if (cr.Right < dstPos.X + imgSize.Width)
			{
				imgSize.Width = cr.Right - dstPos.X;
			}
			if (cr.Bottom < dstPos.Y + imgSize.Height)
			{
				imgSize.Height = cr.Bottom - dstPos.Y;
			}
			// An image entirely outside the clip ends with a zero or negative size and is skipped.
			if (imgSize.Width > 0 && imgSize.Height > 0)
			{
                Renvaren.Drawing.GraphicsEx.DrawImageEx(e.Graphics, image, new System.Drawing.Rectangle(dstPos.X, dstPos.Y, imgSize.Width, imgSize.Height), new System.Drawing.Rectangle(offsetX, offsetY, imgSize.Width, imgSize.Height));
			}
		}

		internal void DrawImage(UIPaintEventArgs e, System.Drawing.Image image, ImageLayout imgLayout, System.Drawing.Rectangle dstRect, System.Drawing.Rectangle clipRectangle, 
			System.Drawing.Point origin, System.Drawing.Brush bkgBrush, System.Drawing.Brush outerBrush, System.Drawing.Point panoramaOffset)
		{
			ImageAttributes attr = null;
			System.Drawing.Size imgSize = image.Size;
			bool repeatBlock = m_repeatBlockSize.Width > 0 || m_repeatBlockSize.Height > 0;
			// Colour keying is used only when the colour has a non-zero alpha; the key is a single
			// colour, the same for low and high.
			if (m_transparentColor.A != 0)
			{
				attr = new ImageAttributes();
				attr.SetColorKey(m_transparentColor, m_transparentColor);
			}
            if (bkgBrush != null)
            {
                // When the image can show through, the whole clip is filled once and the brush is
                // cleared, so later steps don't fill again.
                if (HasAlphaChannel || attr != null)
				{
					e.Graphics.FillRectangle(bkgBrush, clipRectangle);
					bkgBrush = null;
				}
            }
			if (imgLayout == ImageLayout.Stretch)
			{
                // shrink clip rectangle to improve performance
                UIClip prevClip = UIClip.Empty;
                UIClip prev = e.Clip;
				// The clip is narrowed only when the clip rectangle cuts the destination, so the
				// stretched draw does less work.
				if (clipRectangle.X > dstRect.X ||
					clipRectangle.Y > dstRect.Y ||
					clipRectangle.Right < dstRect.Right ||
					clipRectangle.Bottom < dstRect.Bottom)
				{
					prevClip = new UIClip(clipRectangle);
					e.SetClip(prevClip);
				}

                Renvaren.Drawing.GraphicsEx.DrawImageEx(e.Graphics, image, dstRect, new System.Drawing.Rectangle(0, 0, imgSize.Width, imgSize.Height), attr);
                // Region is null exactly when no narrower clip was set, so only a clip created
                // here is restored and disposed.
                if (prevClip.Region != null)
                {
                    e.SetClip(prev);
                    prevClip.Region.Dispose();
                }
            }
			else
			{
                // Repeat-block drawing takes over every non-stretch layout and ignores origin,
                // panorama offset and the background brush.
                if (repeatBlock)
                {
                    Renvaren.Drawing.GraphicsEx.DrawImage(e.Graphics, image, dstRect, clipRectangle, m_repeatBlockSize, m_repeatBlockCenter, attr);
					return;
                }

                IImagePrimitives draw = GetImagePrimitives(e, attr);
				// A positive panorama offset replaces the origin on that axis, and the offset is
				// added to the source position for ImageLayout.None.
				if (panoramaOffset.X > 0)
					origin.X = 0;
				if (panoramaOffset.Y > 0)
					origin.Y = 0;

				if (imgLayout == ImageLayout.None)
				{
					System.Drawing.Point imgPos;
					System.Drawing.Rectangle imgArea = CalculateImageArea(image, dstRect, clipRectangle, origin, out imgPos);
					
					DrawImageAndFill(draw, image, dstRect, imgArea, 
						new System.Drawing.Rectangle(imgPos.X + panoramaOffset.X, imgPos.Y + panoramaOffset.Y, imgArea.Width, imgArea.Height), bkgBrush);
					return;
				}

				if (imgLayout == ImageLayout.Center)
				{
					// On an axis with a repeat block size, the image is treated as filling the
					// destination on that axis.
					System.Drawing.Size sz = new System.Drawing.Size(m_repeatBlockSize.Width > 0 ? dstRect.Width : imgSize.Width, 
						m_repeatBlockSize.Height > 0 ? dstRect.Height : imgSize.Height);
					System.Drawing.Point pt = dstRect.Location;
					System.Drawing.Point imgPos = new System.Drawing.Point((sz.Width - dstRect.Width) / 2, (sz.Height - dstRect.Height) / 2);
					// A positive imgPos means the image is larger than the destination: the source
					// starts at that offset and only the destination size is drawn. Otherwise the
					// image is moved inward by the negative offset. Example: a 100 pixel image in
					// 60 pixels gives a source offset of 20.
					if (imgPos.X > 0)
					{
						sz.Width = dstRect.Width;
					}
					else
					{
						pt.X -= imgPos.X;
						imgPos.X = 0;
					}
					if (imgPos.Y > 0)
					{
						sz.Height = dstRect.Height;
					}
					else
					{
						pt.Y -= imgPos.Y;
						imgPos.Y = 0;
					}
					System.Drawing.Rectangle imgArea = new System.Drawing.Rectangle(pt.X, pt.Y, sz.Width, sz.Height);
					imgPos.X += imgArea.X - pt.X;
					imgPos.Y += imgArea.Y - pt.Y;

					DrawImageAndFill(draw, image, dstRect, imgArea, new System.Drawing.Rectangle(imgPos.X, imgPos.Y, imgArea.Width, imgArea.Height), bkgBrush);
					return;
				}
				
				if (imgLayout == ImageLayout.Tile)
				{
					System.Drawing.Point cp = clipRectangle.Location;
					// get start pos
					System.Drawing.Point imgPos = new System.Drawing.Point((cp.X - (dstRect.Left - origin.X)) % imgSize.Width, 
						(cp.Y - (dstRect.Top - origin.Y)) % imgSize.Height);
					// C# % keeps the sign of the dividend, so a negative remainder is folded into
					// 0 to the tile size. Example: -30 with a 100 pixel tile gives 70.
					if (imgPos.X < 0)
						imgPos.X = imgSize.Width - (-imgPos.X % imgSize.Width);
					if (imgPos.Y < 0)
						imgPos.Y = imgSize.Height - (-imgPos.Y % imgSize.Height);
					while (cp.Y < clipRectangle.Bottom)
					{ 
						// Only the first row and column start partway into a tile; after them
						// imgPos is reset to 0 so whole tiles follow.
						int height = imgSize.Height - imgPos.Y;
						int x = cp.X;
						int sx = imgPos.X;

						if (cp.Y + height > clipRectangle.Bottom)
						{
							height = clipRectangle.Bottom - cp.Y;
						}
						while (cp.X < clipRectangle.Right)
						{
							int width = imgSize.Width - imgPos.X;
							if (cp.X + width > clipRectangle.Right)
							{
								width = clipRectangle.Right - cp.X;
							}
                            draw.DrawImage(image, new System.Drawing.Rectangle(cp.X, cp.Y, width, height), new System.Drawing.Rectangle(imgPos.X, imgPos.Y, width, height));
							imgPos.X = 0;
							cp.X += width;
						}
						cp.Y += height;
						imgPos.Y = 0;
						// Each new row starts again from the clip's left edge and the first column
						// offset.
						imgPos.X = sx;
						cp.X = x;
					}
					return;
				}
				if (imgLayout == ImageLayout.Fill)
				{
					System.Drawing.Rectangle imgArea;
					// Compares the aspect ratios using cross products so there is no float
					// division. A relatively wider image is cropped horizontally around its
					// centre: a 200x100 image in a 100x100 destination keeps the 100 pixel wide
					// middle.
					if (imgSize.Width * dstRect.Height >= dstRect.Width * imgSize.Height)
					{
						int deltaX = dstRect.Width * imgSize.Height / dstRect.Height;
						imgArea = new System.Drawing.Rectangle((imgSize.Width - deltaX) / 2, 0, deltaX, imgSize.Height);
					}
					else
					{
						int deltaY = dstRect.Height * imgSize.Width / dstRect.Width;
						imgArea = new System.Drawing.Rectangle(0, (imgSize.Height - deltaY) / 2, imgSize.Width, deltaY);
					}

					DrawImageAndFill(draw, image, dstRect, dstRect, imgArea, bkgBrush);
					return ;
				}
				if (imgLayout == ImageLayout.Fit)
				{
					// get source area
					System.Drawing.Rectangle imgArea = new System.Drawing.Rectangle(0, 0, imgSize.Width, imgSize.Height);
					System.Drawing.Rectangle area = dstRect;
					// The image is letterboxed inside dstRect with its aspect ratio kept. Example:
					// 100x50 into 200x200 gives 200x100 at y + 50.
					if (imgSize.Width * dstRect.Height <= dstRect.Width * imgSize.Height)
					{
						area.Width = imgSize.Width * dstRect.Height / imgSize.Height;
						area.X += (dstRect.Width - area.Width) / 2;
					}
					else
					{
						area.Height = imgSize.Height * dstRect.Width / imgSize.Width;
						area.Y += (dstRect.Height - area.Height) / 2;
					}

                    DrawImageAndFill(draw, image, dstRect, area, imgArea, bkgBrush);
				}
			}
		}

		private static System.Drawing.Rectangle CalculateImageArea(System.Drawing.Image image, System.Drawing.Rectangle dstRect, System.Drawing.Rectangle clipRectangle, System.Drawing.Point origin, out System.Drawing.Point imgPos)
		{
			System.Drawing.Point pt = clipRectangle.Location;
			System.Drawing.Size imgSize = image.Size;
			imgPos = new System.Drawing.Point(0, 0);
			// Unlike Tile, a negative remainder is made positive here and not folded into the tile
			// size: -30 becomes 30, not 70.
			imgPos.X = (pt.X - (dstRect.Left - origin.X)) % imgSize.Width;
			if (imgPos.X < 0)
				imgPos.X = (-imgPos.X) % (imgSize.Width);
			imgPos.Y = (pt.Y - (dstRect.Top - origin.Y)) % imgSize.Height;
			if (imgPos.Y < 0)
				imgPos.Y = (-imgPos.Y) % (imgSize.Height);
			// pt starts at clipRectangle.Location, so these two checks never move it; only the
			// later edge trimming changes the size.
			if (clipRectangle.Left > pt.X)
			{
				imgPos.X += (clipRectangle.Left - pt.X);
				pt.X = clipRectangle.Left;
			}
			if (clipRectangle.Top > pt.Y)
			{
				imgPos.Y += (clipRectangle.Top - pt.Y);
				pt.Y = clipRectangle.Top;
			}
			imgSize.Width -= imgPos.X;
			if (pt.X + imgSize.Width > clipRectangle.Right)
				imgSize.Width = clipRectangle.Right - pt.X;
			imgSize.Height -= imgPos.Y;
			if (pt.Y + imgSize.Height > clipRectangle.Bottom)
				imgSize.Height = clipRectangle.Bottom - pt.Y;

			return new System.Drawing.Rectangle(pt.X, pt.Y, imgSize.Width, imgSize.Height);		
		}

		private void DrawImageAndFill(IImagePrimitives draw, System.Drawing.Image image, System.Drawing.Rectangle dstRect, 
			System.Drawing.Rectangle imgArea, System.Drawing.Rectangle imgRect, System.Drawing.Brush bkgBrush)
		{
			if (bkgBrush != null)
			{
				// When the image can show through, the whole destination is filled; otherwise only
				// the area around the drawn image is filled.
				if (HasAlphaChannel ||
					this.TransparentColor != System.Drawing.Color.Transparent)
				{
					draw.Graphics.FillRectangle(bkgBrush, dstRect);
				}
				else if (imgArea != dstRect)
				{
					FillRectOutdoor(draw.Graphics, dstRect, imgArea, bkgBrush);
				}
			}

			draw.DrawImage(image, imgArea, imgRect);
		}

		private void FillRectOutdoor(System.Drawing.Graphics gr, System.Drawing.Rectangle rect, System.Drawing.Rectangle hole, System.Drawing.Brush brush)
		{
			if (brush == null)
				return ;
			// The hole is first limited to rect, so the four strips never go outside it.
			int left = (hole.Left < rect.Left) ? rect.Left : hole.Left;
			int top = (hole.Top < rect.Top) ? rect.Top : hole.Top;
			int right = (hole.Right > rect.Right) ? rect.Right : hole.Right;
			int bottom = (hole.Bottom > rect.Bottom) ? rect.Bottom : hole.Bottom;
		
			// Top and bottom strips use the full width and the side strips only the hole's height,
			// so no pixel is filled twice.
			if (top > rect.Top)
				gr.FillRectangle(brush, System.Drawing.Rectangle.FromLTRB(rect.Left, rect.Top, rect.Right, top));
			if (bottom < rect.Bottom)
				gr.FillRectangle(brush, System.Drawing.Rectangle.FromLTRB(rect.Left, bottom, rect.Right, rect.Bottom));
			if (left > rect.Left)
				gr.FillRectangle(brush, System.Drawing.Rectangle.FromLTRB(rect.Left, top, left, bottom));
			if (right < rect.Right)
				gr.FillRectangle(brush, System.Drawing.Rectangle.FromLTRB(right, top, rect.Right, bottom));
		}

		#endregion
	}
}
