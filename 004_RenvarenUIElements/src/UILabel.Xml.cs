using System;
using System.Xml.Serialization;
using System.Drawing;
using System.Windows.Forms;
using Renvaren.Drawing;
using Renvaren.Controls;
using Renvaren.UIElements.Controls;
using System.ComponentModel;

namespace Renvaren.UIElements
{
#if INCLUDE_RENVAREN_XML
	[ResourceDescription(StringId.ID_UILabel)]
#endif
	public class UILabel : UIControl
	{
		internal UIStateIcons m_stateImages = null;
		internal LabelInternalFlags m_privateLabelFlags;
		private string m_formatString = "{0}";
		private Renvaren.Drawing.Thickness m_textPadding = Renvaren.Drawing.Thickness.Empty;

		public UILabel() : base(null, null)
		{
		}
		internal UILabel(Renvaren.UIElements.Themes.UIStyle style, string name) : base(style, name)
		{
            m_layoutRules = LayoutBehaviorRules.Moveable;
		}

		internal override ElementInternalFlags DefaultFlags()
		{
			return ElementInternalFlags.TransparentMouse | ElementInternalFlags.AutoSizeMode;
		}

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (m_stateImages != null)
                {
                    m_stateImages.Dispose();
                    m_stateImages = null;
                }
            }
            base.Dispose(disposing);
        }

#if INCLUDE_RENVAREN_XML
		[Description(StringId.ID_DisplayText)]
#endif
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public virtual string DisplayText
		{
			get
			{
				if (m_displayText == null)
				{
					if (m_formatString == null || m_formatString.CompareTo("{0}") == 0)
						m_displayText = Text;
					else
						m_displayText = string.Format(m_formatString, Text);
				}
				return m_displayText;
			}
		}
#if INCLUDE_RENVAREN_XML
		[Description(StringId.ID_TextFormat)]
#endif
		[DefaultValue("{0}")]
		public virtual string TextFormat
		{
			get { return m_formatString; }
			set
			{
				if (this.m_formatString != value)
				{
					m_displayText = null;
					m_formatString = value;
					this.InvalidateContent();
				}
			}
		}
#if INCLUDE_RENVAREN_XML
		[Description(StringId.ID_TextPadding)]
#endif
        public Renvaren.Drawing.Thickness TextPadding
        {
            get
            {
                return m_textPadding;
            }
            set
            {
                if (m_textPadding != value)
                {
                    m_textPadding = value;
                    Invalidate();
                }
            }
        }
        protected virtual bool ShouldSerializeTextPadding()
        {
            return (m_textPadding != Thickness.Empty);
        }
        public virtual void ResetTextPadding()
        {
            this.TextPadding = Thickness.Empty ;
        }

        protected internal override System.Boolean ClipContentArea
        {
            get 
            { 
                return base.ClipContentArea && !string.IsNullOrEmpty(DisplayText); 
            }
            set
            {
                base.ClipContentArea = value;
            }
        }
#if INCLUDE_RENVAREN_XML
		[Description(StringId.ID_AutoEllipsis)]
#endif
		[DefaultValue(false)]
        public bool AutoEllipsis
        {
            get
            {
                return HasFlags(LabelInternalFlags.AutoEllipsis);
            }
            set
            {
                if (SetFlags(LabelInternalFlags.AutoEllipsis, value))
                    Invalidate();
            }
        }
#if INCLUDE_RENVAREN_XML
		[Description(StringId.ID_WordWrap)]
#endif
		[DefaultValue(true)]
		public bool WordWrap
        {
            get
            { 
                return !HasFlags(LabelInternalFlags.NoWrap); 
            }
            set
            {
                if (SetFlags(LabelInternalFlags.NoWrap, !value))
                    Invalidate();
            }
        }
        internal UIStateIcons StateImages
		{
			get
			{
				if (m_stateImages == null)
					m_stateImages = new UIStateIcons();
				return m_stateImages;
			}
		}

		#region state icon operations
		internal UIIcon GetUIIcon(ElementState state)
		{
			if (m_stateImages == null)
				m_stateImages = new UIStateIcons();
			return m_stateImages.GetValidStateIcon(state, new EventHandler(OnStateIconPropertyChanged));
		}

		internal void OnStateIconPropertyChanged(object sender, EventArgs e)
		{
			this.ResetAutoSizeValue();
			Invalidate();
		}
		#endregion
#if INCLUDE_RENVAREN_XML
		[Description(StringId.ID_Image)]
#endif
		[XmlIgnore]
		public Image Image
		{
			get
			{
				if (m_stateImages == null)
					return null;
				return this.m_stateImages.GetStateImage(ElementState.Normal);
			}
			set
			{
				if (Image != value)
					GetUIIcon(ElementState.Normal).Image = value;
			}
		}
		protected virtual bool ShouldSerializeImage()
		{
			if (m_stateImages == null)
				return false;
			return m_stateImages.ShouldSerializeImage(ElementState.Normal);
		}
		public virtual void ResetImage()
		{
			if (m_stateImages != null)
				m_stateImages.ResetImage(ElementState.Normal);
		}
#if INCLUDE_RENVAREN_XML
		[Description(StringId.ID_ImageTransparentColor)]
#endif
		[XmlIgnore]
		[DefaultValue("00FFFFFF")]
		public Color ImageTransparentColor
		{
			get
			{
				if (m_stateImages == null)
					return Color.Transparent;
				return m_stateImages.ImageTransparentColor;
			}
			set
			{
				if (value != ImageTransparentColor)
				{
					this.StateImages.ImageTransparentColor = value;
					Invalidate();
				}
			}
		}
#if INCLUDE_RENVAREN_XML
		[Description(StringId.ID_ImageAlignment)]
#endif
		[XmlIgnore]
		public Renvaren.Drawing.Alignment ImageAlignment
		{
			get
			{
				if (m_stateImages == null)
					return Renvaren.Drawing.Alignment.MiddleCenter;
				return m_stateImages.ImageAlignment;
			}
			set
			{
				if (ImageAlignment != value)
				{
					this.StateImages.ImageAlignment = value;
					this.ResetAutoSizeValue();
					Invalidate();
				}
			}
		}
#if INCLUDE_RENVAREN_XML
		[Description(StringId.ID_ImageList)]
#endif
		[XmlIgnore]
		public ImageListEx ImageList
		{
			get
			{
				if (m_stateImages == null)
					return null;
				return m_stateImages.ImageList;
			}
			set
			{
				if (ImageList != value)
				{
					this.StateImages.ImageList = value;
					this.ResetAutoSizeValue();
					Invalidate();
				}
			}
		}
		protected virtual bool ShouldSerializeImageList()
		{
			return ImageList != null && ImageList.Images.Count > 0;
		}
		public virtual void ResetImageList()
		{
			if (m_stateImages != null)
				this.ImageList = null;
		}
#if INCLUDE_RENVAREN_XML
		[Description(StringId.ID_ImageIndex)]
#endif
		[XmlIgnore]
		public int ImageIndex
		{
			get
			{
				if (m_stateImages == null)
					return 0;
				return this.m_stateImages.GetImageIndex(ElementState.Normal);
			}
			set
			{
				if (ImageIndex != value)
					GetUIIcon(ElementState.Normal).ImageIndex = value;
			}
		}
		protected virtual bool ShouldSerializeImageIndex()
		{
			return ImageIndex != 0 && StateIcon == Renvaren.UIElements.StateIcon.None;
		}
		public virtual void ResetImageIndex()
		{
			this.ImageIndex = 0;
		}
#if INCLUDE_RENVAREN_XML
		[Description(StringId.ID_StateIcon)]
#endif
		[XmlIgnore]
		public StateIcon StateIcon
		{
			get
			{
				if (m_stateImages == null)
					return Renvaren.UIElements.StateIcon.None;
				return m_stateImages.GetStateIcon(ElementState.Normal);
			}
			set
			{
				if (StateIcon != value)
				{
					GetUIIcon(ElementState.Normal).StateIcon = value;
					if (value == Renvaren.UIElements.StateIcon.None)
						ResetImageIndex();
				}
			}
		}
#if INCLUDE_RENVAREN_XML
		[Description(StringId.ID_TextImageSpacing)]
#endif
		[DefaultValue(0)]
        public int TextImageSpacing
        {
            get
            {
                if (m_stateImages == null)
                    return 0;
                return m_stateImages.TextImageSpacing;
            }
            set
            {
                if (TextImageSpacing != value)
                {
                    this.StateImages.TextImageSpacing = value;
                    Invalidate();
                }
            }
        }

#if INCLUDE_RENVAREN_XML
		[Description(StringId.ID_TextImageRelation)]
#endif
		[XmlIgnore]
		public TextImageRelation TextImageRelation
		{
			get
			{
				if (m_stateImages == null)
					return Renvaren.UIElements.TextImageRelation.ImageBeforeText;
				return m_stateImages.TextImageRelation;
			}
			set
			{
				if (TextImageRelation != value)
				{
					this.StateImages.TextImageRelation = value;
					this.ResetAutoSizeValue();
					Invalidate();
				}
			}
		}
#if INCLUDE_RENVAREN_XML
		[Description(StringId.ID_FocusedImage)]
#endif
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[XmlIgnore]
		public UIIcon FocusedImage
		{
			get 
			{ 
				return GetUIIcon(ElementState.Focused); 
			}
		}
		protected virtual bool ShouldSerializeFocusedImage()
		{
			if (m_stateImages == null)
				return false;
			return m_stateImages.ShouldSerializeIcon(ElementState.Focused);
		}
		public void ResetFocusedImage()
		{
			if (m_stateImages != null)
				m_stateImages.ResetIcon(ElementState.Focused, new EventHandler(OnStateIconPropertyChanged));
		}
#if INCLUDE_RENVAREN_XML
		[Description(StringId.ID_DisabledImage)]
#endif
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[XmlIgnore]
		public UIIcon DisabledImage
        {
            get 
			{ 
				return GetUIIcon(ElementState.Disabled); 
			}
        }
		protected virtual bool ShouldSerializeDisabledImage()
		{
			if (m_stateImages == null)
				return false;
			return m_stateImages.ShouldSerializeIcon(ElementState.Disabled);
		}
		public void ResetDisabledImage()
		{
			if (m_stateImages != null)
				m_stateImages.ResetIcon(ElementState.Disabled, new EventHandler(OnStateIconPropertyChanged));
		}

#if INCLUDE_RENVAREN_XML
		[Description(StringIdAttribute.ID_DesiredSize)]
#endif
		[XmlIgnore]
		public override Size DesiredSize
		{
			get
			{
                if (ElementContainer != null)
				{
					Size szContent = DesiredContent(null);
                    return this.AddPadding(szContent);
				}
				else
					return DefaultSize;
			}
		}
		internal Size DesiredContent(Graphics gx)
		{
			Size txtSz = System.Drawing.Size.Empty, imgSz = System.Drawing.Size.Empty;
            String strText = DisplayText;

			if (!string.IsNullOrEmpty(strText))
			{
				int nWidth = 0;
				if (WordWrap && Parent != null)
					nWidth = Parent.ContentSize.Width;
				txtSz = MeasureSize(gx, strText, nWidth);
			}

			if (m_stateImages != null)
			{
				Image img = Image;
				int imgIdx = ImageIndex;
				int spacing = m_stateImages.TextImageSpacing;
				
				if (m_stateImages.ImageList != null && imgIdx >= 0 && imgIdx < m_stateImages.ImageList.Images.Count)
					imgSz = m_stateImages.ImageList.ImageSize;
				else if (img != null)
					imgSz = img.Size;
				else return txtSz;

				if (m_stateImages.TextImageRelation == TextImageRelation.Overlay)
				{
					if (imgSz.Width > txtSz.Width)
						txtSz.Width = imgSz.Width;
					if (imgSz.Height > txtSz.Height)
						txtSz.Height = imgSz.Height;
				}
				else if (m_stateImages.TextImageRelation == TextImageRelation.ImageBeforeText
						|| m_stateImages.TextImageRelation == TextImageRelation.TextBeforeImage)
				{
					txtSz.Width += imgSz.Width + spacing;
					if (imgSz.Height > txtSz.Height)
						txtSz.Height = imgSz.Height;
				}
				else
				{
					txtSz.Height += imgSz.Height + spacing;
					if (imgSz.Width > txtSz.Width)
						txtSz.Width = imgSz.Width;
				}
			}
			return txtSz;
		}
        private Size MeasureSize(Graphics gx, string str, int width)
        {
            Font fnt = Font;
            if (fnt == null)
                fnt = UIControl.DefaultFont;
            if (gx != null)
            {
                if(width > 0)
                    return gx.MeasureString(str, fnt, width, false);
                else
                    return gx.MeasureString(str, fnt, false);
            }
            else
            {
                UIElementControl ec = ElementContainer;
                if (ec == null)
                {
                    // if container is null, look for parent
                    UIElement p = Parent;
                    while (ec == null && p != null)
                    {
                        ec = p.ElementContainer;
                        p = p.Parent;
                    }
                }
                if (ec!=null && !ec.IsDisposed)
                {
                    using (Graphics egx = ec.CreateGraphics())
                    {
                        if (width > 0)
                            return egx.MeasureString(str, fnt, width, false);
                        else
                            return egx.MeasureString(str, fnt, false);
                    }
                }
                else
                {
                    using (Renvaren.Drawing.ScreenGraphics sgx = new Renvaren.Drawing.ScreenGraphics())
                    {
                        if (sgx != null && sgx.Graphics != null)
                        {
                            if (width > 0)
                                return sgx.Graphics.MeasureString(str, fnt, width, false);
                            else
                                return sgx.Graphics.MeasureString(str, fnt, false);
                        }
                    }
                    return System.Drawing.Size.Empty;
                }
            }
        }
		protected internal override Size Measure(Graphics gx, Size availableSize)
		{
			if (MeasureNeeded())
			{
				Size szContent = DesiredContent(gx);
				return CorrectMeasure(szContent);
			}
			return Layout.Size;
		}
		#region Implementation
		internal bool HasFlags(LabelInternalFlags flag)
		{
			return ((m_privateLabelFlags & flag) == flag);
		}
		internal bool SetFlags(LabelInternalFlags flag, bool bSet)
		{
			if (bSet)
			{
				if ((m_privateLabelFlags & flag) == flag)
					return false;
				m_privateLabelFlags |= flag;
			}
			else
			{
				if ((m_privateLabelFlags & flag) == 0)
					return false;
				m_privateLabelFlags &= ~flag;
			}
			return true;
		}


        protected override void OnPaint(UIPaintEventArgs e, Rectangle rect)
		{
            OnDrawImageAndText(e, rect, DisplayText, ImageToDraw);
		}

		internal Point AlignmentToLocation(Renvaren.Drawing.Alignment a, Rectangle rect, Size sz, ref Rectangle text)
		{
			Point pt = rect.Location;
            int spacing = (m_stateImages != null) ? m_stateImages.TextImageSpacing : 0;

			switch (a)
			{
				case Renvaren.Drawing.Alignment.TopLeft:
					text.X += sz.Width + spacing;
					text.Width -= sz.Width + spacing;
					break;
				case Renvaren.Drawing.Alignment.MiddleCenter:
					pt.X = rect.X + (rect.Width - sz.Width) / 2;
					pt.Y = rect.Y + (rect.Height - sz.Height) / 2;
					break;
				case Renvaren.Drawing.Alignment.MiddleRight:
					pt.X = rect.Right - sz.Width;
					pt.Y = rect.Y + (rect.Height - sz.Height) / 2;
					text.Width -= sz.Width + spacing;
					break;
				case Renvaren.Drawing.Alignment.MiddleLeft:
					pt.Y = rect.Y + (rect.Height - sz.Height) / 2;
					text.X += sz.Width + spacing;
					text.Width -= sz.Width + spacing;
					break;
				case Renvaren.Drawing.Alignment.BottomCenter:
					pt.X = rect.X + (rect.Width - sz.Width) / 2;
                    pt.Y = rect.Bottom - sz.Height;
					text.Height -= sz.Height;
					break;
				case Renvaren.Drawing.Alignment.BottomRight:
					pt.X = rect.Right - sz.Width;
                    pt.Y = rect.Bottom - sz.Height;
					text.Width -= sz.Width + spacing;
					break;
				case Renvaren.Drawing.Alignment.BottomLeft:
					pt.Y = rect.Bottom - sz.Height;
					text.X += sz.Width + spacing;
					text.Width -= sz.Width + spacing;
					break;
				case Renvaren.Drawing.Alignment.TopCenter:
					pt.X = rect.X + (rect.Width - sz.Width) / 2;
					text.Y += sz.Height;
					text.Height -= sz.Height;
					break;
				case Renvaren.Drawing.Alignment.TopRight:
                    pt.X = rect.Right - sz.Width;
					text.Width -= sz.Width + spacing;
					break;
			}
			return pt;
		}
		internal Image ImageToDraw
		{
			get
			{
                if (m_stateImages == null)
                    return null;
                else
                    return m_stateImages.GetImageToDraw(State);
			}
		}

        protected System.Drawing.Rectangle OnDrawImageAndText(UIPaintEventArgs e, System.Drawing.Rectangle rect, string txt, System.Drawing.Image image)
		{
			Rectangle rcText = rect;
			if (image != null && m_stateImages != null)
			{
				TextImageRelation relation = m_stateImages.TextImageRelation;
				Renvaren.Drawing.Alignment alignment = m_stateImages.ImageAlignment;
				Size sz = image.Size, imgSz = sz;
                int spacing = (m_stateImages != null) ? m_stateImages.TextImageSpacing : 0;
                if (relation == TextImageRelation.Overlay || string.IsNullOrEmpty(txt))
				{
					Point p = AlignmentToLocation(alignment, rect, sz, ref rcText);
					m_stateImages.DrawImage(e, image, rect, p.X, p.Y);
					rcText = rect;
				}
				else
				{
					// calculate final width assuming alignment is on left and image on right, etc
					Point txt_offset = Point.Empty, img_offset = Point.Empty; ;
					Size szText;
                    Font useFont = this.ActualDrawObjects.Font;
                    if (WordWrap)
                        szText = e.Graphics.MeasureString(txt, (useFont != null) ? useFont : UIControl.DefaultFont, rect.Width - m_textPadding.Horizontal, false);
                    else
                        szText = e.Graphics.MeasureString(txt, (useFont != null) ? useFont : UIControl.DefaultFont, false);

                    szText.Width+=m_textPadding.Horizontal;
                    szText.Height+=m_textPadding.Vertical;
					Size szFinal = szText;

					img_offset.X = (imgSz.Width - sz.Width) / 2; // center image
					img_offset.Y = (imgSz.Height - sz.Height) / 2; // center image

					// make size for whole content
					if (relation == TextImageRelation.ImageBeforeText || relation == TextImageRelation.TextBeforeImage)
					{	// horizontal
						szFinal.Width += imgSz.Width + spacing;
						// center vertically
						if (szFinal.Height < imgSz.Height)
						{
							txt_offset.Y = (imgSz.Height - szFinal.Height) / 2;
							szFinal.Height = imgSz.Height;
						}
					}
					else // vertical
					{
						szFinal.Height += imgSz.Height + spacing;
						// center horizontaly
						if (szFinal.Width < imgSz.Width)
						{
							txt_offset.X = (imgSz.Width - szFinal.Width) / 2;
							szFinal.Width = imgSz.Width;
						}
					}

					Point pt = AlignmentToLocation(this.m_textAlignment, rect, szFinal, ref rcText);

					if (relation == TextImageRelation.ImageBeforeText)
					{
						m_stateImages.DrawImage(e, image, rect, pt.X + img_offset.X, pt.Y + (szFinal.Height - sz.Height) / 2);
						rcText = new Rectangle(pt.X + imgSz.Width + spacing, pt.Y + txt_offset.Y, szText.Width, szText.Height);
					}
					else if (relation == TextImageRelation.TextBeforeImage)
					{
						rcText = new Rectangle(pt.X, pt.Y + txt_offset.Y, szText.Width, szText.Height);
						m_stateImages.DrawImage(e, image, rect, (img_offset.X + rcText.Right + spacing), pt.Y + (szFinal.Height - sz.Height) / 2);
					}
					else if (relation == TextImageRelation.ImageAboveText)
					{
						m_stateImages.DrawImage(e, image, rect, pt.X + (szFinal.Width - sz.Width) / 2, (pt.Y + img_offset.Y));
						rcText = new Rectangle(pt.X + txt_offset.X, pt.Y + imgSz.Height + spacing, szText.Width, szText.Height);
					}
					else if (relation == TextImageRelation.TextAboveImage)
					{
						rcText = new Rectangle(pt.X + txt_offset.X, pt.Y, szText.Width, szText.Height);
						m_stateImages.DrawImage(e, image, rect, pt.X + (szFinal.Width - sz.Width) / 2, (img_offset.Y + rcText.Bottom + spacing));
					}
				}
			}

            if (!string.IsNullOrEmpty(txt))
            {
                rcText.Offset(m_textPadding.Left, m_textPadding.Top);
                rcText.Width -= m_textPadding.Horizontal; 
                rcText.Height -= m_textPadding.Vertical;

                DrawStringOptions options = DrawStringOptions.VAlignSensitive;
                if (this.AutoEllipsis)
                    options |= DrawStringOptions.AutoEllipsis;
                if (!WordWrap)
                    options |= DrawStringOptions.NoWrap;

                if (rcText.Right > rect.Right)
                    rcText.Width -= rcText.Right - rect.Right;
                if (rcText.Bottom > rect.Bottom)
                    rcText.Height -= rcText.Bottom - rect.Bottom;
                if (!HasFlags(ElementInternalFlags.ClipContent) && (rcText.Left < rect.Left || rcText.Top < rect.Top))
                {
                    UIClip saved = e.Clip;
                    using (System.Drawing.Region r = new System.Drawing.Region(rect))
                    {
                        UIClip c = new UIClip(r, rect);
                        e.SetClip(c);
                        DrawString(e.Graphics, txt, rcText, options);
                        e.SetClip(saved);
                    }
                }
                else
                    DrawString(e.Graphics, txt, rcText, options);
            }
            return rcText;
		}
		#endregion
	}
}
