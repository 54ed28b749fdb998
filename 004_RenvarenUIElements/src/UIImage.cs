using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Imaging;
using System.Windows.Forms;
using System.IO;
using Renvaren.Drawing;

namespace Renvaren.UIElements
{
	/// <summary>
	/// Specifies how an image is positioned within a <see cref="UIImage"/> control.
	/// </summary>
	public enum ImageSizeMode
	{
		/// <summary>
		/// The image is placed in the upper-left corner. If it is too large for a control it is clipped.
		/// </summary>
		CenterImage,
		/// <summary>
		/// The image is shrunk or enlarged, ignoring its aspect ratio, to fit the size of the <see cref="UIImage"/>.
		/// </summary>
		StretchImage,
		/// <summary>
		/// Size and position of the image is adjusted automaticaly so that image is centered in <see cref="UIImage"/> and its aspect ratio is preserved. The entire image is fit in the <see cref="UIImage"/>.
		/// </summary>
		Fit,
		/// <summary>
		/// Size of the control is adjusted to fit size of the image.
		/// </summary>
		AutoSize
	}
	/// <summary>
	/// Specifies how the <see cref="UIImage.ImageSource"/> property is interpreted.
	/// </summary>
	public enum ImageSourceType
	{
		/// <summary>
		/// The <see cref="UIImage.ImageSource"/> property should be interpreted as <see cref="System.Drawing.Image"/>.
		/// </summary>
		Image,
		/// <summary>
		/// The <see cref="UIImage.ImageSource"/> property should be interpreted as byte array.
		/// </summary>
		ByteArray,
		/// <summary>
		/// The <see cref="UIImage.ImageSource"/> property should be interpreted as <see cref="System.IO.Stream"/>.
		/// </summary>
		Stream,
		/// <summary>
		/// The <see cref="UIImage.ImageSource"/> property should be interpreted as string (encoded in Base-64-digit).
		/// </summary>
		Base64,
		/// <summary>
		/// The <see cref="UIImage.ImageSource"/> property should be interpreted as string containing path to the image.
		/// </summary>
		FilePath
	}

	/// <summary>
	/// Element that draws specific image.
	/// </summary>
	/// <remarks>The image is specified in <see cref="ImageSource"/> property so the value of <see cref="ImageSource"/> must correspond to <see cref="ImageSourceType"/>.
	/// <note> Right-to-left reading order and right alignment has no impact on this type of element.</note>
	/// </remarks>
	public class UIImage : UIControl
	{
		/// <summary>
		/// True only when this control created _Image from a stream, bytes or a file. An image
		/// supplied by the caller is never disposed here.
		/// </summary>
		bool _DisposeImage = false;
		Image _Image = null;
		ImageAttributes m_imageAttributes;
		Image _DefaultImage = null;

		ImageSizeMode _sizeMode = ImageSizeMode.CenterImage;
		Color m_imageTransparentColor = Color.Transparent;

		ImageSourceType _ImageSourceType = ImageSourceType.Image;
		/// <summary>
		/// Held through a weak reference, so the source object can be collected. ImageSource may
		/// then return null while Image is still shown.
		/// </summary>
		WeakReference _ImageSource = null;

		/// <summary>
		/// Create instance of <see cref="UIImage"/>.
		/// </summary>
		public UIImage()
		{
			// The element ignores the mouse and takes no focus or tab stop.
			SetFlags(ElementInternalFlags.TransparentMouse, 
				ElementInternalFlags.IsFocusable | ElementInternalFlags.TransparentMouse | ElementInternalFlags.IsTabStop);
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				if (_Image != null)
				{
					if (_DisposeImage) _Image.Dispose();
				}
				if(m_imageAttributes!=null)
					m_imageAttributes=null;
				_Image = null;
			}
			_ImageSource = null;
			base.Dispose (disposing);
		}

		/// <summary>
		/// Gets or sets a value that specifies how an image is positioned within a <see cref="UIImage"/>.
		/// </summary>
		[DefaultValue(ImageSizeMode.CenterImage)]
		public ImageSizeMode ImageSizeMode 
		{
			get { return _sizeMode; }
			set 
			{
				if ( _sizeMode  != value )
				{
					_sizeMode  = value;
					ResetAutoSizeValue();
					// Keeps AutoSize in step with the AutoSize mode. OnAutoSizeChanged handles the
					// reverse direction.
					AutoSize = (_sizeMode == ImageSizeMode.AutoSize);
					Invalidate();
				}
			}
		}

		public Image Image
		{
			get { return _Image; }
			set 
			{
				if (_DisposeImage && _Image != null && _Image != value)
					_Image.Dispose();
				_DisposeImage = false;
				_Image = value;
				if (AutoSize)
					ResetAutoSizeValue();
				Invalidate();
			}
		}

		protected virtual bool ShouldSerializeImage()
		{
			return (this.Image != null);
		}

		public virtual void ResetImage()
		{
			this.Image = null;
		}

		public Color ImageTransparentColor
		{
			get { return m_imageTransparentColor; }
			set
			{
				if (value != m_imageTransparentColor)
				{
					// An empty color is stored as Transparent, and that color becomes the color
					// key. The key range is a single color, so only exact matches turn
					// transparent.
					value = (value.IsEmpty) ? Color.Transparent : value;
					m_imageTransparentColor = value;

					if (m_imageAttributes == null)
						m_imageAttributes = new ImageAttributes();

					m_imageAttributes.SetColorKey(value, value);
					Invalidate();
				}
			}
		}


		public Image DefaultImage
		{
			get { return _DefaultImage; }
			set 
			{
				_DefaultImage = value;
				// A repaint is needed only when the default image is actually the one shown, that
				// is, when there is no image or its width is 0.
				if (_Image == null || _Image.Width == 0)
					Invalidate();
			}
		}

		protected virtual bool ShouldSerializeDefaultImage()
		{
			return (this.DefaultImage != null);
		}

		public virtual void ResetDefaultImage()
		{
			this.DefaultImage = null;
		}

		/// <summary>
		/// Gets or sets value that specifies how the <see cref="ImageSource"/> property of the <see cref="UIImage"/> is interpreted.
		/// </summary>
		[DefaultValue(ImageSourceType.Image)]
		public ImageSourceType ImageSourceType
		{
			get { return _ImageSourceType; }
			set
			{
				_ImageSourceType = value;
			}
		}
		/// <summary>
		/// Gets or sets object that is displayed as image.
		/// </summary>
		public object ImageSource
		{
			get 
			{
				if (_ImageSource == null || !_ImageSource.IsAlive)
					return null;
				return _ImageSource.Target;
			}
			// The image that was built from the previous source is disposed before the new value
			// is read. An empty string, char array or byte array leaves no image.
			set 
			{
				if (_Image != null)
				{
					if (_DisposeImage)
					{
						_Image.Dispose();
						_Image = null;
					}
				}
				_ImageSource = null;

				object o = value;

				if (o != null)
				{
					_ImageSource = new WeakReference(o);
					switch (_ImageSourceType)
					{
						case ImageSourceType.Image:
							if (o is System.Drawing.Image)
							{
								_DisposeImage = false;
								this.Image = ((Image)o);
								return;
							}
							break;
						case ImageSourceType.Base64:
							try
							{
								if (o is string)
								{
									string str = (string)o;
									if (str == string.Empty) return;
									else o = Convert.FromBase64String(str);
								}else if (o is char[])
								{
									char[] c = o as char[];
									if (c.Length == 0) return;
									else o = Convert.FromBase64CharArray(c, 0, c.Length);
								}
								else
									break;
							}
							catch(FormatException)
							{
								throw new FormatException("ImageSourceType is set to ImageSourceType.Base64 and the value is not in base 64 format.");
							}
							// Decoded bytes fall through to the byte array case and then to the
							// stream case, so all of these sources end in one Bitmap.
							goto case ImageSourceType.ByteArray;
						case ImageSourceType.ByteArray:
							if (o is Byte[])
							{
								Byte[] buff = (Byte[])o;
								if (buff.Length == 0) return;
								o = new System.IO.MemoryStream(buff);
							}
							else
								break;
							goto case ImageSourceType.Stream;
						case ImageSourceType.Stream:
							if (o is System.IO.Stream)
							{
								this.Image = new Bitmap((System.IO.Stream)o);
								_DisposeImage = true;
								return;
							}
							break;
						case ImageSourceType.FilePath:
							if (o is string)
							{
								string path = (string)o;
								// An empty path leaves the image unchanged. A path that does not
								// exist shows DefaultImage, which this control must not dispose.
								if (path != string.Empty)
								{
									if (System.IO.File.Exists(path))
									{
										this.Image = new Bitmap(path);
										_DisposeImage = true;
									}
									else
									{
										_DisposeImage = false;
										this.Image = DefaultImage;
									}
								}
								return;
							}
							break;
						default:
							break;
					}
					// Reached only when the value's type does not suit ImageSourceType. The weak
					// reference to it has already been stored by then.
					throw new ArgumentException(string.Format("Specified object type {0} does not correspond to current ImageSourceType which is {1}", 
						(value==null)?"(null)": value.GetType().FullName, _ImageSourceType));
				}
			}
		}

		/// <summary>
		/// Processes paint message.
		/// </summary>
		/// <param name="e">Paint state.</param>
		/// <param name="rect">Region that should be painted - shifted to PaintEventArgs.Location.</param>
		/// <remarks>
		/// The origin (Graphics.TransformPoint(Point.Empty)) of e.Graphics points to PaintEventArgs.Location.
		/// The rect equals to the client rectangle.
		/// </remarks>
		protected override void OnPaint(UIPaintEventArgs e, Rectangle rect)
		{
			Image img = this._Image;
			Size s = rect.Size;
			if (s.Width <= 0 || s.Height <= 0)
				return;

			// An image of width 0 counts as missing, so DefaultImage is drawn in its place.
			if (img == null || img.Width == 0)
				img = this._DefaultImage;

			if (img != null && img.Width > 0)
			{
				Size imgSize = img.Size;
				// This branch also catches CenterImage, so the centered branch below is never
				// reached. Both modes draw the top-left part of the image, clipped to the client
				// size.
				if (_sizeMode == ImageSizeMode.CenterImage || _sizeMode == ImageSizeMode.AutoSize)
				{
					if (imgSize.Width > s.Width)
						imgSize.Width = s.Width;
					if (imgSize.Height > s.Height)
						imgSize.Height = s.Height;
					
					GraphicsEx.DrawImageEx(e.Graphics, img, new Rectangle(rect.X, rect.Y, imgSize.Width, imgSize.Height), new Rectangle(0, 0, imgSize.Width, imgSize.Height), m_imageAttributes);
				}
				else if (_sizeMode == ImageSizeMode.Fit)
				{
					Size cs = rect.Size;
					// Uses the smaller scale so the whole image fits. For example, an image of
					// 200x100 in a 100x100 client gives a scale of 0.5, drawn at 100x50 and placed
					// 25 pixels down.
					double r = Math.Min((double)cs.Width / (double)imgSize.Width, (double)cs.Height / (double)imgSize.Height);
					Rectangle r0 = new Rectangle(0, 0, (int)(imgSize.Width * r), (int)(imgSize.Height * r));
					r0.Location = new Point(rect.Left + (rect.Width - r0.Width) / 2, rect.Top + (rect.Height - r0.Height) / 2);
					GraphicsEx.DrawImageEx(e.Graphics, img, r0, new Rectangle(0, 0, imgSize.Width, imgSize.Height), m_imageAttributes);
				}
				else if (_sizeMode == ImageSizeMode.CenterImage)
				{
					Point startToDrawImage = Point.Empty;//location of start point to draw image on the screen
					Point startOfImage = rect.Location;//imagestart point
					// An image that is too large has an equal amount cut from both sides. A
					// smaller one is shifted in by half of the spare space.
					if (imgSize.Width > s.Width)
					{
						startToDrawImage.X = (imgSize.Width - s.Width) / 2;
						imgSize.Width = s.Width;
					}
					else
						startOfImage.X += (s.Width - imgSize.Width) / 2;
					if (imgSize.Height > s.Height)
					{
						startToDrawImage.Y = (imgSize.Height - s.Height) / 2;
						imgSize.Height = s.Height;
					}
					else
						startOfImage.Y += (s.Height - imgSize.Height) / 2;
			
					GraphicsEx.DrawImageEx(e.Graphics, img, new Rectangle(startOfImage.X, startOfImage.Y, imgSize.Width, imgSize.Height), new Rectangle(startToDrawImage.X, startToDrawImage.Y, imgSize.Width, imgSize.Height), m_imageAttributes);
				}
				else if (_sizeMode == ImageSizeMode.StretchImage)
				{
					GraphicsEx.DrawImageEx(e.Graphics, img, rect, new Rectangle(0, 0, imgSize.Width, imgSize.Height), m_imageAttributes);
				}
				else
				{
					// Scales to fit while keeping the aspect ratio, anchored at the top-left
					// corner and not centered.
					float wR=(float)s.Width/(float)imgSize.Width;
					float hR=(float)s.Height/(float)imgSize.Height;
					if(wR>hR)
						wR=hR;
					GraphicsEx.DrawImageEx(e.Graphics, img, new Rectangle(rect.Left, rect.Top, (int)(wR* imgSize.Width), (int)(wR* imgSize.Height)), 
						new Rectangle(0, 0, imgSize.Width, imgSize.Height), m_imageAttributes);
				}
			}
		}
		/// <summary>
		/// Specifies the default size of the control.
		/// </summary>
		protected internal override Size DefaultSize
		{
			get { return new Size(100, 100); }
		}
		/// <summary>
		/// Gets the height and width, in pixels, that is needed to display the control.
		/// </summary>
		/// <value>
		/// <para>If <see cref="Image"/> property is set, the size of the image and padding is returned.</para>
		/// <para>If <see cref="Image"/> property is null <see cref="UIControl.DesiredSize"/> is returned.</para>
		/// </value>
		public override Size DesiredSize
		{
			get
			{
				if (this._Image != null && this._Image.Width > 0)
				{
					Size sz = this._Image.Size;
					return AddPadding(sz);
				}
				else
					return base.DesiredSize;
			}
		}

		/// <summary>
		/// Keeps the size mode in step with AutoSize. Turning AutoSize off falls back to
		/// CenterImage.
		/// </summary>
		protected override void OnAutoSizeChanged()
		{
			base.OnAutoSizeChanged ();
			if (_sizeMode == ImageSizeMode.AutoSize && !AutoSize)
				_sizeMode = ImageSizeMode.CenterImage;

			if (_sizeMode != ImageSizeMode.AutoSize && AutoSize)
				_sizeMode = ImageSizeMode.AutoSize;
		}
	}
}
