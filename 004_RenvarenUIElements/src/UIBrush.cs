using System;
using System.Xml;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Renvaren.UIElements.Internals;

namespace Renvaren.UIElements
{
	/// <summary>
	/// Defines the brushes which are used to draw different parts of UI elements.
	/// </summary>
	public class UIBrush : IDisposable, IUISerializable
	{
		#region member variables

		Color m_backColor = Color.Transparent;
		UIImageBrush m_imageBrush;
		Renvaren.Drawing.GradientColor m_gradient;
		Color m_borderColor = System.Drawing.SystemColors.WindowFrame;
		short m_borderThickness = 0;

		internal InternalBrushFlags	m_internalFlags = InternalBrushFlags.SharedImage;

		#endregion

		internal UIImageBrush ImageBrush
		{
			get
			{
				if(m_imageBrush == null)
					m_imageBrush = new UIImageBrush();
				return m_imageBrush;
			}
		}

		#region construction / desctruction

		/// <summary>
		/// Default constructor
		/// Initializes a new instance of the <see cref="UIBrush"/> class
		/// BackColor is not defined
		/// </summary>
		public UIBrush()
		{
		}


        /// <summary>
        /// Constructor for solid color brush
        /// Initializes a new instance of the <see cref="UIBrush"/> class
        /// </summary>
        /// <param name="bkgColor">Specifies the Back color of the new draw attribute.</param>
		public UIBrush(Color bkgColor)
		{
			m_backColor = bkgColor;
		}

        internal UIBrush(UIReader reader)
        {
            ReadXml(reader);
        }

        internal UIBrush(short borderThickness)
        {
            m_borderThickness = borderThickness;
        }

        /// <summary>
		/// Constructor for solid color brush with backgound and border color, defines border thickness.
		/// Initializes a new instance of the <see cref="UIBrush"/> class
		/// </summary>
		/// <param name="bkgColor">Specifies the Back color of the new draw attribute.</param>
		/// <param name="borderColor">Specifies the color for drawing the border.</param>
		/// <param name="borderThickness">Specifies the border thickness</param>
		public UIBrush(Color bkgColor, Color borderColor, int borderThickness)
		{
			m_backColor = bkgColor;
			m_borderColor = borderColor;
			m_borderThickness = (short)borderThickness;
		}

        /// <summary>
        /// Constructor for image brush
        /// Initializes a new instance of the <see cref="UIBrush"/> class
        /// </summary>
        /// <param name="image">Sets the image.</param>
		public UIBrush(System.Drawing.Image image)
		{
			ImageBrush.m_image = image;
		}

		/// <summary>
		/// Constructor for gradient brush
		/// </summary>
		/// <param name="gradient">Gradient to set</param>
		public UIBrush(Renvaren.Drawing.GradientColor gradient)
		{
			m_gradient = gradient;
		}

        /// <summary>
        /// Releases all resources used by this <see cref="UIBrush"/>.
        /// </summary>
		public virtual void Dispose()
		{
			Reset(false);	//reset without events
		}

		#endregion

		#region protected

		internal bool ObjectIsShared
		{
			set
			{
				// The flags fit in a byte. The bit is cleared first and then set again only when
				// needed.
				m_internalFlags = (InternalBrushFlags)((byte)m_internalFlags & ~(byte)InternalBrushFlags.ObjectIsShared);
				if(value)
				{
					m_internalFlags |= InternalBrushFlags.ObjectIsShared;
				}
			}
			get{return (byte)(m_internalFlags & InternalBrushFlags.ObjectIsShared) != 0;}
		}

		internal short UnscaledBorderThickness
		{
			get
			{
				// Only when Scaled is set and DoNotScaleBorders is clear is the stored thickness a
				// scaled value. In that case it is divided back by the DPI scale. For example,
				// with X_DPIScale 2 a stored 4 reports as 2.
				if((byte)(m_internalFlags & (InternalBrushFlags.Scaled | InternalBrushFlags.DoNotScaleBorders)) == (byte)InternalBrushFlags.Scaled)
					return (short)(m_borderThickness / Constants.X_DPIScale);
				else
					return m_borderThickness;
			}
		}

        internal virtual void Scale(float dx, float dy, bool bForce)
        {
            // The Scaled flag makes the border scale only once, so a second call without bForce
            // leaves it alone. A thickness of 0 or -1 (unset) is never multiplied. For example, dx
            // 1.5 turns 2 into 3.
            if (bForce || ((byte)(m_internalFlags & InternalBrushFlags.Scaled) == 0))
            {
                m_internalFlags |= InternalBrushFlags.Scaled;
                if (m_borderThickness > 0 && (byte)(m_internalFlags & InternalBrushFlags.DoNotScaleBorders) == 0)
                    m_borderThickness = (short)(dx * m_borderThickness);
            }

            // Image block geometry has its own ScaledOther flag, so it can be marked as already
            // scaled separately from the border (see SetImageBrushPropertiesAsScaled).
            if (bForce || ((byte)(m_internalFlags & InternalBrushFlags.ScaledOther) == 0))
            {
                m_internalFlags |= InternalBrushFlags.ScaledOther;
                if (m_imageBrush != null)
                {
                    Point center = m_imageBrush.m_imageBrushProperties.RepeatBlockCenter;
                    Size block = m_imageBrush.m_imageBrushProperties.RepeatBlockSize;

                    // Only positive centres and sizes above 1 are scaled, so 0 and 1 keep their
                    // meaning. For example, a block 10 wide with dx 2 becomes 20, while a width of
                    // 1 stays 1.
                    if (center.X > 0)
                        center.X = (int)(center.X * dx);
                    if (center.Y > 0)
                        center.Y = (int)(center.Y * dy);
                    if (block.Width > 1)
                        block.Width = (int)(block.Width * dx);
                    if (block.Height > 1)
                        block.Height = (int)(block.Height * dy);

                    m_imageBrush.m_imageBrushProperties.RepeatBlockCenter = center;
                    m_imageBrush.m_imageBrushProperties.RepeatBlockSize = block;
                }
            }
        }

		#endregion

		#region Object overrides

		/// <summary>
		/// Returns the hash code for this <see cref="UIBrush"/>. For information about the use of hash codes, see Hash Table Overview.
		/// </summary>
		/// <returns>Hash code for the control.</returns>
		public override int GetHashCode()
		{
			return base.GetHashCode ();
		}

		/// <summary>
		/// Returns a value indicating whether this instance is equal to a specified object.
		/// </summary>
		/// <param name="obj">An System.Object to compare to this instance.</param>
		/// <returns>true if obj is an instance of <see cref="UIBrush"/> and equals the value of this instance; otherwise, false.</returns>
		public override bool Equals(Object obj)
		{
			UIBrush b = obj as UIBrush;
			if(b == null || m_backColor != b.m_backColor || m_borderColor != b.m_borderColor)
				return false;

			// Thickness is compared unscaled, so a scaled brush and an unscaled brush with the
			// same authored thickness compare equal.
			if(UnscaledBorderThickness != b.UnscaledBorderThickness)
				return false;

			if(m_imageBrush != null)
			{
				if(!m_imageBrush.Equals(b.m_imageBrush))
					return false;
			}
			else
				if(b.m_imageBrush != null && !b.m_imageBrush.Equals(m_imageBrush))
					return false;

			// A gradient that cannot draw is treated the same as no gradient on either side.
			if(m_gradient != null)
			{
				if(m_gradient.CanDraw)
					if(!m_gradient.Equals(b.m_gradient))
						return false;
			}
			else
				if(b.m_gradient != null && b.m_gradient.CanDraw)
					if(!b.m_gradient.Equals(m_gradient))
						return false;
			return true;
		}

		#endregion

		#region public methods

        internal void Move(UIBrush src)
        {
            // This clears everything without events. Move itself raises no notifications.
            Reset(false);

            m_internalFlags = src.m_internalFlags;

            // The image brush is taken over, and the source no longer holds it. The gradient
            // reference is assigned directly, without attaching the change handler.
            m_imageBrush = src.m_imageBrush;
            src.m_imageBrush = null;

            m_gradient = src.m_gradient;

            if (!UIElement.WinCEPlatform)
            {
                // On the desktop, colours are read through their property descriptors, so a
                // derived type that redefines BackColor or BorderColor supplies its own values.
                // The field is used when no such property exists.
                m_backColor = CopyColor(src, "BackColor", src.m_backColor);
                m_borderColor = CopyColor(src, "BorderColor", src.m_borderColor);
            }
            else
            {
                m_backColor = src.m_backColor;
                m_borderColor = src.m_borderColor;
            }

            m_borderThickness = src.m_borderThickness;
        }

		/// <summary>
		/// Copy other brush data to this brush object.
		/// </summary>
		/// <param name="src">Brush to copy.</param>
		public void Copy(UIBrush src)
		{
            if (!UIElement.WinCEPlatform)
            {
                // DESKTOP Platform
                if (src.m_imageBrush != null)
                    ImageBrush.Copy(src.m_imageBrush, ref m_internalFlags);
                else if (m_imageBrush != null)
                    ImageBrush.ResetAll(ref m_internalFlags);

                // The gradient is copied field by field into this brush's own gradient, which the
                // getter creates if missing. The two brushes never share one gradient object.
                if (src.m_gradient != null)
                {
                    Renvaren.Drawing.GradientColor g = Gradient;
                    g.EndColor = src.m_gradient.EndColor;
                    g.FillDirection = src.m_gradient.FillDirection;
                    g.MiddleColor1 = src.m_gradient.MiddleColor1;
                    g.MiddleColor1Offset = src.m_gradient.MiddleColor1Offset;
                    g.MiddleColor2 = src.m_gradient.MiddleColor2;
                    g.MiddleColor2Offset = src.m_gradient.MiddleColor2Offset;
                    g.StartColor = src.m_gradient.StartColor;
                    g.VistaColor = src.m_gradient.VistaColor;
                }
                else
                {
                    if (m_gradient != null)
                        m_gradient.Reset();
                }

                // DoNotScaleBorders is set before the thickness, so any rescale it triggers is
                // then overwritten by the source's raw thickness. Each setter raises its own
                // event.
                DoNotScaleBorders = src.DoNotScaleBorders;
                BackColor = CopyColor(src, "BackColor", src.m_backColor);
                BorderColor = CopyColor(src, "BorderColor", src.m_borderColor);
                BorderThickness = src.m_borderThickness;
            }
            else
            {
                // WINCE Platform
                Reset(false);

                // Flags are copied before the image, because ImageBrush.Copy updates them by
                // reference.
                m_internalFlags = src.m_internalFlags;

                if (src.m_imageBrush != null)
                    ImageBrush.Copy(src.m_imageBrush, ref m_internalFlags);
                if (src.m_gradient != null && src.m_gradient.CanDraw)
                    Gradient = new Renvaren.Drawing.GradientColor(src.m_gradient);
                m_backColor = src.m_backColor;
                m_borderColor = src.m_borderColor;
                m_borderThickness = src.m_borderThickness;

                // The WinCE path resets silently and then raises a single All notification.
                OnPropertyChanged(BrushProperty.All);
            }
		}

        /// <summary>
        /// Looks up a colour property by name on the brush and falls back to defaultColor when the
        /// type has no such property.
        /// </summary>
        static Color CopyColor(UIBrush gc, string name, Color defaultColor)
        {
            PropertyDescriptor prop = TypeDescriptor.GetProperties(gc)[name];
            if (prop != null)
                return (Color)prop.GetValue(gc);
            else
                return defaultColor;
        }

        /// <summary>
		/// Draw specific rectangle using brush, by using DeviceContext.
		/// </summary>
		/// <param name="e">DeviceContext to use for drawing. Must be empty</param>
		/// <param name="dstRect">destination rectangle for drawing</param>
		public void Draw(UIPaintEventArgs e, Rectangle dstRect)
		{
            DrawObjects dc = new DrawObjects();
			dc.Draw(e, this, dstRect);
			// The drawing objects are emptied right after use.
			dc.Empty();
		}

		/// <summary>
		/// Draw specific rectangle using brush, by using DeviceContext.
		/// </summary>
		/// <param name="e">DeviceContext to use for drawing. Must be empty</param>
		/// <param name="dstRect">destination rectangle for drawing</param>
		/// <param name="cornerRadius">radius of corners that will be rounded</param>
		/// <param name="cornerStyle">rouding style</param>
		public void Draw(UIPaintEventArgs e, Rectangle dstRect, int cornerRadius, Renvaren.Drawing.RoundedCornerStyles cornerStyle)
		{
			DrawObjects dc = new DrawObjects();

			dc.InitDraw(e, this, cornerStyle, cornerRadius);

			dc.Draw(e, this, dstRect);
			dc.Empty();
		}


		/// <summary>
		/// Checks if the specified brush is empty.
		/// </summary>
		/// <param name="b">brush to check for null.</param>
		public static bool IsNull(UIBrush b)
		{
			return b == null || b.IsNULL;
		}

		/// <summary>
		/// Indicated weather brush is transparent. Asserts even null brushes as transparent.
		/// </summary>
		/// <param name="b">Brush to check for transaparency</param>
		/// <returns>True if brush is null or transparent. False otherwise.</returns>
		public static bool IsTransparentBrush(UIBrush b)
		{
			return b == null || b.IsTransparent;
		}

		/// <summary>
		/// Indicated weather brush is using gradient.
		/// </summary>
		/// <param name="b">Brush.</param>
		/// <returns>True if brush is using gradient. False otherwise.</returns>
		public static bool IsGradientBrush(UIBrush b)
		{
			return b != null && b.m_gradient != null && b.m_gradient.CanDraw;
		}

		/// <summary>
		/// Indicates if brush is using image.
		/// </summary>
		/// <param name="b">Brush.</param>
		/// <returns>True if brush is using image. False otherwise.</returns>
		public static bool IsImageBrush(UIBrush b)
		{
			return b != null && b.m_imageBrush != null && b.m_imageBrush.m_image != null;
		}

		/// <summary>
		/// Get the border thickness from the brush object.
		/// </summary>
		/// <param name="b">Brush.</param>
		/// <returns>Border thickness.</returns>
		public static int GetBorderThickness(UIBrush b)
		{
			if(b == null)
				return 0;

			return b.m_borderThickness;
		}

		#endregion

		#region privae/protected methods

		private void Reset(bool bSendEvent)
		{
			// Events are raised only when something visible changed and the caller asks for them.
			BrushProperty bp = Reset();
			if(bSendEvent && bp != BrushProperty.None)
				OnPropertyChanged(bp);
		}

		/// <summary>
		/// reset data without sending ntf
		/// </summary>
		protected virtual BrushProperty Reset()
		{
			BrushProperty bp = ResetFill();

			// A thickness of -1 means unset. IsEmpty and the DefaultValue of -1 rely on this.
			m_borderThickness = -1;
			m_borderColor = System.Drawing.SystemColors.WindowFrame;

			// A drawable gradient was already removed through the setter in ResetFill. What is
			// left here is a gradient that cannot draw, and it is detached without an event.
			if(m_gradient != null)
			{
                if (m_gradient.CanDraw)
                    bp |= BrushProperty.Gradiend;

				m_gradient.PropertyChanged -= new EventHandler(OnGradiendChanged);
				m_gradient = null;
			}

			return bp;
		}

        /// <summary>
        /// Resets (makes transparent) backgound color, gradient and image.
        /// </summary>
        /// <returns>Changed brush flags result. </returns>
		public BrushProperty ResetFill()
		{
			BrushProperty bp = BrushProperty.None;
			// Empty and Transparent are not reported as a change.
			if(m_backColor != Color.Transparent && !m_backColor.IsEmpty)
			{
				bp |= BrushProperty.BackColor;
				m_backColor = Color.Transparent;
			}

			if(m_gradient != null && m_gradient.CanDraw)
			{
				bp |= BrushProperty.Gradiend;
				// Going through the setter removes the change handler and raises a Gradiend
				// notification itself.
				this.Gradient = null;
			}
			if(m_imageBrush != null)
			{
                // The image brush is dropped even when nothing visible was reset.
                if(m_imageBrush.ResetAll(ref m_internalFlags))
					bp |= BrushProperty.Image;

				m_imageBrush = null;
			}
			return bp;
		}

		/// <summary>
		/// Checks if brush is empty.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public virtual bool IsEmpty			
		{
			get
			{
				// Empty means every serialisable value is at its default, including a thickness of
				// -1. This is stricter than IsNULL.
				return m_backColor.A == 0 &&
					m_borderColor == System.Drawing.SystemColors.WindowFrame && m_borderThickness == -1 &&
					!ShouldSerializeGradient() &&
					!ShouldSerializeImage() && !ShouldSerializeImageBrushProperties() && !ShouldSerializeImageLayout();
			}
		}

        /// <summary>
        /// Checks if brush is null.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public virtual bool IsNULL
		{
			get
			{
				// Null means nothing would be drawn. A border counts only when it has positive
				// thickness and a non-transparent colour.
				if(m_backColor.A != 0)
					return false;

				if(m_gradient != null && m_gradient.CanDraw)
					return false;
			
				if(m_imageBrush != null && m_imageBrush.m_image != null)
					return false;

				if(m_borderThickness > 0 && m_borderColor.A != 0)
					return false;
				else
					return true;
			}
		}

		/// <summary>
		/// Makes brush null. Resets all properties int the object.
		/// </summary>
		public virtual void MakeNULL()
		{
			Reset(true);
			m_backColor = Color.Transparent;
		}

		/// <summary>
		/// Checked if the brush is transparent
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public bool IsTransparent
		{
			get
			{
				// Partial alpha counts as transparent unless a drawable gradient or an image with
				// solid fill covers the area.
				if(m_backColor.A == 255)
					return false;
				else if(m_gradient != null && m_gradient.CanDraw)
					return false;
				else if(m_imageBrush != null && m_imageBrush.m_image != null && m_imageBrush.HasSolidFill)
					return false;

				return m_backColor.A < 255;
			}
		}

		/// <summary>
		/// Check if the brush has any kind of color fill
		/// </summary>
		internal bool HasFill
		{
			get
			{
				return m_backColor.A > 0 ||
					(m_imageBrush != null && m_imageBrush.m_image != null) ||
					(m_gradient != null && m_gradient.CanDraw);
			}
		}

		/// <summary>
		/// Indicates if the brush has solid fill, without transparency
		/// </summary>
		internal bool HasSolidFill
		{
			get
			{
				// Solid only with an opaque back colour and no image or drawable gradient on top.
				return m_backColor.A == 255 &&
					(m_imageBrush == null || m_imageBrush.m_image == null) &&
					(m_gradient == null || !m_gradient.CanDraw);
			}
		}


		/// <summary>
		/// Gets the color to use when filling the backgorund.
		/// </summary>
		public Color BackColor
		{
			get
			{
				return m_backColor;
			}

			set
			{
				// Empty is normalised to Transparent, so both compare equal after a set.
				if(value.IsEmpty)
					value = Color.Transparent;
				if(m_backColor != value)
				{
					m_backColor = value;
					OnPropertyChanged(BrushProperty.BackColor);
				}
			}
		}

        /// <summary>
        /// Gets the brush gradient.
        /// </summary>
		public Renvaren.Drawing.GradientColor Gradient
		{
			get
			{
				// A getter read can create a gradient and raise a Gradiend event. Code that only
				// checks for a gradient uses IsGradientBrush instead.
				if(m_gradient == null)
					this.Gradient = new Renvaren.Drawing.GradientColor(Renvaren.Drawing.FillDirection.Horizontal);

				return m_gradient;
			}
			set
			{
				// The handler is moved from the old gradient to the new one, so only the current
				// gradient forwards changes.
				if(m_gradient != value)
				{
					if(m_gradient != null)
						m_gradient.PropertyChanged -= new EventHandler(OnGradiendChanged);

					m_gradient = value;

					if(m_gradient != null)
						m_gradient.PropertyChanged += new EventHandler(OnGradiendChanged);

					OnPropertyChanged(BrushProperty.Gradiend);
				}
			}
		}
        /// <summary>
        /// Returns the value indicating whether the gradient should be serialized.
        /// </summary>
        /// <returns>True if gradient should be serialized.</returns>
		protected internal virtual bool ShouldSerializeGradient()
		{
			return IsGradientBrush(this);
		}

        /// <summary>
        /// Resets the brush gradient.
        /// </summary>
		public virtual void ResetGradient()
		{
			Gradient = null;
		}


		/// <summary>
		/// Gets the border thickness.
		/// </summary>
		[DefaultValue(-1)]
		public int BorderThickness
		{
			get
			{
				return m_borderThickness;
			}
			set
			{
				// The setter runs even for an equal value while Scaled is set. This marks the new
				// value as unscaled, so the next Scale call multiplies it. Any negative value is
				// stored as -1, meaning unset.
				if(m_borderThickness != (short)value || (byte)(m_internalFlags & InternalBrushFlags.Scaled) != 0)
				{
					if(value < 0)
						value = -1;
					m_internalFlags &= ~InternalBrushFlags.Scaled;	//flag that value has been set to be scaled
					m_borderThickness = (short)value;

					OnPropertyChanged(BrushProperty.BorderThickness);
				}
			}
		}

        /// <summary>
        /// Indicates that the borders of the element will not be scaled with it.
        /// </summary>
        [DefaultValue(false)]
        public bool DoNotScaleBorders
        {
            get
            {
                return (byte)(m_internalFlags & InternalBrushFlags.DoNotScaleBorders) != 0;
            }
            set
            {
                if (DoNotScaleBorders != value)
                {
                    if (value)
                    {
                        m_internalFlags |= InternalBrushFlags.DoNotScaleBorders;
                        //revert border if needed
                        if ((byte)(m_internalFlags & InternalBrushFlags.Scaled) != 0 && m_borderThickness > 0)
                        {
                            m_internalFlags &= ~InternalBrushFlags.Scaled;
                            m_borderThickness = (short)(m_borderThickness / Constants.ScaleFactor.Width);
                            OnPropertyChanged(BrushProperty.BorderThickness);
                        }
                    }
                    else
                    {
                        m_internalFlags &= ~InternalBrushFlags.DoNotScaleBorders;
                        //resize again
                        if ((byte)(m_internalFlags & InternalBrushFlags.Scaled) != 0 && m_borderThickness > 0)
                        {
                            m_internalFlags |= InternalBrushFlags.Scaled;
                            m_borderThickness = (short)(m_borderThickness * Constants.ScaleFactor.Width);
                            OnPropertyChanged(BrushProperty.BorderThickness);
                        }
                    }
                }
            }
        }

		/// <summary>
		/// Gets the color to use when drawing borders.
		/// </summary>
		public Color BorderColor
		{
			get
			{
				return m_borderColor;
			}
			set
			{
				// Empty is normalised to WindowFrame, the reset default.
				if(value.IsEmpty)
					value = System.Drawing.SystemColors.WindowFrame;
				if(m_borderColor != value)
				{
					m_borderColor = value;
					
					OnPropertyChanged(BrushProperty.BorderColor);
				}
			}
		}

        /// <summary>
        /// Sets the background image.
        /// </summary>
        public System.Drawing.Image Image
        {
            get
            {
                if (m_imageBrush == null)
                    return null;

                return m_imageBrush.m_image;
            }
            set
            {
				// An event is raised only when SetImage reports a change.
				if (ImageBrush.SetImage(value, ref m_internalFlags))
                    OnPropertyChanged(BrushProperty.Image);
            }
        }

		/// <summary>
		/// Gets a value that determines if the image should be serialized.
		/// </summary>
		/// <returns>true if the image should be serialized; otherwise, false.</returns>
		protected internal virtual bool ShouldSerializeImage()
		{
			return ((byte)(m_internalFlags & InternalBrushFlags.DoNotSerializeImage)) == 0 &&
				m_imageBrush != null && m_imageBrush.m_image != null;
		}

		/// <summary>
		/// Sets the Image to null.
		/// </summary>
		public virtual void ResetImage()
		{
			if(m_imageBrush != null && m_imageBrush.ResetImage(ref m_internalFlags))
				OnPropertyChanged(BrushProperty.Image);

			// After a reset the image is serialised again.
			m_internalFlags &= ~InternalBrushFlags.DoNotSerializeImage;
		}

		/// <summary>
		/// Get or set the shared property for a brush.
		/// Shared images are not disposed when they no longer needed.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public bool SharedImage
		{
			set
			{
				if(value)
					m_internalFlags |= InternalBrushFlags.SharedImage;
				else
					m_internalFlags &= ~InternalBrushFlags.SharedImage;
			}
			get
			{
				return ((byte)(m_internalFlags & InternalBrushFlags.SharedImage)) != 0;
			}
		}

		/// <summary>
		/// Additional background image arrangement properties.
		/// </summary>
		public ImageBrushProperties ImageBrushProperties
		{
			get
			{
				if(m_imageBrush == null)
					return UIElements.ImageBrushProperties.Empty;
				return m_imageBrush.m_imageBrushProperties;
			}
			set
			{
				ImageBrush.m_imageBrushProperties = value;
			}
		}

        internal void SetImageBrushPropertiesAsScaled(ImageBrushProperties value)
        {
            // Marks the values as already scaled, so Scale leaves them unchanged.
            m_internalFlags |= InternalBrushFlags.ScaledOther;
            ImageBrush.m_imageBrushProperties = value;
        }

        /// <summary>
        /// Indicates that the ImageBrushProperties should be serialized.
        /// </summary>
        /// <returns>True if ImageBrushProperties should be serialized.</returns>
        protected internal virtual bool ShouldSerializeImageBrushProperties()
        {
            // Hidden together with the image when DoNotSerializeImage is set.
            return ((byte)(m_internalFlags & InternalBrushFlags.DoNotSerializeImage)) == 0 && !(ImageBrushProperties.IsEmpty);
        }

		/// <summary>
		/// Set the brush.
		/// Sets the new data to use this brush as a solid one.
		/// </summary>
		/// <param name="col">Color to use.</param>
		/// <param name="border">Border color.</param>
		/// <param name="thickness">Border thickness.</param>
		/// <param name="bSendNtf">send nt event if true</param>
		internal void SetBrush(Color col, Color border, int thickness, bool bSendNtf)
		{
            // The gradient is reset but kept, so it cannot draw and does not hide the solid
            // colour.
            if (m_gradient != null)
				m_gradient.Reset();
			if(m_imageBrush != null)
				m_imageBrush.ResetAll(ref m_internalFlags);

			m_backColor = col;
			m_borderColor = border;
			// A negative thickness leaves the border untouched and leaves BorderThickness out of
			// the notification.
			if(thickness >= 0)
			{
				m_internalFlags &= ~InternalBrushFlags.Scaled;	//flag that value has been set to be scaled
				m_borderThickness = (short)thickness;
			}
			if(bSendNtf)
				OnPropertyChanged((BrushProperty)((int)BrushProperty.Image |
					(int)BrushProperty.BackColor | (thickness < 0 ? 0 : (int)BrushProperty.BorderThickness)));
		}
		/// <summary>
		/// Set the brush.
		/// Sets the new data to use this brush as a solid one.
		/// </summary>
		/// <param name="col">Colors to use.</param>
		/// <param name="border">Border color.</param>
		/// <param name="thickness">Border thickness.</param>
		/// <param name="bSendNtf">send nt event if true</param>
		internal void SetBrush(Renvaren.Drawing.GradientColor col, Color border, int thickness, bool bSendNtf)
		{
			if(m_imageBrush != null)
				m_imageBrush.ResetAll(ref m_internalFlags);

			// The back colour mirrors the start colour. The gradient is assigned directly, without
			// the change handler.
			m_backColor = col.StartColor;
			m_gradient = col;
			m_borderColor = border;
			if(thickness >= 0)
			{
				m_internalFlags &= ~InternalBrushFlags.Scaled;	//flag that value has been set to be scaled
				m_borderThickness = (short)thickness;
			}
			if(bSendNtf)
				OnPropertyChanged((BrushProperty)((int)BrushProperty.Gradiend |
					(int)BrushProperty.BackColor | (thickness < 0 ? 0 : (int)BrushProperty.BorderThickness)));
		}


		/// <summary>
		/// Resets ImageBrushProperties to default values.
		/// </summary>
		public virtual void ResetImageBrushProperties()
		{
			this.ImageBrushProperties = UIElements.ImageBrushProperties.Empty;
		}

		/// <summary>
		/// Gets or sets the image layout.
		/// </summary>
		public ImageLayout ImageLayout
		{
			get
			{
				if(m_imageBrush == null)
					return Renvaren.UIElements.ImageLayout.Tile;
				return m_imageBrush.m_imageLyout;
			}
			set
			{
				// Tile is the default, so no image brush is created just to hold it.
				if(m_imageBrush == null && value == Renvaren.UIElements.ImageLayout.Tile)
					return;

				if(ImageBrush.m_imageLyout != value)
				{
					m_imageBrush.m_imageLyout = value;
					OnPropertyChanged(BrushProperty.ImageLayout);
				}
			}
		}
		
		/// <summary>
		/// Indicates that the ImageLayout should be serialized.
		/// </summary>
		/// <returns>True if the ImageLayout should be serialized.</returns>
		protected internal virtual bool ShouldSerializeImageLayout()
		{
			// Tile is not written, matching the getter's default when no image brush exists.
			return m_imageBrush != null && !(m_imageBrush.m_imageLyout == Renvaren.UIElements.ImageLayout.Tile);
		}

		/// <summary>
		/// Reset ImageLayout to its default value
		/// </summary>
		public virtual void ResetImageLayout()
		{
			this.ImageLayout = Renvaren.UIElements.ImageLayout.Tile;
		}


		#endregion

		#region IUISerializable Members
		/// <summary>
		/// Read data from UIReader.
		/// </summary>
		/// <remarks>UIBrush must not be null at this point.</remarks>
		public void ReadXml(UIReader reader)
		{
			// IsEmptyElement must be read before moving to the attributes, because once the reader
			// is on an attribute it no longer describes the element.
			bool isEmpty = reader.IsEmptyElement;
			// This clears everything without events and leaves the thickness at -1. Attributes not
			// present in the markup therefore keep their reset values.
			Reset(false);
			m_backColor = Color.Transparent;

			while(reader.MoveToNextAttribute())
			{
				switch(reader.Name)
				{
					// UseDefine copies a stored brush when it is met. Attributes that come after
					// it in the markup override the copied values, so attribute order matters.
					case "UseDefine":
					{
						object s = reader.GetStackObject(reader.Value);
						if(s is UIBrush)
							Copy((UIBrush)s);
						break;
					}
					case "BackColor":
						m_backColor = reader.ToColor(reader.Value);
						break;
					case "BorderColor":
						m_borderColor = reader.ToColor(reader.Value);
						break;
					case "DoNotScaleBorders":
						DoNotScaleBorders = Convert.ToInt32(reader.Value) == 1;
						break;
					case "BorderThickness":
						m_borderThickness = (short)Convert.ToInt32(reader.Value);
                        // When the reader does not scale borders, marking the value as Scaled
                        // stops a later Scale call from multiplying it.
                        if (!reader.m_bScaleBorders)
                        {
							m_internalFlags |= InternalBrushFlags.Scaled;	//flag that value has been set to be scaled
						}
						break;
					// Gradient
					case "FillDirection":
						// Reading Gradient creates a horizontal gradient on demand, so any
						// gradient attribute gives the brush a gradient.
						this.Gradient.FillDirection = (Renvaren.Drawing.FillDirection)Enum.Parse(typeof(Renvaren.Drawing.FillDirection), reader.Value, false);
						break;
					case "StartColor":
						this.Gradient.StartColor = reader.ToColor(reader.Value);
						break;
					case "MiddleColor1":
						this.Gradient.MiddleColor1 = reader.ToColor(reader.Value);
						break;
					case "MiddleColor2":
						this.Gradient.MiddleColor2 = reader.ToColor(reader.Value);
						break;
					case "EndColor":
						this.Gradient.EndColor = reader.ToColor(reader.Value);
						break;
					case "MiddleColor1Offset":
						this.Gradient.MiddleColor1Offset = Convert.ToInt32(reader.Value);
						break;
					case "MiddleColor2Offset":
						this.Gradient.MiddleColor2Offset = Convert.ToInt32(reader.Value);
						break;
					case "VistaColor":
						this.Gradient = new Renvaren.Drawing.GradientColor(reader.ToColor(reader.Value), Renvaren.Drawing.FillDirection.Horizontal);
						break;
					case "Gradient":
					{
						string s = reader.Value;
						// A value starting with '#' is a single colour. Anything else is the name
						// of a stored gradient, which is then copied rather than shared.
						if(s[0] == '#')
						{
							this.Gradient = new Renvaren.Drawing.GradientColor(reader.ToColor(s), Renvaren.Drawing.FillDirection.Horizontal);
						}
						else
						{
							object o = reader.GetStackObject(reader.Value);
							if(o is Renvaren.Drawing.GradientColor)
								Gradient = new Renvaren.Drawing.GradientColor((Renvaren.Drawing.GradientColor)o);
						}
						break;
					}
				}
			}

			if(!isEmpty)
			{
				while(reader.Read())
				{
					switch(reader.NodeType)
					{
						case XmlNodeType.Element:
							switch(reader.Name)
							{
								case "Gradient":
									#region Gradient
									this.Gradient = UIBrush.ReadGradient(reader);
									#endregion
									break;
								case "Image":
								{
									#region Image
									UIBrush.ReadImage(reader, this);
									#endregion
									break;
								}

							}
							break;
						// Reading stops at the first end tag, which the loop takes as the end of
						// this brush.
						case XmlNodeType.EndElement:
							return;
					}
				}
			}
		}

        internal static Renvaren.Drawing.GradientColor ReadGradient(UIReader reader)
        {
			string val;
			// A UseDefine that resolves to a gradient wins over all other attributes. If it does
			// not resolve, the remaining attributes are read.
			if(!String.IsNullOrEmpty(val = reader.GetAttribute("UseDefine")))
			{
				object o = reader.GetStackObject(val);
				if(o is Renvaren.Drawing.GradientColor)
					return new Renvaren.Drawing.GradientColor((Renvaren.Drawing.GradientColor)o);
			}

			Renvaren.Drawing.FillDirection fd;
			Color col;
			// VistaColor produces a single-colour gradient. Only FillDirection is read alongside
			// it.
			if(!String.IsNullOrEmpty(val = reader.GetAttribute("VistaColor")))
			{
				fd = Renvaren.Drawing.FillDirection.Horizontal;
				col = reader.ToColor(val);
				if(!String.IsNullOrEmpty(val = reader.GetAttribute("FillDirection")))
				{
					fd = (Renvaren.Drawing.FillDirection)Enum.Parse(typeof(Renvaren.Drawing.FillDirection), val, false);
				}
				return new Renvaren.Drawing.GradientColor(col, fd);
			}

			fd = Renvaren.Drawing.FillDirection.Horizontal;
			Color start = Color.Transparent, mid1 = Color.Transparent, mid2 = Color.Transparent, end = Color.Transparent;
			// Offsets default to 50, matching what Write leaves out.
			int mid1Offset = 50, mid2Offset = 50;
			while(reader.MoveToNextAttribute())
			{
				switch(reader.Name)
				{
					// Gradient
					case "FillDirection":
						fd = (Renvaren.Drawing.FillDirection)Enum.Parse(typeof(Renvaren.Drawing.FillDirection), reader.Value, false);
						break;
					case "StartColor":
						start = reader.ToColor(reader.Value);
						break;
					case "MiddleColor1":
						mid1 = reader.ToColor(reader.Value);
						break;
					case "MiddleColor2":
						mid2 = reader.ToColor(reader.Value);
						break;
					case "EndColor":
						end = reader.ToColor(reader.Value);
						break;
					case "MiddleColor1Offset":
						mid1Offset = Convert.ToInt32(reader.Value);
						break;
					case "MiddleColor2Offset":
						mid2Offset = Convert.ToInt32(reader.Value);
						break;
				}
			}
			// When both middle colours are fully transparent, a two-colour gradient is built and
			// the offsets are ignored.
			if(mid1.A == 0 && mid2.A == 0)
			    return new Renvaren.Drawing.GradientColor(start, end, fd);
			else
				return new Renvaren.Drawing.GradientColor(start, mid1, mid2, end, mid1Offset, mid2Offset, fd);
        }
        
		internal static void ReadImage(UIReader reader, UIBrush brush)
		{
			// QVGA reads only Source. Other resolutions prefer SourceVGA and fall back to Source.
			string src = reader.GetAttribute(Constants.IsQVGA ? "Source" : "SourceVGA");
			if(String.IsNullOrEmpty(src))
			{
                if (!Constants.IsQVGA)
    				src = reader.GetAttribute("Source");
			}
			// With no source, layout and block properties are not read either.
			if(String.IsNullOrEmpty(src))
				return;
			// The image itself comes from the resources at the end of the markup.
			reader.RegisterImageLoad(brush, "Image", src);

			string val;
			if(!String.IsNullOrEmpty(val = reader.GetAttribute("ImageLayout")))
			{
				brush.ImageLayout = (ImageLayout)Enum.Parse(typeof(ImageLayout), val, false);
			}
			if(!String.IsNullOrEmpty(val = reader.GetAttribute("ImageBrushProperties")))
			{
				brush.ImageBrushProperties.FromString(val);
			}
		}

		/// <summary>
		/// Write brush data to UIWriter
		/// </summary>
		/// <remarks>UIBrush must not be null at this point.</remarks>
		public void WriteXml(UIWriter writer, string name)
		{
			writer.WriteStartElement("Brush");
			if(name != null)
				writer.WriteAttributeString("Name", name);

			// Fully transparent back colours are not written. ReadXml starts from Transparent, so
			// they read back the same.
			if(m_backColor.A != 0)
				writer.WriteAttributeString("BackColor", m_backColor);

			if (DoNotScaleBorders)
				writer.WriteAttributeString("DoNotScaleBorders", DoNotScaleBorders ? "1" : "0");

			// The border is written only when it is visible. Thickness is written unscaled, so
			// markup stays independent of resolution.
			if(m_borderColor.A != 0 && m_borderThickness > 0)
			{
				writer.WriteAttributeString("BorderColor", m_borderColor);
                
				writer.WriteUnscaledX("BorderThickness", m_borderThickness);
			}

			// Gradient takes priority over the image, so a brush that has both writes only the
			// gradient.
			if(m_gradient != null && m_gradient.CanDraw)
				Write(writer, m_gradient);
			else if(m_imageBrush != null && m_imageBrush.m_image != null)
				WriteImage(writer, this);

			writer.WriteEndElement();
		}

		internal static void Write(UIWriter writer, Renvaren.Drawing.GradientColor g)
		{
			writer.WriteStartElement("Gradient");
			if(g.FillDirection == Renvaren.Drawing.FillDirection.Center)	// Center = 0, def. Horizontal = 1.
				writer.WriteAttributeString("FillDirection", g.FillDirection.ToString());

			// VistaColor alone describes the gradient. ReadGradient rebuilds it from that
			// attribute and the direction.
			if(g.VistaColor.A != 0)
				writer.WriteAttributeString("VistaColor", string.Format("#{0:X}", g.VistaColor.ToArgb()));
			else if(g.MiddleColor1.A == 0 && g.MiddleColor2.A == 0)
			{
				if(g.StartColor.A != 0)
					writer.WriteAttributeString("StartColor", string.Format("#{0:X}", g.StartColor.ToArgb()));
				if(g.EndColor.A != 0)
					writer.WriteAttributeString("EndColor", string.Format("#{0:X}", g.EndColor.ToArgb()));
			}
			else
			{
				if(g.StartColor.A != 0)
					writer.WriteAttributeString("StartColor", string.Format("#{0:X}", g.StartColor.ToArgb()));
				if(g.MiddleColor1.A != 0)
					writer.WriteAttributeString("MiddleColor1", string.Format("#{0:X}", g.MiddleColor1.ToArgb()));
				if(g.MiddleColor2.A != 0)
					writer.WriteAttributeString("MiddleColor2", string.Format("#{0:X}", g.MiddleColor2.ToArgb()));
				if(g.EndColor.A != 0)
					writer.WriteAttributeString("EndColor", string.Format("#{0:X}", g.EndColor.ToArgb()));

				// An offset of 50 is the reading default, so it is left out.
				if(g.MiddleColor1Offset != 50)
					writer.WriteAttributeString("MiddleColor1Offset", g.MiddleColor1Offset.ToString());
				if(g.MiddleColor2Offset != 50)
					writer.WriteAttributeString("MiddleColor2Offset", g.MiddleColor2Offset.ToString());
			}
			writer.WriteEndElement();
		}

		internal static void WriteImage(UIWriter writer, UIBrush brsh)
		{
			writer.WriteStartElement("Image");
			if(brsh.Image != null)
			{
				writer.WriteAttributeString("Source", writer.WriteImageSource(brsh.Image));
			}
			if(brsh.ShouldSerializeImageLayout())
			{
				writer.WriteAttributeString("ImageLayout", brsh.ImageLayout.ToString());
			}
			if(brsh.ShouldSerializeImageBrushProperties())
			{
				writer.WriteAttributeString("ImageBrushProperties", brsh.ImageBrushProperties.ToString());
			}
			writer.WriteEndElement();
		}

		#endregion

		#region Events and notifications

		/// <summary>
		/// Occurs when a property value has changed.
		/// </summary>
		public event UIBrushEventHandler PropertyChanged;
		/// <summary>
		/// Raises the PropertyChanged event.
		/// </summary>
		protected internal virtual void OnPropertyChanged(BrushProperty property)
		{
			// Events are suppressed while the NoGradients flag is set, and this applies to every
			// property, not only gradients. All notifications from this class pass through here.
			if(PropertyChanged != null && (byte)(m_internalFlags & InternalBrushFlags.NoGradients) == 0)
				PropertyChanged(this, new UIBrushEventArgs(property));
		}

		/// <summary>
		/// On gradien change event.
		/// </summary>
		void OnGradiendChanged(object sender, EventArgs e)
		{
			OnPropertyChanged(BrushProperty.Gradiend);
		}

		#endregion

		internal bool HasPropertyChangedEvent
		{
			get
			{
				// Lets callers check for listeners without touching the event.
				return PropertyChanged != null;
			}
		}
	}
}
