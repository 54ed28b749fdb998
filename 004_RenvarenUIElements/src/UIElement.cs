/*
 * Defines the base element of a lightweight visual tree that is drawn inside a hosting Windows
 * Forms control rather than owning a window of its own. Each element keeps a requested layout
 * (alignment, margins, size, padding), a computed rectangle that is rebuilt lazily when the
 * RecalculateBounds bit is set, and a single flags word recording visibility, enabled state,
 * pending layout work, template use and auto-size. Property setters change the layout, raise dirty
 * bits and call OnLayoutChanged; later reads of Bounds or Size, or DrawElement, do the actual
 * recalculation. Appearance brushes come from a theme style and are shared until the first write,
 * which clones them into a private copy. The nested collection keeps child order and tab indices
 * and drives keyboard focus navigation.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Imaging;
using System.Xml;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using System.Diagnostics;
using System.Reflection;

using Renvaren.UIElements.Internals;

using Renvaren.Drawing;

namespace Renvaren.UIElements
{
	/// <summary>
	/// Component that can sit in a panel, be measured, drawn at an absolute position by its host,
	/// focused through tab order and written to or read from XML. Nearly all of its boolean state
	/// lives in m_privateFlags, so most behaviour depends on which bits are set, for example
	/// CanInvalidate needs StyleInitialized and no hiding or suspension bits.
	/// </summary>
	[Renvaren.UIElements.Design.FilterElement("Renvaren.UIElements.Design.FilterElement")]
	public class UIElement : System.ComponentModel.Component, IUISerializable
	{
		#region DataBinding
        public static readonly string DataContextSource = "(DataContext)";
        #endregion

        #region FlatLook

        /// <summary>
        /// Explicit name; null when unset, so the Name getter falls back to the designer Site name.
        /// </summary>
        private string m_name;
        /// <summary>
        /// Set as the first step of Dispose; after that IsLayoutSuspended reports true and
        /// SelectNextControl refuses to move focus.
        /// </summary>
        internal bool m_isDisposed;

        /// <summary>
        /// Either the appearance shared with the element's style (AppearanceCloned bit clear) or a
        /// private copy (bit set). Writers go through GetClonedBackground or CloneElementStyle so a
        /// shared style is never edited by one element; after DisposeAppearence it holds
        /// UIElementAppearance.Invalid.
        /// </summary>
        internal UIElementAppearance m_baseAppearance;

        #region WinCE
        /// <summary>
        /// Read by OnBackgroundChanged, OnSaveAppearanceToTheme and OnApplyStyle, which skip or
        /// simplify appearance cloning and custom-style detection on Windows CE.
        /// </summary>
        internal static bool WinCEPlatform = false;

        /// <summary>
        /// Runs once per application domain before any element is created, so every instance sees
        /// the same platform value.
        /// </summary>
        static UIElement()
        {
            if (Environment.OSVersion.Platform == PlatformID.WinCE)
                WinCEPlatform = true;
        }
        #endregion

        /// <summary>
        /// Stored as a short; the RoundedCornerRadius setter and ScaleLayout cast int and float
        /// results to it, so values outside the short range wrap.
        /// </summary>
        internal short m_roundedCornerRadius;
        /// <summary>
        /// Bound parts that still need scaling by the included factor; starts as All and is cleared
        /// to None after the first scaling with a non-empty included factor, after which later
        /// calls use the excluded factor for all parts.
        /// </summary>
        private System.Windows.Forms.BoundsSpecified m_requiredScaling = System.Windows.Forms.BoundsSpecified.All;
        /// <summary>
        /// Which corners are rounded; None makes GetCornerRoundRadius report zero even when a
        /// radius is stored.
        /// </summary>
        private RoundedCornerStyles m_roundedCornerStyles = RoundedCornerStyles.All;
        /// <summary>
        /// Backing delegate for Paint, raised by DrawElement after OnPaint with the absolute
        /// content rectangle.
        /// </summary>
        private UIPaintEventHandler m_paint;
        private UIInvalidateEventHandler m_invalidated;
        private System.EventHandler m_layoutChanged;
        /// <summary>
        /// Cache of drawing resources for the current state. ResetActualDrawObjects marks it stale
        /// by OR-ing flags, and the ActualDrawObjects getter rebuilds it when Brush or Text bits
        /// are present. Dispose empties it and sets it to null.
        /// </summary>
        internal DrawObjects m_actualDrawObjects = new DrawObjects();
        /// <summary>
        /// Copy of the pixels under the element, kept only while the SaveBackground bit is set. It
        /// is reallocated when the element grows past it, and disposed when the element is hidden,
        /// when drawing finds the bit cleared, or in Dispose.
        /// </summary>
        internal Renvaren.Drawing.VirtualBitmap _SavedBackground;

        /// <summary>
        /// Hosting control; may be filled lazily by ElementContainer from the parent chain and is
        /// replaced by SetContainer and OnRegisterAsTemplate.
        /// </summary>
        private Controls.UIElementControl m_control;
        /// <summary>
        /// Owning control; for panel children it follows the panel's collection, for templates it
        /// is set directly by OnRegisterAsTemplate.
        /// </summary>
        private UIControl m_parent;
        /// <summary>
        /// Single bit word for visibility, enabled state, pressed, template, auto-size,
        /// focusability, dirty layout and bounds, appearance cloning and drawing mode; helpers
        /// HasFlags, HasSomeFlag and both SetFlags overloads read and write it.
        /// </summary>
        private ElementInternalFlags m_privateFlags;
        private System.EventHandler m_visibleChanged;
        private object m_tag;
        private System.Windows.Forms.ContextMenu m_contextMenu;
        private UIContextMenuPopupEventHandler m_contextMenuPopup;
        /// <summary>
        /// Nesting count of SuspendLayout calls; ResumeLayout decrements it and IsLayoutSuspended
        /// treats any positive value as suspended.
        /// </summary>
        internal int m_layoutSuspend;
        /// <summary>
        /// Delegate fields behind the public events below; their add and remove accessors are
        /// synchronized, and each On method checks for null before invoking.
        /// </summary>
        private UIMouseEventHandler m_mouseDown;
        private UIMouseEventHandler m_mouseGestureStarted;
        private UIMouseEventHandler m_mouseMove;
        private UIMouseEventHandler m_mouseUp;
        private UIMouseEventHandler m_click;
        private System.Windows.Forms.KeyEventHandler m_keyDown;
        private System.Windows.Forms.KeyEventHandler m_keyUp;
        private System.Windows.Forms.KeyPressEventHandler m_keyPress;
        private System.ComponentModel.CancelEventHandler m_gettingFocus;
        private System.EventHandler m_gotFocus;
        private System.EventHandler m_lostFocus;
        private System.EventHandler m_parentChanged;

        #endregion


        /// <summary>
        /// Passes no style and no name, so OnInitializeStyle applies the current theme's style for
        /// this element.
        /// </summary>
        public UIElement()
            : this(null, null)
        {

        }

		/// <summary>
		/// Styles the element before setting its flags. The flags word is then assigned rather than
		/// OR-ed: it becomes DefaultFlags plus LayoutUpdated, StyleInitialized and
		/// RecalculateBounds. StyleInitialized is the bit CanInvalidate requires, so painting
		/// requests are ignored until this point.
		/// </summary>
		internal UIElement(Themes.UIStyle style, string name)
		{
            OnInitializeStyle(style, name);
            m_privateFlags = DefaultFlags()
                | ElementInternalFlags.LayoutUpdated | ElementInternalFlags.StyleInitialized | ElementInternalFlags.RecalculateBounds;
        }

        /// <summary>
        /// Starting flags for a new element; subclasses override it. WriteXml writes the Flags
        /// attribute only when the serializable bits differ from this value, and ReadXml starts
        /// from it.
        /// </summary>
        internal virtual ElementInternalFlags DefaultFlags()
        {
            return ElementInternalFlags.IsFocusable | ElementInternalFlags.IsTabStop;
        }

        #region Layout

        /// <summary>
        /// Requested layout: alignments, margins and size. m_Bounds is derived from it against the
        /// parent's area.
        /// </summary>
        internal ElementLayout m_layout = ElementLayout.Empty;
        /// <summary>
        /// Which of move, horizontal resize and vertical resize the parent allows; setters for
        /// Location, Width, Height, Size and Bounds consult it, and in auto-size mode
        /// SetLayoutBehavior strips the sizeable bits.
        /// </summary>
        internal LayoutBehaviorRules m_layoutRules = LayoutBehaviorRules.MoveableAndSizeable;
        /// <summary>
        /// Computed rectangle, relative to the parent's content area except while DrawElement runs,
        /// when its location is temporarily absolute and the AbsoluteBounds bit is set.
        /// </summary>
        private Rectangle m_Bounds = Rectangle.Empty;
        private Thickness m_padding = Thickness.Empty;
        /// <summary>
        /// -1 means no tab index assigned; the owning collection gives such an element the next
        /// free index when it is added, and the TabIndex getter reports 0 until then.
        /// </summary>
        private int _TabIndex = -1;
        /// <summary>
        /// Cell and spans inside a grid panel; the GridLocation setter keeps both spans at least 1.
        /// </summary>
        private GridLocation m_gridPosition = GridLocation.Empty;

        #endregion

        #region Dispose

        /// <summary>
        /// Marks the element disposed first so layout and focus code stop acting on it, detaches it
        /// from a parent panel, then disposes the base component and releases the drawing cache,
        /// saved background and private appearance. m_parent is cleared directly as well, which
        /// also covers the non-disposing path where the Parent setter is not called.
        /// </summary>
        protected override void Dispose(bool disposing)
		{
            m_isDisposed = true;
			if(disposing)
			{
				Parent = null;
			}
			m_parent = null;

			base.Dispose (disposing);

			if(disposing)
			{
                if (m_actualDrawObjects != null)
                {
                    m_actualDrawObjects.Empty();
                    m_actualDrawObjects = null;
                }

                if (_SavedBackground != null)
                {
                    _SavedBackground.Dispose();
                    _SavedBackground = null;
                }

                DisposeAppearence();
			}
			m_parent = null;
		}

        /// <summary>
        /// Read-only view of m_isDisposed; hidden from designer serialization.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public bool IsDisposed
        {
            get 
            {
                return m_isDisposed;
            }
        }

        #endregion

        #region Scaling

        /// <summary>
        /// True once ScaleElement has scaled this element; ResetScaleFlag clears it so another
        /// scaling can take effect.
        /// </summary>
        internal bool IsScaled
        {
            get { return ((m_privateFlags & ElementInternalFlags.IsScaled) != 0); }
        }

        /// <summary>
        /// Do this scaling if Size.Empty - is automatically scalled
        /// and this element is not marked as scalled.
        /// </summary>
        /// <returns>Element has been scalled</returns>
        internal bool ScaleIfNotScaled()
        {
            // Scales by Constants.ScaleFactor only when the element has a parent that is already
            // scaled and it is not, so an element added to a scaled parent catches up once; any
            // other case returns false without changes.
            if (m_parent != null && (m_privateFlags & ElementInternalFlags.IsScaled) == 0
                && ((m_parent.m_privateFlags & ElementInternalFlags.IsScaled) != 0))
            {
                Scale(Constants.ScaleFactor);
                return true;
            }
            return false;
        }

        /// <summary>
        /// Holds layout back during scaling: through the host's m_bSuspendLayout counter when a
        /// host exists, otherwise by suspending this element and all nested panel children. The
        /// finally blocks restore the counters even if scaling throws; ResumeAllLayout ends in
        /// ResumeLayout, which calls UpdateLayout once a counter reaches zero. The same factor is
        /// passed as included and excluded so every bound part is scaled.
        /// </summary>
        public void Scale(SizeF factor)
        {
            if (m_control != null)
            {
                m_control.m_bSuspendLayout++;
                try
                {
                    Scale(factor, factor);
                }
                finally
                {
                    m_control.m_bSuspendLayout--;
                }
            }
            else
            {
                SuspendAllLayout(this);
                try
                {
                    Scale(factor, factor);
                }
                finally
                {
                    ResumeAllLayout(this);
                }
            }
        }

        /// <summary>
        /// Scale object layout and all sub-objects recursively.
        /// </summary>
        /// <param name="includedFactor">Factor for included properties.</param>
        /// <param name="excludedFactor">Factor for excluded properties - is empty if all are included</param>
        internal virtual void Scale(SizeF includedFactor, SizeF excludedFactor)
        {
            // Base version scales only this element.
            ScaleElement(includedFactor, excludedFactor);
        }

        /// <summary>
        /// Applies the included factor to the parts still listed in m_requiredScaling, the excluded
        /// factor to the other parts, then clears the required parts when an included factor was
        /// given. Trace with required All and factors (2,2): first branch scales All, xor is None
        /// so the second does nothing, required becomes None. A later call with factor (3,3) skips
        /// the first branch and scales All with the excluded factor.
        /// </summary>
        internal void ScaleElement(SizeF includedFactor, SizeF excludedFactor)
        {
            // An empty included factor means no part is treated as required.
            bool included = !includedFactor.IsEmpty;
            if (included && m_requiredScaling != BoundsSpecified.None) // has proprty changed
            {
                Debug.Assert((m_requiredScaling & BoundsSpecified.All) == m_requiredScaling, "Unknow scaling style");

                ScaleElement(includedFactor, m_requiredScaling);
            }

            // xor holds the bound parts not listed as required; when required is All it is None
            // and nothing extra is scaled.
            if (!excludedFactor.IsEmpty)// is scalling exclusive - we can not exclude any root scaling (recursive root is last)
            {
                BoundsSpecified xor = (~m_requiredScaling) & BoundsSpecified.All;
                if (xor != BoundsSpecified.None)
                    ScaleElement(excludedFactor, xor);
            }

            // Clearing only after a non-empty included factor keeps the required parts pending for
            // a later call when only an excluded factor was passed.
            if (included) // reset required scaling
                m_requiredScaling = BoundsSpecified.None;
        }
        /// <summary>
        /// Scale all element position properties by factor (size and margins included).
        /// </summary>
        /// <param name="factor">Scaling factor.</param>
        /// <param name="specified">Properties to scale.</param>
        protected virtual void ScaleElement(SizeF factor, BoundsSpecified specified) 
		{
            // A unit factor changes nothing, so it returns without setting IsScaled, leaving a
            // later real scaling possible.
            if (factor.Width == 1 && factor.Height == 1)
                return;

            // The IsScaled bit makes scaling happen at most once per element until ResetScaleFlag
            // clears it; the specified parts are not consulted in this base version.
            if ((m_privateFlags & ElementInternalFlags.IsScaled) == 0)
            {
                ScaleLayout(factor);
                m_privateFlags |= (ElementInternalFlags.IsScaled | ElementInternalFlags.LayoutUpdated);
                OnLayoutChanged(EventArgs.Empty);
            }
		}

        /// <summary>
        /// Setter masks the value to BoundsSpecified.All so unknown bits never reach ScaleElement.
        /// </summary>
        private BoundsSpecified RequiredScaling
        {
            get { return m_requiredScaling; }
            set { m_requiredScaling = value & BoundsSpecified.All; }
        }

        /// <summary>
        /// Multiplies layout, padding and corner radius; the radius uses only the width factor and
        /// is truncated, so radius 5 with factor 1.5 becomes 7. The appearance is told whether the
        /// element is in design mode. The flags then request a new layout, a panel rearrange and a
        /// bounds recalculation, and ValidAutoSize is cleared so auto-size is measured again at the
        /// new scale.
        /// </summary>
        internal void ScaleLayout(SizeF factor)
        {
            m_layout.Scale(factor.Width, factor.Height);
            m_padding.Scale(factor.Width, factor.Height);
            m_roundedCornerRadius = (short)(m_roundedCornerRadius * factor.Width);
            if (m_baseAppearance != null)
				m_baseAppearance.Scale(factor.Width, factor.Height, this.Site != null && this.Site.DesignMode);
			m_privateFlags = (m_privateFlags | ElementInternalFlags.LayoutUpdated | ElementInternalFlags.RearrangePanel | 
				ElementInternalFlags.RecalculateBounds) & (~ElementInternalFlags.ValidAutoSize);
			ResetActualDrawObjects(DrawObjects.Flags.DrawChanged);
        }

        /// <summary>
        /// Clears IsScaled on this element and, for panels, on every descendant, so the whole
        /// subtree can be scaled again.
        /// </summary>
        internal void ResetScaleFlag()
        {
            m_privateFlags &= ~ElementInternalFlags.IsScaled;

            if (this is UIPanel)
                foreach (UIElement e in ((UIPanel)this).Children)
                    e.ResetScaleFlag();
        }
        #endregion
		#region Name
		/// <summary>
		/// Hidden from designer serialization; the designer takes the name from the Site.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public string Name
		{
			get
			{
				// Falls back to the Site name when no explicit name is stored, and to an empty
				// string when neither exists, so the getter never returns null.
				string name = m_name;
				if(string.IsNullOrEmpty(name))
				{
					if(Site != null)
						name = Site.Name;
					if(name == null)
						name = "";
				}
				return name;
			}
			set
			{
                // An empty string is stored as null so the Site name shows through again.
                if (string.IsNullOrEmpty(value))
                    m_name = null;
                else
				    m_name = value;
			}
		}
        #endregion

        #region Brush Properties


        /// <summary>
        /// Returns the mutable brush for the normal state; the first access clones a shared
        /// appearance so changes to the returned brush affect only this element.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public UIBrush NormalBackground
        {
            get
            {
                return GetClonedBackground(m_baseAppearance.Normal, ElementState.Normal);
            }
        }

		/// <summary>
		/// Delegates to the appearance, which decides whether the normal brush differs enough to be
		/// written.
		/// </summary>
		protected virtual bool ShouldSerializeNormalBackground()
		{
			return m_baseAppearance.ShouldSerializeBrush(ElementState.Normal);
		}

		/// <summary>
		/// Restores the normal brush from the style; does nothing while the appearance is still
		/// shared.
		/// </summary>
		public virtual void ResetNormalBackground()
		{
			ResetBackground(ElementState.Normal);
		}

        /// <summary>
        /// Reads come from the current appearance; writes go through NormalBackground, which clones
        /// a shared appearance first.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore]
        public Color BackColor
        {
            get
            {
				return m_baseAppearance.Background.BackColor;
            }
            set
            {
                // An empty color is normalised to Transparent, so Color.Empty and Transparent are
                // treated as the same value.
                if(value.IsEmpty)
                    value = Color.Transparent;
                // The drawing cache is marked stale even when the color turns out unchanged.
                ResetActualDrawObjects(DrawObjects.Flags.BkgndChanged);

				if(m_baseAppearance.Background.BackColor != value)
				{
					NormalBackground.BackColor = value;
					Invalidate();
				}
            }
        }
		/// <summary>
		/// Written only for a private appearance whose back color differs from the style's normal
		/// brush color, or from Transparent when the style has no brush; a shared appearance has
		/// nothing of its own to save.
		/// </summary>
		protected internal virtual bool ShouldSerializeBackColor()
		{
            if (IsAppearanceCloned)
            {
                UIBrush b = this.StyleBackground;
                return this.BackColor != (b != null ? b.BackColor : Color.Transparent);
            }
            return false;
		}

        /// <summary>
        /// Writes go through the cloned normal brush and repaint only on a real change; null clears
        /// the gradient.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore]
        public GradientColor BackgroundGradient
        {
            get
            {
				return m_baseAppearance.Background.Gradient;
            }
            set
            {
    			ResetActualDrawObjects(DrawObjects.Flags.BkgndChanged);

				if(m_baseAppearance.Background.Gradient != value)
				{
					NormalBackground.Gradient = value;
					Invalidate();
				}
            }
        }

		/// <summary>
		/// Only a gradient that can actually be drawn is worth saving.
		/// </summary>
		protected virtual bool ShouldSerializeBackgroundGradient()
		{
			return BackgroundGradient != null && BackgroundGradient.CanDraw;
		}

		public virtual void ResetBackgroundGradient()
		{
			BackgroundGradient = null;
		}

        /// <summary>
        /// Writes go through the cloned normal brush; equal values cause no repaint.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore]
        public Image BackgroundImage
        {
            get
            {
				return m_baseAppearance.Background.Image;
            }
            set
            {
    			ResetActualDrawObjects(DrawObjects.Flags.BkgndChanged);

				if(m_baseAppearance.Background.Image != value)
				{
					NormalBackground.Image = value;
					Invalidate();
				}
            }
        }

		/// <summary>
		/// Any non-null image is saved.
		/// </summary>
		protected virtual bool ShouldSerializeBackgroundImage()
		{
			return BackgroundImage != null;
		}

		public virtual void ResetBackgroundImage()
		{
			BackgroundImage = null;
		}

        /// <summary>
        /// Unlike the other background setters, this one does not mark the drawing cache stale
        /// before the comparison.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore]
        public ImageLayout BackgroundImageLayout
        {
            get
            {
                return m_baseAppearance.Background.ImageLayout;
            }
            set
            {
				if(m_baseAppearance.Background.ImageLayout != value)
				{
					NormalBackground.ImageLayout = value;
					Invalidate();
				}
            }
        }

		/// <summary>
		/// Tile is the value treated as default, matching ResetBackgroundImageLayout.
		/// </summary>
		protected virtual bool ShouldSerializeBackgroundImageLayout()
		{
			return BackgroundImageLayout != ImageLayout.Tile;
		}

		public virtual void ResetBackgroundImageLayout()
		{
			BackgroundImageLayout = ImageLayout.Tile;
		}


        /// <summary>
        /// The setter assigns unconditionally, so even an equal value clones a shared appearance.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore]
        public ImageBrushProperties BackgroundImageProperties
        {
            get
            {
                return m_baseAppearance.Background.ImageBrushProperties;
            }
            set
            {
                NormalBackground.ImageBrushProperties = value;
            }
        }

		/// <summary>
		/// Saved only when the properties differ from ImageBrushProperties.Empty.
		/// </summary>
		protected virtual bool ShouldSerializeBackgroundImageProperties()
		{
			return !BackgroundImageProperties.IsEmpty;
		}

		public virtual void ResetBackgroundImageProperties()
		{
			BackgroundImageProperties = ImageBrushProperties.Empty;
		}

        /// <summary>
        /// The value is re-applied even when equal if the brush carries DoNotScaleBorders. When the
        /// brush reports a BorderThickness change through PropertyChanged, OnBackgroundChanged
        /// adjusts layout because the content rectangle depends on the border.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore]
		public int BorderThickness
        {
            get
            {
				return m_baseAppearance.Background.BorderThickness;
            }
            set
            {
                if (m_baseAppearance.Background.BorderThickness != value || (m_baseAppearance.Background.m_internalFlags & InternalBrushFlags.DoNotScaleBorders) != 0)
                {
					NormalBackground.BorderThickness = value;
                }
            }
        }
		/// <summary>
		/// Compares against the style's border thickness scaled for DPI, with 1 assumed when the
		/// style has no brush; shared appearances are not saved.
		/// </summary>
		protected internal virtual bool ShouldSerializeBorderThickness()
		{
            if (IsAppearanceCloned)
            {
                UIBrush b = this.StyleBackground;
                return this.BorderThickness != Constants.DPIScaleX(b != null ? b.BorderThickness : 1);
            }
            return false;
		}

        /// <summary>
        /// Empty colors become Transparent, as in BackColor.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore]
        public Color BorderColor
        {
            get
            {
				return m_baseAppearance.Background.BorderColor;
            }
            set
            {
                if (value.IsEmpty)
                    value = Color.Transparent;

                ResetActualDrawObjects(DrawObjects.Flags.BkgndChanged);

				if(m_baseAppearance.Background.BorderColor != value)
				{
					NormalBackground.BorderColor = value;
					Invalidate();
				}
            }
        }
		/// <summary>
		/// Compares the raw border color with the style's, or with Transparent when the style has
		/// no brush.
		/// </summary>
		protected internal virtual bool ShouldSerializeBorderColor()
		{
            if (IsAppearanceCloned)
            {
                UIBrush b = this.StyleBackground;
                return this.m_baseAppearance.Background.BorderColor != (b != null ? b.BorderColor : Color.Transparent);
            }
            return false;
		}

        /// <summary>
        /// Passed through to the normal brush only on change; BorderThickness reads its internal
        /// flag.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore]
        public bool DoNotScaleBorders
        {
            get
            {
                return m_baseAppearance.Background.DoNotScaleBorders;
            }
            set
            {
                if (m_baseAppearance.Background.DoNotScaleBorders != value)
                {
					NormalBackground.DoNotScaleBorders = value;
                }
            }
        }



        /// <summary>
        /// Effective radius used by drawing and clip tests: zero when the stored radius is not
        /// positive or no corner is rounded.
        /// </summary>
        internal int GetCornerRoundRadius
        {
            get 
            {
                if (m_roundedCornerRadius <= 0 || m_roundedCornerStyles == RoundedCornerStyles.None)
                    return 0;
                return m_roundedCornerRadius;
            }
        }

        /// <summary>
        /// The setter casts to short, gives subclasses a chance to adjust padding through
        /// OnRoundedCornerRadiusChanged, and repaints.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore]
        public int RoundedCornerRadius
        {
            get { return m_roundedCornerRadius; }
            set
            {
                if (m_roundedCornerRadius != value)
                {
                    ResetActualDrawObjects(DrawObjects.Flags.BkgndChanged);
					m_roundedCornerRadius = (short)value;
                    OnRoundedCornerRadiusChanged(ref m_padding);
                    Invalidate();
                }
            }
        }
        /// <summary>
        /// Compares with the style's radius scaled for DPI, or with 0 when there is no style;
        /// shared appearances are not saved.
        /// </summary>
        protected internal virtual bool ShouldSerializeRoundedCornerRadius()
        {
            if (IsAppearanceCloned)
            {
                int a = this.Style != null ? this.Style.m_roundedCornerRadius : 0;
                return this.RoundedCornerRadius != Constants.DPIScaleX(a);
            }
            return false;
        }
        /// <summary>
        /// Hook with padding passed by reference so an override can change the element's padding to
        /// make room for the corners; the base does nothing.
        /// </summary>
        protected virtual void OnRoundedCornerRadiusChanged(ref Thickness padding)
        {
        }

        /// <summary>
        /// Changing the style set marks the background stale and repaints; GetCornerRoundRadius
        /// treats None as no rounding.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore]
        public RoundedCornerStyles RoundedCornerStyles
        {
            get { return m_roundedCornerStyles; }
            set
            {
                if (m_roundedCornerStyles != value)
                {
                    ResetActualDrawObjects(DrawObjects.Flags.BkgndChanged);
                    m_roundedCornerStyles = value;
                    Invalidate();
                }
            }
        }
        /// <summary>
        /// All is the default written neither to the designer nor by OnWriteXml.
        /// </summary>
        protected virtual bool ShouldSerializeRoundedCornerStyles()
        {
            return this.RoundedCornerStyles != RoundedCornerStyles.All;
        }
        public virtual void ResetRoundedCornerStyles()
        {
            RoundedCornerStyles = RoundedCornerStyles.All;
        }

        /// <summary>
        /// Gives back the brush for one state, creating what is missing. If the appearance is still
        /// shared it is cloned first, and the state appearance is looked up again in the clone
        /// because the one passed in belongs to the shared copy. A null state appearance is also
        /// resolved through ValidAppearance. A missing brush is created, stored and subscribed to
        /// OnBackgroundChanged, with the HasPropertyChangedEvent check preventing a second
        /// subscription.
        /// </summary>
        internal UIBrush GetClonedBackground(UIAppearance a, ElementState state)
        {
			if((m_privateFlags & ElementInternalFlags.AppearanceCloned) == 0)
			{
				CloneElementStyle(m_baseAppearance);
				a = m_baseAppearance.ValidAppearance(state);
			}
			else if(a == null)
				a = m_baseAppearance.ValidAppearance(state);

			if(a.m_brush != null)
				return a.m_brush;

            UIBrush b = new Renvaren.UIElements.UIBrush(-1);
			a.m_brush = b;
			ResetActualDrawObjects(DrawObjects.Flags.DrawChanged);
			if(!b.HasPropertyChangedEvent)
				b.PropertyChanged += new Renvaren.UIElements.UIBrushEventHandler(OnBackgroundChanged);
			return b;
        }

		/// <summary>
		/// Installs a brush for a state on a private appearance. The previous brush is unsubscribed
		/// and disposed, so the element takes ownership of the new brush, which is subscribed
		/// unless it already has a handler.
		/// </summary>
		internal void SetClonedBackground(ElementState state, UIBrush brush)
		{
			CloneElementStyle(m_baseAppearance);
			UIAppearance a = m_baseAppearance.ValidAppearance(state);
			if(a.m_brush != null)
			{
                if (a.m_brush.HasPropertyChangedEvent)
                    a.m_brush.PropertyChanged -= new UIBrushEventHandler(OnBackgroundChanged);
                a.m_brush.Dispose();
			}
			if(!brush.HasPropertyChangedEvent)
				brush.PropertyChanged += new Renvaren.UIElements.UIBrushEventHandler(OnBackgroundChanged);
			a.m_brush = brush;
			ResetActualDrawObjects(DrawObjects.Flags.DrawChanged);
		}

		/// <summary>
		/// CloneElementStyle already marks the drawing cache stale when it clones, so the explicit
		/// reset is needed only when no clone was made.
		/// </summary>
		public void SetTransparentBackground()
		{
			if(!CloneElementStyle(m_baseAppearance))
				ResetActualDrawObjects(DrawObjects.Flags.DrawChanged);
			m_baseAppearance.SetTransparent();
		}

        /// <summary>
        /// Mutable brush for the disabled state; first access clones a shared appearance.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        [System.Xml.Serialization.XmlIgnore]
        public UIBrush DisabledBackground
        {
            get
            {
                return GetClonedBackground(m_baseAppearance.Disabled, ElementState.Disabled);
            }
        }

		/// <summary>
		/// The appearance decides whether the disabled brush is saved.
		/// </summary>
		protected virtual bool ShouldSerializeDisabledBackground()
		{
			return m_baseAppearance.ShouldSerializeBrush(ElementState.Disabled);
		}

		public virtual void ResetDisabledBackground()
		{
			ResetBackground(ElementState.Disabled);
		}

        /// <summary>
        /// Mutable brush for the focused state; OnGotFocus and OnLostFocus repaint only when this
        /// state has a brush.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        [System.Xml.Serialization.XmlIgnore]
        public UIBrush FocusedBackground
        {
            get
            {
                return GetClonedBackground(m_baseAppearance.Focused, ElementState.Focused);
            }
        }

		/// <summary>
		/// The appearance decides whether the focused brush is saved.
		/// </summary>
		protected virtual bool ShouldSerializeFocusedBackground()
		{
			return m_baseAppearance.ShouldSerializeBrush(ElementState.Focused);
		}

		public virtual void ResetFocusedBackground()
		{
			ResetBackground(ElementState.Focused);
		}
		
		#endregion

        /// <summary>
        /// Raised after OnPaint with the absolute content rectangle; handlers run outside the
        /// content clip, which has been restored by then.
        /// </summary>
        public event UIPaintEventHandler Paint
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add { m_paint += value; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove { m_paint -= value; }
		}

        /// <summary>
        /// Base version draws nothing; rect is the content rectangle in the coordinates of
        /// e.Graphics.
        /// </summary>
        protected virtual void OnPaint(UIPaintEventArgs e, Rectangle rect)
        {
        }

        /// <summary>
        /// Any brush change marks the appearance Custom, except on desktop platforms where a
        /// gradient change leaves it alone unless the brush is a gradient brush. A border thickness
        /// change alters the content rectangle, so padding hooks, auto-size and bounds are
        /// refreshed and layout is raised; any other property only repaints.
        /// </summary>
        protected virtual void OnBackgroundChanged(object sender, UIBrushEventArgs e)
        {
			if(!WinCEPlatform)
			{
				if(e.Property != BrushProperty.Gradiend || UIBrush.IsGradientBrush((UIBrush)sender))
					m_baseAppearance.AppearanceStyle = AppearanceStyle.Custom;
			}
			else
				m_baseAppearance.AppearanceStyle = AppearanceStyle.Custom;

			ResetActualDrawObjects(DrawObjects.Flags.BkgndChanged);
			if((e.Property & BrushProperty.BorderThickness) == BrushProperty.BorderThickness)
			{
				OnRoundedCornerRadiusChanged(ref m_padding);
				ResetAutoSizeValue();
				m_privateFlags |= (ElementInternalFlags.LayoutUpdated | ElementInternalFlags.RearrangePanel | ElementInternalFlags.RecalculateBounds);
                OnLayoutChanged(EventArgs.Empty);
            }
			else
				Invalidate();
        }

		/// <summary>
		/// r is in element coordinates; the event receives it unchanged while the host is
		/// invalidated in container coordinates. When painting is not possible, a template with
		/// subscribers and no host still raises Invalidated so its owner can repaint it; otherwise
		/// OnNotInvalidated runs. Returns true only when the host was invalidated.
		/// </summary>
		public bool Invalidate(Rectangle r)
		{
            if (CanInvalidate)
            {
                UIInvalidateEventArgs e = new UIInvalidateEventArgs(r);

                r = ElementToContainer(r);
                InvalidateControl(r);
                OnInvalidated(e);
				return true;
            }
            else
            {
                if (m_invalidated != null && m_control == null && IsTemplate)
                    OnInvalidated(new UIInvalidateEventArgs(r));
                else
                    OnNotInvalidated();
            }
			return false;
		}

		/// <summary>
		/// Invalidates the whole element: the event carries (0,0,Width,Height) and the host gets
		/// the element's container rectangle.
		/// </summary>
		public bool Invalidate()
		{
            if (CanInvalidate)
            {
                Rectangle r = new Rectangle(0, 0, this.Width, this.Height);
                UIInvalidateEventArgs e = new UIInvalidateEventArgs(r);

                r = ElementToContainer();

                InvalidateControl(r);
                OnInvalidated(e);
				return true;
            }
            else
            {
                if (m_invalidated != null && m_control == null && IsTemplate)
                    OnInvalidated(new UIInvalidateEventArgs(new Rectangle(0, 0, this.Width, this.Height)));
                else
                    OnNotInvalidated();
            }
			return false;
		}

		/// <summary>
		/// Same as Invalidate(Rectangle) but r is relative to the content area, which is offset by
		/// border and padding.
		/// </summary>
		public bool InvalidateContent(Rectangle r)
		{
            if (CanInvalidate)
            {
                UIInvalidateEventArgs e = new UIInvalidateEventArgs(r);

                r = ContentToContainer(r);
                InvalidateControl(r);
                OnInvalidated(e);
				return true;
            }
            else
            {
                if (m_invalidated != null && m_control == null && IsTemplate)
                    OnInvalidated(new UIInvalidateEventArgs(r));
                else
                    OnNotInvalidated();
            }
			return false;
		}

		/// <summary>
		/// Invalidates the content area; the event carries ContentRectangle in element coordinates.
		/// </summary>
		public bool InvalidateContent()
		{
			if(CanInvalidate)
			{
				UIInvalidateEventArgs e = new UIInvalidateEventArgs(ContentRectangle);
                Rectangle r = ContentToContainer();

				InvalidateControl(r);
                OnInvalidated(e);
				return true;
			}
            else
            {
                if (m_invalidated != null && m_control == null && IsTemplate)
                    OnInvalidated(new UIInvalidateEventArgs(ContentRectangle));
                else
                    OnNotInvalidated();
            }
			return false;
		}
		
		/// <summary>
		/// Rectangles lying entirely left of or above the host's origin are skipped, and template
		/// elements invalidate the host only when CanInvalidateTemplate is set.
		/// </summary>
		private void InvalidateControl(Rectangle r)
		{
			if(m_control != null)
			{
				if (r.Right > 0 && r.Bottom > 0 && 
                    ((m_privateFlags & ElementInternalFlags.Template) == 0 || (m_privateFlags & ElementInternalFlags.CanInvalidateTemplate) != 0))
					m_control.Invalidate(r);
			}
		}

        /// <summary>
        /// Hook for elements that must react when a repaint request was dropped; the base does
        /// nothing.
        /// </summary>
        internal virtual void OnNotInvalidated()
        {
        }

		/// <summary>
		/// Makes the host paint pending invalid regions now; does nothing without a host.
		/// </summary>
		public void Update()
		{
			if(m_control != null)
			{
				m_control.Update();
			}
		}

		/// <summary>
		/// Update runs only when Invalidate reached the host, so an element that cannot paint
		/// causes no host update.
		/// </summary>
		public virtual void Refresh()
		{
			if(Invalidate())
				Update();
		}

		/// <summary>
		/// Returns only the Graphics of a UIGraphics created for this element; CreateGraphicsEx
		/// returns the wrapper itself.
		/// </summary>
		[Obsolete("Use CreateGraphicsEx instead.")]
		public Graphics CreateGraphics()
		{
            UIGraphics g = UIGraphics.FromElement(this);
            return g.Graphics;
		}

		public UIGraphics CreateGraphicsEx()
		{
			return UIGraphics.FromElement(this);
		}

		public event UIInvalidateEventHandler Invalidated
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add { m_invalidated += value; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove { m_invalidated -= value; }
		}

		/// <summary>
		/// Raised only after a successful host invalidation, or for template elements without a
		/// host.
		/// </summary>
		protected virtual void OnInvalidated(UIInvalidateEventArgs e)
		{
			if(m_invalidated != null)
				m_invalidated(this, e);
		}

        /// <summary>
        /// newRect is in parent coordinates; subtracting the current location makes it
        /// element-relative so the union covers both old and new areas. Example: at (10,10) size
        /// 50x20 moving to (30,10), newRect becomes (20,0,50,20) and the union (0,0,70,20) is
        /// repainted.
        /// </summary>
        private bool InvalidateChange(Rectangle newRect)
        {
            Size s = this.Size;
            Point p = this.Location;
            Rectangle oldRect = new Rectangle(0, 0, s.Width, s.Height);

            newRect = new Rectangle(newRect.X - p.X, newRect.Y - p.Y, newRect.Width, newRect.Height);
            return Invalidate(Rectangle.Union(oldRect, newRect));
        }

        public event EventHandler LayoutChanged
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add { m_layoutChanged += value; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove { m_layoutChanged -= value; }
        }
		/// <summary>
		/// A pending layout update triggers UpdateLayout, which repaints. When the parent panel
		/// rearranges on child changes, the parent is flagged and rearranged at once if this
		/// element can currently paint, before the public event is raised.
		/// </summary>
		protected virtual void OnLayoutChanged(EventArgs e)
		{
			if ((m_privateFlags & ElementInternalFlags.LayoutUpdated) != 0)
			{
				UpdateLayout();
			}
			if (m_control != null && m_parent != null && m_parent is UIPanel &&
				m_parent.HasFlags(ElementInternalFlags.RearrangeOnChildLayoutChanged))
			{
				m_parent.m_privateFlags |= (ElementInternalFlags.LayoutUpdated | ElementInternalFlags.RearrangePanel);
                if (this.CanInvalidate)
                    ((UIPanel)m_parent).RearrangeElements();
			}
			if (m_layoutChanged != null)
				m_layoutChanged(this, e);
		}

        #region DrawElement

        /// <summary>
        /// Asks the drawing cache whether r overlaps the rounded corners of an element of the
        /// current size.
        /// </summary>
        internal bool RectContainRoundedCorners(Rectangle r)
        {
            return ActualDrawObjects.RectContainRoundedCorners(this.Size, r);
        }

        /// <summary>
        /// For a visible element, tests whether the clip fits inside its bounds shifted by location
        /// and shrunk by the corner offset, so drawing can skip rounded-corner work. On success
        /// location is replaced by the shrunk rectangle's origin offset again by the corner value;
        /// on failure location is untouched.
        /// </summary>
        internal bool ContainClip(ref Rectangle clip, ref Point location)
        {
            if ((m_privateFlags & ElementInternalFlags.HiddenMask) == 0)
            {
                Rectangle inner = Bounds;
                inner.Offset(location.X, location.Y);
                int corner;

                if ((corner = GetCornerRoundRadius) > 0)
                    if ((corner = DrawObjects.CornerRoundOffset(corner, BorderOffset)) > 0)
                        inner.Inflate(-corner, -corner);

                if (inner.Contains(clip))
                {
                    location = inner.Location;
                    location.Offset(corner, corner);
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Paints the parent's back color where this container panel's own fill does not cover the
        /// host. With a transparent fill it floods the clip with the parent color when that color
        /// is not fully transparent, and returns false. With rounded corners it fills only the
        /// corner squares the clip touches and returns true; otherwise false.
        /// </summary>
        private bool FillRoundedOrAlphaControlBkgnd(UIPaintEventArgs e)
        {
            if (ActualDrawObjects.HasTransparentFill)
            {
                Color parentColor = ElementContainer.ParentBackColor;
                if (parentColor.A > 0) // parent has backcolor
                    using (Brush b = new SolidBrush(parentColor))
                        e.Graphics.FillRectangle(b, e.Clip.Rectangle);
            }
            else
            {
                // Example: size 100x40 and radius 8 with a corner offset of 6: inner is
                // (6,6,88,28); a clip starting at (0,0) touches the top-left, so the square
                // (0,0,8,8) is filled with the parent color.
                int corner;
                if ((corner = GetCornerRoundRadius) > 0)
                {
                    int border;

                    Rectangle both = new Rectangle(0, 0, this.Size.Width, this.Size.Height);
                    Rectangle clip = e.Clip.Rectangle;
                    Rectangle inner;
                    // Zero-initialised; a Right of 0 marks a corner the clip does not touch.
                    Rectangle[] clipLeft = new Rectangle[4];

                    // compute borders of rounded rectangle - keep in sync with CreateRoundedPath() !!!!

                    border = DrawObjects.CornerRoundOffset(corner, BorderOffset);
                    inner = both;
                    inner.Inflate(-border, -border);

                    // top

                    if (clip.Top < inner.Top)
                    {
                        if (clip.Left < inner.Left)
                            clipLeft[0] = new Rectangle(both.Left, both.Top, corner, corner);
                        if (clip.Right > inner.Right)
                            clipLeft[1] = new Rectangle(both.Right - corner, both.Top, corner, corner);
                    }

                    // bottom

                    if (clip.Bottom > inner.Bottom)
                    {
                        if (clip.Left < inner.Left)
                            clipLeft[2] = new Rectangle(both.Left, both.Bottom - corner, corner, corner);
                        if (clip.Right > inner.Right)
                            clipLeft[3] = new Rectangle(both.Right - corner, both.Bottom - corner, corner, corner);
                    }
                    // The brush is created only when at least one corner needs filling and is
                    // disposed after the loop.
                    Brush parentBkgrnd = null;
                    for (int i = 0; i < 4; i++)
                        if (clipLeft[i].Right != 0)
                        {
                            if (parentBkgrnd == null)
                                parentBkgrnd = new SolidBrush(this.ElementContainer.ParentBackColor);
                            e.Graphics.FillRectangle(parentBkgrnd, clipLeft[i]);
                        }
                    if (parentBkgrnd != null)
                        parentBkgrnd.Dispose();
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// DrawObjects.Flags.Empty drops the whole cache; any other value is OR-ed in so several
        /// changes accumulate until the next rebuild.
        /// </summary>
        internal void ResetActualDrawObjects(DrawObjects.Flags flags)
        {
            if(flags == DrawObjects.Flags.Empty)
                m_actualDrawObjects.Empty();
            else
                m_actualDrawObjects.m_flags |= flags;
        }

        /// <summary>
        /// Hook for panels to pass a cache reset on to children; the base has none.
        /// </summary>
        internal virtual void ResetChildrenDrawObject(DrawObjects.Flags flags)
        {
        }

        /// <summary>
        /// Rebuilds the cache for the current state only when Brush or Text bits are pending, so
        /// repeated reads are cheap.
        /// </summary>
        internal DrawObjects ActualDrawObjects
        {
            get
            {
                if ((m_actualDrawObjects.m_flags & (DrawObjects.Flags.Brush | DrawObjects.Flags.Text)) != 0)
                {
                    m_actualDrawObjects.Initialize(this);
                }
                return m_actualDrawObjects;
            }
        }

        /// <summary>
        /// Rebuilds the cache for an explicitly given state instead of the one State computes.
        /// </summary>
        internal DrawObjects CreateActualDrawObjects(ElementState style)
        {
            m_actualDrawObjects.Initialize(this, style);
            return m_actualDrawObjects;
        }

        /// <summary>
        /// Priority order: passive template is always Normal, then disabled (own or inherited),
        /// then pressed, then focused, which needs a host; anything else is Normal.
        /// </summary>
        internal ElementState State
        {
            get
            {
                if ((m_privateFlags & ElementInternalFlags.PasiveTemplate) != 0)
                    return ElementState.Normal;

                if ((m_privateFlags & ElementInternalFlags.DisabledMask) != 0)
                    return ElementState.Disabled;

                if ((m_privateFlags & ElementInternalFlags.Pressed) != 0)
                    return ElementState.Pressed;
                
                else if (m_control != null && this.Focused)
                    return ElementState.Focused;
                
                return ElementState.Normal;
            }
        }

        /// <summary>
        /// Draws a template child at a fixed rectangle inside this element. It copies this
        /// element's Enabled value, pins the child's layout to the rectangle, and turns the
        /// relative position into an absolute one; parentDrawPos is a copy, so the caller's point
        /// is unchanged.
        /// </summary>
        protected void DrawFixedTemplate(UIPaintEventArgs e, UIElement element, Rectangle elementRect, Point parentDrawPos)
        {
            element.Enabled = this.Enabled;
            element.SetFixedBounds(elementRect);

            Point p = element.Bounds.Location;
            parentDrawPos.Offset(p);// recalculate to absolute position

            // we need to recalculate state each time absolute position is calculated
            element.ActualDrawObjects.Initialize(element, element.State);
            element.DrawElement(e, parentDrawPos);
        }
        /// <summary>
        /// Like DrawFixedTemplate, but the child's own layout places it within parentArea through
        /// SetBounds.
        /// </summary>
        protected void DrawTemplate(UIPaintEventArgs e, UIElement element, Rectangle parentArea, Point parentDrawPos)
        {
            element.SetBounds(parentArea);
            Point p = element.Bounds.Location;
            parentDrawPos.Offset(p);// recalculate to absolute position
            element.Enabled = this.Enabled;
            // we need to recalculate state each time absolute position is calculated
            element.ActualDrawObjects.Initialize(element, element.State);
            element.DrawElement(e, parentDrawPos);
        }

        /// <summary>
        /// SetPosition places the element inside an area of the given size and offsets it by
        /// areaLocation, the element is drawn there, and the offset is removed again so m_Bounds
        /// stays relative to the area afterwards.
        /// </summary>
        internal void DrawElement(UIPaintEventArgs e, Point areaLocation, Size areaSize)
        {
            SetPosition(areaLocation, areaSize);
            DrawElement(e, m_Bounds.Location);
            m_Bounds.X -= areaLocation.X;
            m_Bounds.Y -= areaLocation.Y;
        }

        /// <summary>
        /// Paints the element at absolute position pos in a fixed order: pending layout, optional
        /// background save, parent color under corners for container panels, background fill under
        /// an optional rounded clip, content under an optional content clip, Paint handlers, and
        /// the border last. The relative location is restored at the end.
        /// </summary>
        internal virtual void DrawElement(UIPaintEventArgs e, Point pos)
        {
            #region DrawElement
            // Runs the pending layout update before any size is read for drawing.
            if ((m_privateFlags & ElementInternalFlags.LayoutUpdated) != 0)
            {
				m_privateFlags &= ~ElementInternalFlags.LayoutUpdated;
				DoLayoutUpdate();
            }

            // Reading Bounds here also performs any pending bounds recalculation before the
            // location is overwritten with pos.
            Point oldLocation = this.Bounds.Location;
            Graphics g = e.Graphics;
            UIClip oldClip = e.Clip;
            UIClip newClip = UIClip.Empty;
            bool panel = IsContainersPanel;
            bool bClipRounded = (m_privateFlags & ElementInternalFlags.ClipRoundedBounds) != 0;

            // While AbsoluteBounds is set, coordinate conversions stop at this element because its
            // location is already absolute.
            SetFlags(ElementInternalFlags.AbsoluteBounds, true);

            // The background is copied before anything of this element is painted; when saving is
            // no longer requested, an earlier copy is released.
            if ((m_privateFlags & ElementInternalFlags.SaveBackground) != 0)
                SaveBackground(e, pos);
            else if (_SavedBackground != null)
            {
                _SavedBackground.Dispose();
                _SavedBackground = null;
            }

            m_Bounds.Location = pos; // abs position 
            // ContentRectangle is relative to the element's origin, so it is offset by pos to
            // match the absolute drawing coordinates.
            Rectangle innerRect = ContentRectangle;
            innerRect.Offset(pos);

            if (panel) // draw parent bkgnd
                FillRoundedOrAlphaControlBkgnd(e);

            ActualDrawObjects.StartDraw(e, this);

            // Decides whether content must be clipped to the rounded outline: only when the corner
            // offset reaches into the content area. Example: bounds at (0,0), corner offset 6,
            // border 1 and padding 2 put content at 3 from each edge; 0 + 6 > 3, so rounded
            // clipping is switched on.
            if (!bClipRounded)
                if (m_roundedCornerRadius > 0)
                {
                    int corner = m_actualDrawObjects.CornerRoundOffset();
                    if (corner > 0)
                        if (m_Bounds.Left + corner > innerRect.Left
                            || m_Bounds.Top + corner > innerRect.Top
                            || m_Bounds.Right - corner < innerRect.Right
                            || m_Bounds.Bottom - corner < innerRect.Bottom)
                            bClipRounded = true;

                }
            if (bClipRounded)
                m_actualDrawObjects.m_flags |= DrawObjects.Flags.HasRoundClip;

            // Computes the clip for this element; it is applied before the background only when
            // rounded areas must be masked or the border is drawn outside, otherwise the existing
            // clip is kept.
            newClip = m_actualDrawObjects.SetClip(e, m_Bounds, bClipRounded);

            if (newClip.Region != null)
                if (m_actualDrawObjects.NeedClipRoundedArea || m_actualDrawObjects.ExternBorderDraw)
                    e.SetClip(newClip);

            OnPaintBackground(e, Point.Empty);

            // When content clipping is on, an existing clip is narrowed to the content rectangle;
            // without one, a new clip is created only if the current clip extends beyond the
            // content.
            if (ClipContentArea)
            {
                if (newClip.Region != null)
                {
                    newClip.IntersectClip(e.Graphics, innerRect);
                }
                else
                {
                    Rectangle r = e.Clip.Rectangle;
                    if (r.Left < innerRect.Left || r.Top < innerRect.Top
                        || r.Right > innerRect.Right || r.Bottom > innerRect.Bottom)
                        newClip = new UIClip(e, innerRect);
                }
            }

			// Content is painted under the new clip, the old clip is restored, the region is
			// disposed, and the rounded-clip counter on the event arguments is decremented if this
			// element added to it.
			if(newClip.Region != null)
			{
                e.SetClip(newClip);
				OnPaint(e, innerRect);
				e.SetClip(oldClip);
                newClip.Region.Dispose();
                if (m_actualDrawObjects.HasRoundClip)
                    e.RoundClipCounter--;
			}
			else
				OnPaint(e, innerRect);


            // Paint handlers run after the clip was restored, so they are not limited to the
            // content area.
            if (m_paint != null)
                m_paint(this, e, innerRect);

            // The border is drawn after the content so content cannot cover it.
            m_actualDrawObjects.DrawBorder(e, m_Bounds);

            m_Bounds.Location = oldLocation;
            SetFlags(ElementInternalFlags.AbsoluteBounds, false);
            #endregion
        }


        /// <summary>
        /// Fills the element rectangle, absolute at this point, only when the drawing cache has a
        /// fill; p is passed through to the cache.
        /// </summary>
        protected internal virtual void OnPaintBackground(UIPaintEventArgs e, Point p)
        {
            if (m_actualDrawObjects.HasFill)
                m_actualDrawObjects.FillRectangle(e, m_Bounds, p, true);
        }

        /// <summary>
        /// Of the listed bits only StyleInitialized may be set: hidden, redraw-suspended, hidden by
        /// a panel or parent, style being applied or scrolling all block painting. A host must also
        /// exist and accept invalidation.
        /// </summary>
        internal bool CanInvalidate
        {
            get
            {
                if ((m_privateFlags & (ElementInternalFlags.Hidden | ElementInternalFlags.RedrawSuspended
                    | ElementInternalFlags.HideInPanel | ElementInternalFlags.StyleInitialized
					| ElementInternalFlags.StyleApplying | ElementInternalFlags.IsScrolling
					| ElementInternalFlags.ParentHidden)) 
					!= ElementInternalFlags.StyleInitialized)
                    return false;
                return (m_control != null && m_control.CanInvalidate);
            }
        }

        /// <summary>
        /// Copies the area at the element's Bounds from the target graphics into a 16-bit bitmap.
        /// The bitmap is created on first use, replaced only when the element grows beyond it, and
        /// not created for an empty size; pos is not used here.
        /// </summary>
        internal virtual void SaveBackground(UIPaintEventArgs e, Point pos)
        {
            Rectangle bounds = this.Bounds;
            Size s = bounds.Size;

            if (_SavedBackground == null)
            {
                if (s.Width > 0 && s.Height > 0)
                    _SavedBackground = new VirtualBitmap(s.Width, s.Height, PixelFormat.Format16bppRgb565);
            }
            else if (s.Width > _SavedBackground.Width || s.Height > _SavedBackground.Height)
            {
                _SavedBackground.Dispose();
                _SavedBackground = new VirtualBitmap(s.Width, s.Height, PixelFormat.Format16bppRgb565);
            }
            if (_SavedBackground != null)
                _SavedBackground.BlitFrom(e.Graphics, bounds, 0, 0);
        }

        /// <summary>
        /// Draws back the part of the saved pixels that overlaps the current clip, mapping the
        /// overlap to bitmap coordinates by subtracting the bounds origin. Returns false when
        /// nothing is saved or nothing overlaps.
        /// </summary>
        internal virtual bool RestoreBackground(UIPaintEventArgs e, Point pos)
        {
            if (_SavedBackground != null)
            {
                Rectangle bounds = this.Bounds;
                Rectangle r = Rectangle.Intersect(bounds, e.Clip.Rectangle);
                if (!r.IsEmpty)
                {
                    GraphicsEx.DrawImageEx(e.Graphics, _SavedBackground, r.X, r.Y,
                        new Rectangle(r.X - bounds.X, r.Y - bounds.Y, r.Width, r.Height));
                    return true;
                }
            }
            return false;
        }

        #endregion

        #region Layout

        /// <summary>
        /// Once found, the host from the parent chain is kept in m_control; SetContainer and
        /// OnRegisterAsTemplate replace it.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public Renvaren.UIElements.Controls.UIElementControl ElementContainer
		{
			get
			{
				if(m_control == null && m_parent != null)
					m_control = m_parent.ElementContainer;
				return m_control;
			}
		}

		/// <summary>
		/// The setter does not assign m_parent; it removes the element from a current panel's
		/// children and adds it to the new panel's children. Setting a non-panel value only
		/// detaches, and setting the same panel moves the element to the end of the list.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public UIControl Parent
		{
			get { return m_parent; }
			set
			{
                if(m_parent is UIPanel)
                    ((UIPanel)m_parent).Children.Remove(this);
                if (value is UIPanel)
                    ((UIPanel)value).Children.Add(this);
			}
		}

        /// <summary>
        /// While set, CanInvalidate reports false, so repaint requests are dropped.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public bool SuspendedRedraw
        {
            get { return (m_privateFlags & ElementInternalFlags.RedrawSuspended) == ElementInternalFlags.RedrawSuspended; }
            set { SetFlags(ElementInternalFlags.RedrawSuspended, value); }
        }




        /// <summary>
        /// Any hidden bit makes the element invisible. A non-template root element also checks its
        /// host control and every Windows Forms ancestor, so it reports invisible when any of them
        /// is hidden.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore]
        public bool Visible
        {
            get
            {
                if ((m_privateFlags & ElementInternalFlags.HiddenMask) != 0)
                    return false;

                if ((m_privateFlags & ElementInternalFlags.Template) != ElementInternalFlags.Template && m_parent == null && m_control != null)
                    for (Control ctrl = m_control; ctrl != null; ctrl = ctrl.Parent)
                        if (!ctrl.Visible)
                            return false;
                return true; // visible
            }
            set
            {
                // HasFlags(Hidden) equal to value means the requested state differs from the
                // current one; equal requests do nothing.
                if (HasFlags(ElementInternalFlags.Hidden) == value) // nedeed state change
                {
                    // Templates only toggle the bit and notify; they are painted by their owner.
                    if (IsTemplate)
                    {
                        SetFlags(ElementInternalFlags.Hidden, !value);
                        OnVisibleChanged(EventArgs.Empty);
                        return;
                    }

                    // When showing, the bit is cleared first because Invalidate does nothing while
                    // the element is hidden.
                    if (value)
                    {
						SetFlags(ElementInternalFlags.Hidden, !value);
                        OnVisibleChanged(EventArgs.Empty);
                        Invalidate(); // element now visible -> invalidate
                    }
                    else
                    {
                        // When hiding, Invalidate runs first while painting is still allowed, so
                        // the area the element covered is repainted.
                        Invalidate(); // invalidate is needed after State has been changed - status is used for painting
						SetFlags(ElementInternalFlags.Hidden, !value);
                        OnVisibleChanged(EventArgs.Empty);
                        // elemnet is not visible -> this is not automatically set up
                    }
                }
            }
        }

        public event EventHandler VisibleChanged
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add { m_visibleChanged += value; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove { m_visibleChanged -= value; }
        }

        /// <summary>
        /// Hiding releases the saved background. Showing drops cached drawing objects for this
        /// element and its children so they are rebuilt for the current state, and runs any pending
        /// layout update before handlers are notified.
        /// </summary>
        protected internal virtual void OnVisibleChanged(EventArgs e)
        {
            // update this element
            if ((m_privateFlags & ElementInternalFlags.HiddenMask) != 0)
            {
                if (_SavedBackground != null)
                {
                    _SavedBackground.Dispose();
                    _SavedBackground = null;
                }
            }
            else
            {
                m_actualDrawObjects.Empty();
                ResetChildrenDrawObject(DrawObjects.Flags.Empty);

                if ((m_privateFlags & ElementInternalFlags.LayoutUpdated) != 0)
                {
                    m_privateFlags &= ~ElementInternalFlags.LayoutUpdated;
                    DoLayoutUpdate();
                }
            }

            // raise event
            if (m_visibleChanged != null)
                m_visibleChanged(this, e);
        }

        /// <summary>
        /// True when no hidden bit is set; unlike Visible it does not check host controls.
        /// </summary>
        internal bool ElementIsVisible
        {
            get { return (m_privateFlags & ElementInternalFlags.HiddenMask) == 0; }
        }
        /// <summary>
        /// The getter reflects every bit in DisabledMask, while the setter changes only this
        /// element's Disabled bit. Templates take the new bit without notifications or repaint.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore]
        public bool Enabled
        {
            get { return (m_privateFlags & ElementInternalFlags.DisabledMask) == 0; }
            set
            {
                if (SetFlags(ElementInternalFlags.Disabled, !value) && !IsTemplate)
                {
                    ResetActualDrawObjects(DrawObjects.Flags.DrawChanged);
                    OnEnabledChanged();
                    Invalidate();
                }
            }
        }

        /// <summary>
        /// A disabled element must not keep focus: it first tries to move focus to the next
        /// element, and if it is still focused and hosted, focus is cleared.
        /// </summary>
        protected internal virtual void OnEnabledChanged()
        {
            if (Focused)
            {
                this.SelectNextControl(true);
				if(Focused && m_control != null)
					m_control.SetFocusedElement(null);
            }
        }

        /// <summary>
        /// Free user data, not interpreted by the element.
        /// </summary>
        public object Tag
        {
            get
            {
                return m_tag;
            }
            set
            {
                m_tag = value;
            }
        }
        protected virtual bool ShouldSerializeTag()
        {
            return Tag != null;
        }
        public virtual void ResetTag()
        {
            Tag = null;
        }

        /// <summary>
        /// Moves the element to the last position in its panel's children; elements without a panel
        /// parent are left as they are.
        /// </summary>
        public void BringToFront()
        {
            if(this.m_parent != null && this.m_parent is UIPanel)
            {
                UIPanel panel = (UIPanel)m_parent;
                if(panel.HasChildren)
                    panel.Children.BringToFront(this);
            }
        }

        /// <summary>
        /// Moves the element to position 0 in its panel's children.
        /// </summary>
        public void SendToBack()
        {
            if(this.m_parent != null && this.m_parent is UIPanel)
            {
                UIPanel panel = (UIPanel)m_parent;
                if(panel.HasChildren)
                    panel.Children.SendToBack(this);
            }
        }

        /// <summary>
        /// Shown by HandleContextMenu on a right click or a recognised tap-and-hold gesture.
        /// </summary>
        public virtual System.Windows.Forms.ContextMenu ContextMenu
        {
            get { return m_contextMenu; }
            set { m_contextMenu = value; }
        }
        protected virtual bool ShouldSerializeContextMenu()
        {
            return ContextMenu != null;
        }
        public virtual void ResetContextMenu()
        {
            ContextMenu = null;
        }

        /// <summary>
        /// Converts the mouse point to host coordinates and shows the menu when the right button is
        /// pressed or the native gesture check on the host window succeeds. ContextMenuPopup
        /// handlers can cancel. Returns true only when the menu was shown, which makes
        /// ProcessMouseDown skip the MouseDown event.
        /// </summary>
        internal bool HandleContextMenu(UIMouseEventArgs e)
        {
            if (this.ElementContainer != null && ContextMenu != null)
            {
                Point p = e.Convert(e.Location, CoordinateSystem.Container);

                if (e.Button == MouseButtons.Right
                    || NativeMethods.RecognizeGesture(ElementContainer.Handle, p.X, p.Y))
                {
                    UIContextMenuPopupEventArgs pe = new UIContextMenuPopupEventArgs(e.Location);
                    OnContextMenuPopup(pe);
                    if (!pe.Cancel)
                    {
                        ContextMenu.Show(ElementContainer, p);
                        return true;
                    }
                }
            }
            return false;
        }

        public event UIContextMenuPopupEventHandler ContextMenuPopup
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add { m_contextMenuPopup += value; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove { m_contextMenuPopup -= value; }
        }
        /// <summary>
        /// Raised before the menu is shown; setting Cancel suppresses it.
        /// </summary>
        protected virtual void OnContextMenuPopup(UIContextMenuPopupEventArgs e)
        {
            if (m_contextMenuPopup != null)
                m_contextMenuPopup(this, e);
        }

        /// <summary>
        /// False when there is no host, because there is then no window thread to marshal to.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public bool InvokeRequired
        {
            get
            {
                return ElementContainer != null && ElementContainer.InvokeRequired;
            }
        }

        /// <summary>
        /// Without a host the delegate's Invoke method is called by reflection on the current
        /// thread; null arguments mean this works only for delegates without parameters, and
        /// reflection wraps exceptions thrown by the delegate in TargetInvocationException.
        /// </summary>
        public object Invoke(Delegate method)
        {   // if no container exist than simulate synchronous environment
            if (this.ElementContainer != null)
                return ElementContainer.Invoke(method);
            else
                return method.GetType().GetMethod("Invoke").Invoke(method, null);
        }

        /// <summary>
        /// Same fallback with the given arguments.
        /// </summary>
        public object Invoke(Delegate method, params object[] args)
        {   // if no container exist than simulate synchronous environment
            if (ElementContainer != null)
                return ElementContainer.Invoke(method, args);
            else
                return method.GetType().GetMethod("Invoke").Invoke(method, args);
        }

        /// <summary>
        /// Asynchronous calls need a host's message loop, so without one a NotSupportedException is
        /// thrown.
        /// </summary>
        public IAsyncResult BeginInvoke(Delegate method)
        {
            if (ElementContainer != null)
                return ElementContainer.BeginInvoke(method);
            else
                throw new NotSupportedException("No UIElementPanelControl container!");
        }

        public IAsyncResult BeginInvoke(Delegate method, params object[] args)
        {
            if (ElementContainer != null)
                return (ElementContainer.BeginInvoke(method, args));
            else
                throw new NotSupportedException("No UIElementPanelControl container!");
        }

        /// <summary>
        /// Only valid for results from a host; without one it throws.
        /// </summary>
        public object EndInvoke(System.IAsyncResult asyncResult)
        {
            if (this.ElementContainer != null)
                return ElementContainer.EndInvoke(asyncResult);
            else
                throw new NotSupportedException("No UIElementPanelControl container!");
        }

        /// <summary>
        /// Rules set by the parent through SetLayoutBehavior; the position and size setters consult
        /// them.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual LayoutBehaviorRules LayoutBehavior
        {
            get { return m_layoutRules; }
        }

        /// <summary>
        /// In auto-size mode the element must keep its measured size, so sizeable bits are removed
        /// and any Stretch alignment on a non-sizeable axis becomes Center.
        /// </summary>
        internal virtual void SetLayoutBehavior(LayoutBehaviorRules layoutRules)
        {
            if (HasFlags(ElementInternalFlags.AutoSizeMode))
            {
                m_layoutRules = layoutRules & (~LayoutBehaviorRules.SizeableMask);
                if ((m_layoutRules & LayoutBehaviorRules.HorizontalSizeable) == 0 && m_layout.HorizontalAlignment == HAlignment.Stretch)
                    m_layout.HorizontalAlignment = HAlignment.Center;
                if ((m_layoutRules & LayoutBehaviorRules.VerticalSizeable) == 0 && m_layout.VerticalAlignment == VAlignment.Stretch)
                    m_layout.VerticalAlignment = VAlignment.Center;
            }
            else
                m_layoutRules = layoutRules;
        }

        /// <summary>
        /// Size reported by DesiredSize for an element with no parent.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        protected internal virtual Size DefaultSize
        {
            get { return new Size(100, 20); }
        }

        /// <summary>
        /// SetFlags returns true only on a real change, so repeated equal assignments do nothing.
        /// Switching on marks the measured size invalid and repaints after the parent adjusted the
        /// layout rules.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore]
        public bool AutoSize
        {
            get { return ((m_privateFlags & ElementInternalFlags.AutoSizeMode) != 0); }
            set
            {
                if (SetFlags(ElementInternalFlags.AutoSizeMode, value))
                {
                    if (value) // post-reset auto-size
                        ResetAutoSizeValue();
                    OnAutoSizeChanged();
                    if (value) // visual update
                        Invalidate();
                }
            }
        }
		/// <summary>
		/// Inside a panel, the panel reinitialises the child's layout and rules and bounds are
		/// recalculated; otherwise all moving and sizing is allowed again.
		/// </summary>
		protected virtual void OnAutoSizeChanged()
		{
			if (m_parent != null && m_parent is UIPanel)
			{
				((UIPanel)m_parent).InitChildLayout(this);
				((UIPanel)m_parent).SetDefaultChildBehavior((UIElement)this);
				m_privateFlags |= ElementInternalFlags.RecalculateBounds;
			}
			else
				SetLayoutBehavior(LayoutBehaviorRules.MoveableAndSizeable);
		}
        /// <summary>
        /// Only acts in auto-size mode. The old area is invalidated before RecalculateBounds is
        /// set, while Width and Height still return the stored size, and ValidAutoSize is cleared
        /// so the next size read measures again.
        /// </summary>
        internal void ResetAutoSizeValue()
        {
            if ((m_privateFlags & ElementInternalFlags.AutoSizeMode) != 0)
            {
                if ((m_privateFlags & ElementInternalFlags.RecalculateBounds) == 0)
                {
                    Invalidate();
                    m_privateFlags |= ElementInternalFlags.RecalculateBounds;
                }
                m_privateFlags &= ~ElementInternalFlags.ValidAutoSize;
            }
        }

        /// <summary>
        /// The stored rectangle without any recalculation.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public System.Drawing.Size ActualSize
        {
            get { return m_Bounds.Size; }
        }
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public System.Drawing.Point ActualLocation
        {
            get { return m_Bounds.Location; }
        }

        /// <summary>
        /// Ignored for a host's root panel and for elements whose parent forbids moving. In design
        /// mode the layout is moved relative to the current bounds; otherwise the location is
        /// written into the layout directly.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public System.Drawing.Point Location
        {
            get { return Bounds.Location; }
            set
            {
                if (IsContainersPanel || (LayoutBehavior & LayoutBehaviorRules.Moveable) != LayoutBehaviorRules.Moveable)
                    return;

                InvalidateChange(new Rectangle(value.X, value.Y, m_Bounds.Width, m_Bounds.Height));

                if (this.Site == null || !this.Site.DesignMode)
                    m_layout.Location = value;
                else
                    m_layout.Move(m_Bounds.Location, value);
                m_privateFlags |= ElementInternalFlags.RearrangePanel | ElementInternalFlags.RecalculateBounds;
                OnLayoutChanged(EventArgs.Empty);
            }
        }


        /// <summary>
        /// Returns the stored width when no recalculation is pending. In auto-size mode the
        /// measured width is returned for non-stretched layouts; otherwise Bounds recalculates.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public int Width
        {
            get
            {
				if ((m_privateFlags & ElementInternalFlags.RecalculateBounds) == 0)
                    return m_Bounds.Width;

                if ((m_privateFlags & ElementInternalFlags.AutoSizeMode) != 0)
                {
					if((m_privateFlags & ElementInternalFlags.ValidAutoSize) == 0)
						SetAutosize();
                    if (m_layout.HorizontalAlignment != HAlignment.Stretch)
                        return m_layout.Width;
                }

                return Bounds.Width;
            }
            set
            {
                // Negative widths are clamped to 0. The comparison is against the requested layout
                // width, so an element stretched wider than its stored layout width still accepts
                // the assignment.
                if (value < 0) value = 0;

                if (m_layout.Width != value && (LayoutBehavior & LayoutBehaviorRules.HorizontalSizeable) == LayoutBehaviorRules.HorizontalSizeable)
                {
                    // A host's root panel resizes the host control instead of its own layout.
                    if(IsContainersPanel)
                        SetContainerSize(new System.Drawing.Size(value, this.Height));
                    else
                    {
                        InvalidateChange(new Rectangle(m_Bounds.X, m_Bounds.Y, value, m_Bounds.Height));
                        m_layout.Width = value;
						m_privateFlags |= ElementInternalFlags.LayoutUpdated | ElementInternalFlags.RearrangePanel | ElementInternalFlags.RecalculateBounds;
                    }
                    OnLayoutChanged(EventArgs.Empty);
                }
            }
        }
        /// <summary>
        /// Same rules as Width for the vertical axis.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public int Height
        {
            get
            {
                if ((m_privateFlags & ElementInternalFlags.RecalculateBounds) == 0)
                    return m_Bounds.Height;

                if ((m_privateFlags & ElementInternalFlags.AutoSizeMode) != 0)
                {
					if((m_privateFlags & ElementInternalFlags.ValidAutoSize) == 0)
                        SetAutosize();
                    if (m_layout.VerticalAlignment != VAlignment.Stretch)
                        return m_layout.Height;
                }

                return Bounds.Height;
            }
            set
            {
                if (value < 0) value = 0;

                if (m_layout.Height != value && (LayoutBehavior & LayoutBehaviorRules.VerticalSizeable) == LayoutBehaviorRules.VerticalSizeable)
                {
                    if (IsContainersPanel)
                        SetContainerSize(new System.Drawing.Size(this.Width, value));
                    else
                    {
                        InvalidateChange(new Rectangle(m_Bounds.X, m_Bounds.Y, m_Bounds.Width, value));
                        m_layout.Height = value;
						m_privateFlags |= ElementInternalFlags.LayoutUpdated | ElementInternalFlags.RearrangePanel | ElementInternalFlags.RecalculateBounds;
                    }
                    OnLayoutChanged(EventArgs.Empty);
                }
            }
        }

        /// <summary>
        /// Auto-size returns the measured layout size even on stretched axes. With neither axis
        /// stretched the requested size is returned without computing bounds, which saves a
        /// recalculation.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public System.Drawing.Size Size
        {
            get
            {
                if ((m_privateFlags & ElementInternalFlags.RecalculateBounds) == 0)
                    return m_Bounds.Size;

                if ((m_privateFlags & ElementInternalFlags.AutoSizeMode) != 0)
                {
					if((m_privateFlags & ElementInternalFlags.ValidAutoSize) == 0)
                        SetAutosize();
                    return m_layout.Size;
                }

                if (m_layout.HorizontalAlignment != HAlignment.Stretch && m_layout.VerticalAlignment != VAlignment.Stretch)
                    return m_layout.Size;
                else
                    return Bounds.Size;
            }
            // Negative parts are clamped to 0. When attached to a parent or host, a non-sizeable
            // axis keeps its current value. SetSize then turns any Stretch alignment into Center
            // so the explicit size takes effect.
            set
            {
                LayoutBehaviorRules rules = LayoutBehavior;
                if (value.Width < 0) value.Width = 0;
                if (value.Height < 0) value.Height = 0;

                if (m_parent != null || m_control != null)
                {
                    if ((rules & LayoutBehaviorRules.HorizontalSizeable) != LayoutBehaviorRules.HorizontalSizeable)
                        value.Width = this.Width;
                    if ((rules & LayoutBehaviorRules.VerticalSizeable) != LayoutBehaviorRules.VerticalSizeable)
                        value.Height = this.Height;
                }

                SetSize(value, true);
            }
        }

        /// <summary>
        /// Clearing the flag before recomputing keeps nested reads of Bounds during the
        /// recalculation, for example through auto-size measuring, from recursing.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public System.Drawing.Rectangle Bounds
        {
            get
            {
				if ((m_privateFlags & ElementInternalFlags.RecalculateBounds) == ElementInternalFlags.RecalculateBounds)
				{
					m_privateFlags &= ~ElementInternalFlags.RecalculateBounds;
					RecalculateBounds();
				}
                return m_Bounds;
            }
            // A host's root panel accepts only rectangles at the origin. Axes the parent forbids
            // keep their current size or location. The rectangle is stored as a layout anchored to
            // the top-left with margins as position, and nothing happens when that layout already
            // matches.
            set
            {
                if (IsContainersPanel && (value.Left != 0 || value.Top != 0))
                    return;

                LayoutBehaviorRules rules = LayoutBehavior;

                if ((rules & LayoutBehaviorRules.HorizontalSizeable) != LayoutBehaviorRules.HorizontalSizeable)
                {
					m_privateFlags |= ElementInternalFlags.LayoutUpdated;
                    value.Width = this.Width;
                }
                if ((rules & LayoutBehaviorRules.VerticalSizeable) != LayoutBehaviorRules.VerticalSizeable)
                {
					m_privateFlags |= ElementInternalFlags.LayoutUpdated;
                    value.Height = this.Height;
                }
                if ((rules & LayoutBehaviorRules.Moveable) != LayoutBehaviorRules.Moveable)
                    value.Location = this.Location;

                if (m_layout.VerticalAlignment != VAlignment.Top || m_layout.HorizontalAlignment != HAlignment.Left
                    || m_layout.LeftMargin != value.Left || m_layout.Width != value.Width
                    || m_layout.TopMargin != value.Top || m_layout.Height != value.Height)
                {
					InvalidateChange(value);
                    m_layout = new ElementLayout(value);
					m_privateFlags |= ElementInternalFlags.RearrangePanel | ElementInternalFlags.RecalculateBounds;
                    OnLayoutChanged(EventArgs.Empty);
                }
            }
        }

        /// <summary>
        /// Replacing the whole layout always requests a rearrange and bounds recalculation; a full
        /// layout update is also requested when the size changes or an axis stretches. Ignored for
        /// a host's root panel.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore]
        public ElementLayout Layout
        {
            get { return m_layout; }
            set
            {
                if (m_layout != value && !IsContainersPanel)
                {
                    if (value.Size != m_layout.Size || value.HorizontalAlignment == HAlignment.Stretch || value.VerticalAlignment == VAlignment.Stretch)
                        m_privateFlags |= ElementInternalFlags.LayoutUpdated;
					m_privateFlags |= ElementInternalFlags.RearrangePanel | ElementInternalFlags.RecalculateBounds;
                    m_layout = value;
                    OnLayoutChanged(EventArgs.Empty);
                }
            }
        }

        /// <summary>
        /// Ignored for a host's root panel; any real change requests layout, rearrange and
        /// recalculation.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public Thickness Margin
        {
            get { return m_layout.Margin; }
            set
            {
                if (m_layout.Margin != value && !IsContainersPanel)
                {
                    m_layout.Margin = value;
					m_privateFlags |= ElementInternalFlags.LayoutUpdated | ElementInternalFlags.RearrangePanel | ElementInternalFlags.RecalculateBounds;
                    OnLayoutChanged(EventArgs.Empty);
                }
            }
        }

        /// <summary>
        /// Stretch is silently refused when the parent does not allow horizontal resizing.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public HAlignment HorizontalAlignment
        {
            get { return m_layout.HorizontalAlignment; }
            set
            {
                if (m_layout.HorizontalAlignment != value && !IsContainersPanel)
                {
                    if ((m_layoutRules & LayoutBehaviorRules.HorizontalSizeable) == 0 && value == HAlignment.Stretch)
                        return;
                    m_layout.HorizontalAlignment = value;
					m_privateFlags |= ElementInternalFlags.LayoutUpdated | ElementInternalFlags.RearrangePanel | ElementInternalFlags.RecalculateBounds;
                    OnLayoutChanged(EventArgs.Empty);
                }
            }
        }

        /// <summary>
        /// Stretch is silently refused when the parent does not allow vertical resizing.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public VAlignment VerticalAlignment
        {
            get { return m_layout.VerticalAlignment; }
            set
            {
                if (m_layout.VerticalAlignment != value && !IsContainersPanel)
                {
                    if ((m_layoutRules & LayoutBehaviorRules.VerticalSizeable) == 0 && value == VAlignment.Stretch)
                        return;
                    m_layout.VerticalAlignment = value;
					m_privateFlags |= ElementInternalFlags.LayoutUpdated | ElementInternalFlags.RearrangePanel | ElementInternalFlags.RecalculateBounds;
                    OnLayoutChanged(EventArgs.Empty);
                }
            }
        }

        /// <summary>
        /// True when the size must come from the parent's area: an axis is stretched or a requested
        /// dimension is zero.
        /// </summary>
        internal bool MeasureNeeded()
        {
            return (m_layout.HorizontalAlignment == HAlignment.Stretch || m_layout.VerticalAlignment == VAlignment.Stretch ||
                m_layout.Width == 0 || m_layout.Height == 0);
        }

        /// <summary>
        /// Moves a point from this element's content coordinates to its parent's coordinates by
        /// adding its location and content origin. Example: location (10,5) with border 1 and
        /// padding 2 adds (13,8).
        /// </summary>
        internal virtual void TransformToContainer(ref Point point, UIElement child)
        {
			System.Drawing.Point p1 = this.Bounds.Location;
			System.Drawing.Point p2 = this.ContentLocation;
			point.Offset(p1.X + p2.X, p1.Y + p2.Y);
        }

        /// <summary>
        /// Inverse of TransformToContainer: subtracts location and content origin.
        /// </summary>
        internal virtual void TransformFromContainer(ref Point point, UIElement child)
        {
			System.Drawing.Point p1 = this.Bounds.Location;
			System.Drawing.Point p2 = this.ContentLocation;
            point.Offset(-(p1.X + p2.X), -(p1.Y + p2.Y));
        }

        /// <summary>
        /// Removes this element's own location, then each ancestor removes its transform until the
        /// root, giving element coordinates from host coordinates.
        /// </summary>
        public Point ElementFromContainer(Point containerCoordinates)
        {
            Rectangle r = Bounds;
            containerCoordinates.Offset(-r.X, -r.Y);
            UIElement parent = this.Parent;
            UIElement child = this;
            while (parent != null)
            {
                parent.TransformFromContainer(ref containerCoordinates, child);
                child = parent;
                parent = parent.Parent;
            }
            return containerCoordinates;
        }
        /// <summary>
        /// Converts only the location; the size is kept.
        /// </summary>
        public Rectangle ElementFromContainer(Rectangle containerCoordinates)
        {
            Point p = ElementFromContainer(containerCoordinates.Location);
            return new Rectangle(p.X, p.Y, containerCoordinates.Width, containerCoordinates.Height);
        }

        /// <summary>
        /// The size is taken from the stored rectangle as it is; only the origin is converted.
        /// </summary>
        public Rectangle ElementToContainer()
        {
            Point p = ElementToContainer(Point.Empty);
            return new Rectangle(p.X, p.Y, m_Bounds.Width, m_Bounds.Height);
        }
        /// <summary>
        /// Returns the element rectangle in host coordinates and, through visibleClip, the part
        /// left visible after each ancestor's content area is applied. Scroll views shift by view
        /// origin minus scroll position before clipping. The walk is skipped when this element is
        /// absolute and stops after an ancestor that is being drawn with absolute bounds.
        /// </summary>
        internal Rectangle ElementToContainer(ref Rectangle visibleClip)
        {
            Rectangle relativeBounds = this.Bounds;
            visibleClip = relativeBounds;

			if((m_privateFlags & ElementInternalFlags.AbsoluteBounds) == 0)
			{
				int ox, oy;
				for(UIElement parent = this.Parent; parent != null; parent = parent.Parent)
				{
					Rectangle r2 = parent.ContentRectangle;
					Point ppos = parent.Bounds.Location;

					ox = oy = 0;
					if (parent is UIScrollView)
                    {
                        UIScrollView s = (UIScrollView)parent;
                        ox = s.ViewOrigin.X - s.ScrollPosition.X;
                        oy = s.ViewOrigin.Y - s.ScrollPosition.Y;

                        relativeBounds.X += ox;
                        relativeBounds.Y += oy;

                        visibleClip.X += ox;
                        visibleClip.Y += oy;
                    }

                    // Clipping uses the parent's content size at its own origin, before the shift
                    // into the parent's coordinate space.
                    visibleClip.Intersect(new Rectangle(0, 0, r2.Width, r2.Height));

                    ox = ppos.X + r2.Left;
                    oy = ppos.Y + r2.Top;
                    relativeBounds.X += ox;
                    relativeBounds.Y += oy;

                    visibleClip.X += ox;
                    visibleClip.Y += oy;

					if((parent.m_privateFlags & ElementInternalFlags.AbsoluteBounds) != 0)
						break;
				}
			}
            return relativeBounds;
		}

        /// <summary>
        /// Reading Bounds on the first line performs any pending recalculation, so the next line
        /// can read m_Bounds directly. The walk stops early at an ancestor being drawn with
        /// absolute bounds, whose location already includes all outer offsets.
        /// </summary>
        public Point ElementToContainer(Point point)
        {
            point.X = point.X + this.Bounds.Location.X;
            point.Y += m_Bounds.Y;

            if((m_privateFlags & ElementInternalFlags.AbsoluteBounds) == 0)
            {
                UIElement parent = Parent;
                UIElement child = this;
                while (parent != null)
                {
                    parent.TransformToContainer(ref point, child);
					if((parent.m_privateFlags & ElementInternalFlags.AbsoluteBounds) != 0)
						return point;
                    child = parent;
                    parent = parent.Parent;
                }
            }
            return point;
        }

        /// <summary>
        /// Converts only the location; the size is kept.
        /// </summary>
        public Rectangle ElementToContainer(Rectangle r)
        {
            Point p = ElementToContainer(r.Location);
            return new Rectangle(p.X, p.Y, r.Width, r.Height);
        }

        /// <summary>
        /// ContentRectangle is relative to the element's origin, so converting it as an element
        /// rectangle gives the content area in host coordinates.
        /// </summary>
        public Rectangle ContentToContainer()
        {
            return ElementToContainer(ContentRectangle);
        }

        public Rectangle ContentToContainer(Rectangle r)
        {
            Point p = ContentToContainer(r.Location);
            return new Rectangle(p.X, p.Y, r.Width, r.Height);
        }

        /// <summary>
        /// Starts with this element itself, so point is read as relative to its own content area
        /// and each level adds location and content origin.
        /// </summary>
        public Point ContentToContainer(Point point)
        {
            UIElement parent = this;
            while (parent != null)
            {
                parent.TransformToContainer(ref point, parent);
                parent = parent.Parent;
            }
            return point;
        }

        public Rectangle ContentFromContainer(Rectangle containerCoordinates)
        {
            Point p = ContentFromContainer(containerCoordinates.Location);
            return new Rectangle(p.X, p.Y, containerCoordinates.Width, containerCoordinates.Height);
        }
        /// <summary>
        /// Inverse of ContentToContainer(Point), starting with this element.
        /// </summary>
        public Point ContentFromContainer(Point containerCoordinates)
        {
            UIElement parent = this;
            while (parent != null)
            {
                parent.TransformFromContainer(ref containerCoordinates, parent);
                parent = parent.Parent;
            }
            return containerCoordinates;
        }

        /// <summary>
        /// A real change marks the measured size invalid and requests layout, rearrange and bounds
        /// recalculation.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore]
        public Thickness Padding
        {
            get { return m_padding; }
            set
            {
                if (m_padding != value)
                {
                    m_padding = value;
                    ResetAutoSizeValue();
					m_privateFlags |= ElementInternalFlags.LayoutUpdated | ElementInternalFlags.RearrangePanel | ElementInternalFlags.RecalculateBounds;
                    OnLayoutChanged(EventArgs.Empty);
                }
            }
        }
        /// <summary>
        /// With a style, padding is saved only when it differs from the style's; without one, only
        /// when it is not empty.
        /// </summary>
        protected virtual bool ShouldSerializePadding()
        {
            if (m_baseAppearance.Style != null)
                return m_baseAppearance.Style.m_padding != m_padding;
            return m_padding != Thickness.Empty;
        }
        /// <summary>
        /// Returns to the style's padding, or empty padding without a style.
        /// </summary>
        public virtual void ResetPadding()
        {
            if (m_baseAppearance.Style != null)
                Padding = m_baseAppearance.Style.m_padding;
            else
                Padding = Thickness.Empty;
        }


        /// <summary>
        /// Negative border thicknesses count as 0 for content and corner calculations.
        /// </summary>
        internal int BorderOffset
        {
            get
            {
				int w = m_baseAppearance.Background.BorderThickness;
				if(w <= 0)
					return 0;
				return w;
            }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual Rectangle ContentRectangle
        {
            // Subtracts border on both sides plus padding from the size. Example: 100x40 with
            // border 1 and padding 2 all round gives (3,3,94,34); padding larger than the size
            // yields a negative width or height.
            get
            {
                Size sz = this.Size;
                int b = BorderOffset;
                sz.Width -= (2 * b + m_padding.Horizontal);
                sz.Height -= (2 * b + m_padding.Vertical);

                return new Rectangle(b + m_padding.Left, b + m_padding.Top, sz.Width, sz.Height);
            }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public System.Drawing.Point ContentLocation
        {
            get
            {
                Rectangle r = ContentRectangle;
                return new Point(r.X, r.Y);
            }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public System.Drawing.Size ContentSize
        {
            get
            {
                Rectangle r = ContentRectangle;
                return new Size(r.Width, r.Height);
            }
        }

        /// <summary>
        /// Inverse of the content calculation: adds padding and twice the border to a content size.
        /// </summary>
        internal Size AddPadding(Size contentSize)
        {
            int double_Border = 2 * BorderOffset;
            contentSize.Width += m_padding.Horizontal + double_Border;
            contentSize.Height += m_padding.Vertical + double_Border;
            return contentSize;
        }
        /// <summary>
        /// On stretched axes the padding and border are added to the measured content; fixed axes
        /// take the requested layout value. Example: width stretched, height fixed at 20, content
        /// 50x10 with border 1 and padding 2 gives 56x20.
        /// </summary>
        internal Size CorrectMeasure(Size contentSize)
        {
            int double_Border = 2 * BorderOffset;
            if (this.HorizontalAlignment == HAlignment.Stretch)
                contentSize.Width += m_padding.Horizontal + double_Border;
            else
                contentSize.Width = m_layout.Width;
            if (this.VerticalAlignment == VAlignment.Stretch)
                contentSize.Height += m_padding.Vertical + double_Border;
            else
                contentSize.Height = m_layout.Height;
            return contentSize;

        }

        /// <summary>
        /// Measured against the parent's content size, or DefaultSize with no parent.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        [System.Xml.Serialization.XmlIgnore]
        public virtual System.Drawing.Size DesiredSize
        {
            get
            {
                if (m_parent != null)
                    return this.Measure(m_parent.ContentSize);

                return this.DefaultSize;
            }
        }
        /// <summary>
        /// With no stretched axis the requested size is returned. Otherwise a temporary Graphics
        /// from the host is used and disposed in the finally block. Without a host the result is
        /// CorrectMeasure of an empty size, just padding and border on stretched axes.
        /// </summary>
        public System.Drawing.Size Measure(Size desiredArea)
        {
            if (this.HorizontalAlignment != HAlignment.Stretch && this.VerticalAlignment != VAlignment.Stretch)
            {
                return this.Layout.Size;
            }
            else if (ElementContainer != null)
            {
                Graphics g = this.ElementContainer.CreateGraphics();
                try
                {
                    return Measure(g, desiredArea);
                }
                finally
                {
                    if (g != null)
                        g.Dispose();
                }
            }
            else
                return CorrectMeasure(Size.Empty);
        }
        /// <summary>
        /// Base version ignores the graphics and measures by laying out in the offered area, then
        /// applies CorrectMeasure.
        /// </summary>
        protected internal virtual Size Measure(Graphics gx, Size desiredArea)
        {
            Size s = m_layout.GetBounds(desiredArea).Size;
            return CorrectMeasure(s);
        }

        /// <summary>
        /// Without a host, or when the host suspends layout, or after disposal, layout counts as
        /// suspended, which blocks auto-size in RecalculateBounds and ApplyLayoutChanges.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public bool IsLayoutSuspended
        {
            get
            {
                return m_layoutSuspend > 0 || m_control == null || m_control.IsLayoutSuspended || m_isDisposed;
            }
        }

        public virtual void SuspendLayout()
        {
			m_layoutSuspend += 1;
        }

        /// <summary>
        /// The counter does not go below zero, and reaching or staying at zero calls UpdateLayout,
        /// so an unmatched call still requests a layout update.
        /// </summary>
        public virtual void ResumeLayout()
        {
            if (m_layoutSuspend > 0)
                m_layoutSuspend -= 1;
            if (m_layoutSuspend == 0)
                UpdateLayout();
        }

        /// <summary>
        /// Suspends this element before its children.
        /// </summary>
        internal void SuspendAllLayout(UIElement start)
        {
            start.SuspendLayout();
            if(start is UIPanel)
                foreach (UIElement e in ((UIPanel)(start)).Children)
                    SuspendAllLayout(e);
        }

        /// <summary>
        /// Children are resumed before their parent, so the parent's UpdateLayout comes last.
        /// </summary>
        internal void ResumeAllLayout(UIElement start)
        {
            if(start is UIPanel)
                foreach (UIElement e in ((UIPanel)(start)).Children)
                    ResumeAllLayout(e);
            start.ResumeLayout();
        }

        /// <summary>
        /// Only marks layout dirty and repaints; the layout work runs later in DrawElement,
        /// ApplyLayoutChanges or SetAutosize.
        /// </summary>
        public void UpdateLayout()
        {
            m_privateFlags |= ElementInternalFlags.LayoutUpdated; //raise flag AutolayoutChanged
            // conditional invalidate:
            Invalidate();
        }

        /// <summary>
        /// Also forces the next Bounds read to recompute.
        /// </summary>
        internal void RecalculateLayout()
        {
            m_privateFlags |= ElementInternalFlags.RecalculateBounds;
            UpdateLayout();
        }

		/// <summary>
		/// The flag is cleared after OnLayoutUpdated so an override can still see it.
		/// </summary>
		internal virtual void DoLayoutUpdate()
		{
			OnLayoutUpdated();
			m_privateFlags &= ~ElementInternalFlags.LayoutUpdated;
		}

        /// <summary>
        /// Runs a pending layout update only for an element that is not hidden in any way and whose
        /// layout is not suspended.
        /// </summary>
        internal void ApplyLayoutChanges()
        {
            if ((m_privateFlags & (ElementInternalFlags.Hidden | ElementInternalFlags.LayoutUpdated
                | ElementInternalFlags.HideInPanel | ElementInternalFlags.ParentHidden))
				 == ElementInternalFlags.LayoutUpdated
                && !IsLayoutSuspended)
            {
                m_privateFlags &= ~ElementInternalFlags.LayoutUpdated;
                DoLayoutUpdate();
            }
        }

        /// <summary>
        /// An auto-size element without a valid measurement forces the next Bounds read to
        /// recompute.
        /// </summary>
        protected internal virtual void OnLayoutUpdated()
        {
            if ((m_privateFlags & (ElementInternalFlags.AutoSizeMode | ElementInternalFlags.ValidAutoSize))
                == ElementInternalFlags.AutoSizeMode)
            {
                m_privateFlags |= ElementInternalFlags.RecalculateBounds;
            }
        }

        /// <summary>
        /// Called by the bounds methods below when the computed size changes; the base does
        /// nothing.
        /// </summary>
        protected virtual void OnResize(System.Drawing.Size newCtrlSize)
        {
        }
        #endregion

        #region Events
        /// <summary>
        /// Lock/unlock to for event MouseCapture call
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public bool Capture
        {
            // True only when the host's capture element is this one.
            get
            {
                Controls.UIElementControl ctrl = ElementContainer;
                return ctrl != null && ctrl.MouseCapture == this;
            }
            // Without a host the assignment has no effect.
            set
            {
                Controls.UIElementControl ctrl = ElementContainer;
                if (ctrl != null)
                    if (value)
                        ctrl.SetCapture(this);
                    else
                        ctrl.ReleaseCapture(this);
            }
        }

        public event UIMouseEventHandler MouseDown
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add { m_mouseDown += value; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove { m_mouseDown -= value; }
        }
        protected virtual void OnMouseDown(UIMouseEventArgs e)
        {
            if (m_mouseDown != null)
                m_mouseDown(this, e);
        }
        /// <summary>
        /// Returns false when the context menu handled the press, in which case MouseDown is not
        /// raised.
        /// </summary>
        internal virtual bool ProcessMouseDown(UIMouseEventArgs e)
        {
            if (!HandleContextMenu(e))
            {
                OnMouseDown(e);
                return true;
            }
            return false;
        }

		public event UIMouseEventHandler MouseGestureStarted
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add { m_mouseGestureStarted += value; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove { m_mouseGestureStarted -= value; }
		}
		/// <summary>
		/// The gesture direction is not passed on; handlers only receive the mouse arguments.
		/// </summary>
		protected internal virtual void OnMouseGestureStarted(UIMouseEventArgs e, GestureDirection gesture)
		{
			if(m_mouseGestureStarted != null)
				m_mouseGestureStarted(this, e);
		}

        public event UIMouseEventHandler MouseMove
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add { m_mouseMove += value; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove { m_mouseMove -= value; }
        }
        protected internal virtual void OnMouseMove(UIMouseEventArgs e)
        {
            if (m_mouseMove != null)
                m_mouseMove(this, e);
        }
        public event UIMouseEventHandler MouseUp
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add { m_mouseUp += value; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove { m_mouseUp -= value; }
        }
        protected internal virtual void OnMouseUp(UIMouseEventArgs e)
        {
            if (m_mouseUp != null)
                m_mouseUp(this, e);
        }
        public event UIMouseEventHandler Click
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add { m_click += value; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove { m_click -= value; }
        }
        protected internal virtual void OnClick(UIMouseEventArgs e)
        {
            if (m_click != null)
                m_click(this, e);
        }

        public event System.Windows.Forms.KeyEventHandler KeyDown
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add { m_keyDown += value; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove { m_keyDown -= value; }
        }
        protected virtual void OnKeyDown(System.Windows.Forms.KeyEventArgs e)
        {
            if (m_keyDown != null)
                m_keyDown(this, e);
        }
        /// <summary>
        /// Raises KeyDown first; only unhandled keys on non-template elements move focus. Right and
        /// Down move forward and Left and Up move back, relying on the four arrow keys having
        /// consecutive values; Tab moves forward and Shift+Tab back. The event is marked handled
        /// only when focus actually moved.
        /// </summary>
        internal void ProcessKeyDown(System.Windows.Forms.KeyEventArgs e)
        {
            OnKeyDown(e);
            if (!e.Handled && !this.IsTemplate)
            {
                System.Windows.Forms.Keys key = e.KeyCode;
                if (key >= System.Windows.Forms.Keys.Left && key <= System.Windows.Forms.Keys.Down)
                {
                    bool forward = (key == System.Windows.Forms.Keys.Right || key == System.Windows.Forms.Keys.Down);
                    if (SelectNextControl(forward))
                        e.Handled = true;
                }
                else if (key == System.Windows.Forms.Keys.Tab)
                {
                    if (this.SelectNextControl(!e.Shift))
                        e.Handled = true;
                }

            }
        }

        public event System.Windows.Forms.KeyEventHandler KeyUp
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add { m_keyUp += value; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove { m_keyUp -= value; }
        }
        protected virtual void OnKeyUp(System.Windows.Forms.KeyEventArgs e)
        {
            if (m_keyUp != null)
                m_keyUp(this, e);
        }
        /// <summary>
        /// Only raises KeyUp; no navigation is tied to releases.
        /// </summary>
        internal void ProcessKeyUp(System.Windows.Forms.KeyEventArgs e)
        {
            OnKeyUp(e);
        }

        public event System.Windows.Forms.KeyPressEventHandler KeyPress
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add { m_keyPress += value; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove { m_keyPress -= value; }
        }
        protected virtual void OnKeyPress(System.Windows.Forms.KeyPressEventArgs e)
        {
            if (m_keyPress != null)
                m_keyPress(this, e);
        }
        /// <summary>
        /// Only raises KeyPress.
        /// </summary>
        internal void ProcessKeyPress(System.Windows.Forms.KeyPressEventArgs e)
        {
            OnKeyPress(e);
        }
        /// <summary>
        /// A panel first looks for the next eligible child after ctl. Otherwise the request bubbles
        /// to the parent with this element as the reference. At the root it may hand over to the
        /// Windows Forms parent, and with wrap it restarts at the host's root panel from the first
        /// element, with wrap and outside controls disabled so the search cannot loop.
        /// </summary>
        public virtual bool SelectNextControl(UIElement ctl, bool forward, bool tabStopOnly, bool nested, bool wrap, bool allowOutsideControls)
        {
            if (m_isDisposed)
                return false;

            if (this is UIPanel)
            {
                UIPanel.UIElementCollection children = (this as UIPanel).Children;

                UIElement next = children.GetNextByTabIndex(ctl, forward, tabStopOnly, nested);

                if (next != null)
                {
                    next.Focus();
                    return true;
                }
            }

            if (m_parent != null)
            {
                return m_parent.SelectNextControl(this, forward, tabStopOnly, nested, wrap, allowOutsideControls);
            }
            else if (m_control != null)
            {
                if (allowOutsideControls)
                {
                    Control p = this.m_control.Parent;
                    if (p != null)
                    {
                        if (p.SelectNextControl(this.m_control, forward, tabStopOnly, nested, wrap))
                            return true;
                    }
                }
                if (wrap)
                {
                    UIPanel panel = this.m_control.m_elementCtrl as UIPanel;
                    if (panel != null)
                    {
                        if (panel.SelectNextControl(null, forward, tabStopOnly, nested, false, false))
                            return true;
                    }
                }
            }

            return false;
        }
        /// <summary>
        /// Starts navigation from this element with tab stops only, nested panels, wrapping and
        /// outside controls allowed; a root element asks its host's Windows Forms parent to select
        /// the next control after the host.
        /// </summary>
        public bool SelectNextControl(bool forward)
        {
            if (m_parent != null)
            {
                return m_parent.SelectNextControl(this, forward, true, true, true, true);
            }
            else if (m_control != null)
            {
                Control p = this.m_control.Parent;
                if (p != null)
                {
                    return p.SelectNextControl(this.m_control, forward, true, true, true);
                }
            }
            return false;
        }

        public event System.ComponentModel.CancelEventHandler GettingFocus
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add { m_gettingFocus += value; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove { m_gettingFocus -= value; }
        }
        public event System.EventHandler GotFocus
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add { m_gotFocus += value; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove { m_gotFocus -= value; }
        }
        public event System.EventHandler LostFocus
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add { m_lostFocus += value; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove { m_lostFocus -= value; }
        }

        /// <summary>
        /// Handlers can cancel through the event arguments; what cancelling does is up to the
        /// caller.
        /// </summary>
        protected internal virtual void OnGettingFocus(System.ComponentModel.CancelEventArgs e)
        {
            if (this.m_gettingFocus != null)
                this.m_gettingFocus(this, e);
        }
        /// <summary>
        /// The drawing cache is reset so the focused brush is used. A repaint is requested only
        /// when there is a focused brush, and is skipped when the parent panel's EnsureVisible
        /// reports true.
        /// </summary>
        protected internal virtual void OnGotFocus()
        {
            this.ResetActualDrawObjects(DrawObjects.Flags.DrawChanged);

            if (m_gotFocus != null)
                m_gotFocus(this, EventArgs.Empty);

			if(UIAppearance.HasBrush(m_baseAppearance.Focused))
			{
				if(m_parent is UIPanel && ((UIPanel)m_parent).EnsureVisible(this))
					return;
				Invalidate();
			}
       }

        /// <summary>
        /// Resets the cache and repaints only when a focused brush exists, so the unfocused look
        /// returns.
        /// </summary>
        protected internal virtual void OnLostFocus()
        {
            this.ResetActualDrawObjects(DrawObjects.Flags.DrawChanged);

            if (m_lostFocus != null)
                m_lostFocus(this, EventArgs.Empty);
			if(UIAppearance.HasBrush(m_baseAppearance.Focused))
				Invalidate();
        }
        /// <summary>
        /// When this is false, the control will not be set as the focused control even if SetFocusedElement is explicitly called on the control.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore]
        public bool IsFocusable
        {
            // Turning it off also makes the host reset focus if this element holds it.
            get { return (m_privateFlags & ElementInternalFlags.IsFocusable) == ElementInternalFlags.IsFocusable; }
            set 
            { 
                this.SetFlags(ElementInternalFlags.IsFocusable, value);
                if (!value && m_control != null)
                    m_control.ResetFocus(this);
            }
        }

        [System.Xml.Serialization.XmlIgnore]
        public bool IsHitTestVisible
        {
            // Stored inverted as TransparentMouse.
            get { return (m_privateFlags & ElementInternalFlags.TransparentMouse) != ElementInternalFlags.TransparentMouse; }
            set { this.SetFlags(ElementInternalFlags.TransparentMouse, !value); }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual bool Focused
        {
            // Focus is owned by the host; without one the element is never focused.
            get { return (m_control != null && m_control.FocusedElement == this); }
        }

        /// <summary>
        /// Returns false without a host; otherwise the host decides.
        /// </summary>
        public bool Focus()
        {
            return m_control != null && m_control.SetFocusedElement(this);
        }
        /// <summary>
        /// Gets or sets the tab order of the control within its container.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore]
        public int TabIndex
        {
            // Unassigned elements report 0. Setting does not update the owning collection's
            // running maximum.
            get { return _TabIndex >= 0 ? _TabIndex : 0; }
            set
            {
                if (value < 0)
                {
                    throw new ArgumentOutOfRangeException("TabIndex", String.Format("Value of '{0}' is not valid for 'TabIndex'. 'TabIndex' must be greater than or equal to 0.", value));
                }

                _TabIndex = value;
            }
        }
        /// <summary>
        /// Gets or sets a value indicating whether the user can give the focus to this element using the TAB key.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore]
        public bool TabStop
        {
            // Tab navigation skips elements without this bit when only tab stops are wanted.
            get { return (m_privateFlags & ElementInternalFlags.IsTabStop) == ElementInternalFlags.IsTabStop; }
            set
            {
                this.SetFlags(ElementInternalFlags.IsTabStop, value);
            }
        }

        /// <summary>
        /// True only when every bit in flag is set; HasSomeFlag accepts any.
        /// </summary>
        internal bool HasFlags(ElementInternalFlags flag)
        {
            return ((m_privateFlags & flag) == flag);
        }
        internal bool HasSomeFlag(ElementInternalFlags flag)
        {
            return ((m_privateFlags & flag) != 0);
        }
        internal ElementInternalFlags GetFlags(ElementInternalFlags mask)
        {
            return m_privateFlags & mask;
        }

        /// <summary>
        /// Replaces the bits under mask with flag. Unlike the boolean overload it returns true
        /// whether or not anything changed. Disabled, pressed or parent-disabled changes mark the
        /// drawing cache stale.
        /// </summary>
        internal bool SetFlags(ElementInternalFlags flag, ElementInternalFlags mask)
        {
            if ((m_privateFlags & mask) != flag)
            {
                m_privateFlags &= ~mask;
                m_privateFlags |= flag;

                if ((mask & (ElementInternalFlags.Disabled | ElementInternalFlags.Pressed | ElementInternalFlags.ParentDisabled)) != 0)
                {
                    ResetActualDrawObjects(DrawObjects.Flags.DrawChanged);
                }
            }
			return true;
        }

        /// <summary>
        /// Returns whether anything changed. Setting a multi-bit value counts as no change only if
        /// all its bits were set; clearing, only if none were. State bits that affect drawing mark
        /// the cache stale.
        /// </summary>
        internal bool SetFlags(ElementInternalFlags flag, bool bSet)
        {
            if (bSet)
            {
                if ((m_privateFlags & flag) == flag)
                    return false; // already set
                m_privateFlags |= flag;
            }
            else
            {
                if ((m_privateFlags & flag) == 0)
                    return false; // not set
                m_privateFlags &= ~flag;
            }

            if ((flag & (ElementInternalFlags.Disabled | ElementInternalFlags.Pressed | ElementInternalFlags.ParentDisabled)) != 0)
            {
                ResetActualDrawObjects(DrawObjects.Flags.DrawChanged);
            }
            return true;
        }

        /// <summary>
        /// Used by tab navigation: false when the element or its parent is hidden or disabled, or
        /// the panel hides it.
        /// </summary>
        internal bool IsEnabledVisible
        {
            get
            {
                return (m_privateFlags & (ElementInternalFlags.Hidden | ElementInternalFlags.Disabled
                    | ElementInternalFlags.HideInPanel | ElementInternalFlags.ParentDisabled
                    | ElementInternalFlags.ParentHidden)) == 0;
            }
        }

        /// <summary>
        /// Assigns host and parent together and raises ParentChanged, which also requests an
        /// auto-size recalculation.
        /// </summary>
        internal virtual void SetContainer(Controls.UIElementControl control, UIControl parent)
        {
            m_parent = parent;
            m_control = control;
            OnParentChanged(EventArgs.Empty);
        }

        /// <summary>
        /// Copies layout, flags, host and corner settings. Because the flags are copied first,
        /// DisposeAppearence and CloneElementStyle act on the source's AppearanceCloned bit: a
        /// cloned source leads to a fresh private clone here, while a shared source appearance is
        /// shared.
        /// </summary>
        internal virtual void Copy(UIElement src)
        {
            m_Bounds = src.m_Bounds;
            m_layout = src.m_layout;
            m_padding = src.m_padding;
            m_privateFlags = src.m_privateFlags;
            m_control = src.m_control;
			m_roundedCornerRadius = src.m_roundedCornerRadius;
			m_roundedCornerStyles = src.m_roundedCornerStyles;
			DisposeAppearence();
			if (!src.IsAppearanceCloned)
				m_baseAppearance = src.m_baseAppearance;
			else
				CloneElementStyle(src.m_baseAppearance);
        }
        public event EventHandler ParentChanged
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add { m_parentChanged += value; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove { m_parentChanged -= value; }
        }
        /// <summary>
        /// An auto-size element without a valid measurement recomputes bounds against its new
        /// parent.
        /// </summary>
        protected virtual void OnParentChanged(System.EventArgs e)
        {
            if ((m_privateFlags & (ElementInternalFlags.AutoSizeMode | ElementInternalFlags.ValidAutoSize))
                == ElementInternalFlags.AutoSizeMode)
            {
                m_privateFlags |= ElementInternalFlags.RecalculateBounds;
            }

            if (m_parentChanged != null)
                m_parentChanged(this, EventArgs.Empty);
        }
        /// <summary>
        /// Spans below 1 become 1 before storing; a grid panel parent is told so it can reposition
        /// the child.
        /// </summary>
        internal GridLocation GridLocation
        {
            get { return m_gridPosition; }
            set
            {
                if (m_gridPosition != value)
                {
                    if (value.ColumnSpan < 1)
                        value.ColumnSpan = 1;
                    if (value.RowSpan < 1)
                        value.RowSpan = 1;
                    m_gridPosition = value;
                    if (this.Parent is UIGridPanel)
                        ((UIGridPanel)this.Parent).UpdateGridPosition(this);
                }
            }
        }

        /// <summary>
        /// Stretched axes take the offered size; fixed axes use the requested size, measured first
        /// when auto-size is not valid.
        /// </summary>
        internal Size EstimatedSize(Size availableArea)
        {
            Size s = availableArea;

            if ((m_privateFlags & (ElementInternalFlags.AutoSizeMode | ElementInternalFlags.ValidAutoSize))
                == ElementInternalFlags.AutoSizeMode)
            {
                SetAutosize();
            }
            if (m_layout.HorizontalAlignment != HAlignment.Stretch)
                s.Width = m_layout.Width;
            if (m_layout.VerticalAlignment != VAlignment.Stretch)
                s.Height = m_layout.Height;
            return s;
        }

        /// <summary>
        /// A cell with zero width or height hides the element through HideInPanel and passes focus
        /// to the parent. Otherwise the element is shown, measured if needed and placed in the
        /// cell, repainting old and new areas; a size change marks layout dirty and calls OnResize.
        /// </summary>
        internal void SetGridPanelPosition(Rectangle parentArea)
        {
            if (parentArea.Width == 0 || parentArea.Height == 0)
            {
                m_privateFlags |= ElementInternalFlags.HideInPanel;
                m_privateFlags &= ~ElementInternalFlags.RecalculateBounds;
                if (Focused && m_parent != null)
                    m_parent.Focus();
            }
            else
            {
                m_privateFlags &= ~ElementInternalFlags.HideInPanel;
                Size s = m_Bounds.Size;

                if ((m_privateFlags & (ElementInternalFlags.AutoSizeMode | ElementInternalFlags.ValidAutoSize))
                    == ElementInternalFlags.AutoSizeMode)
                {
                    SetAutosize();
                }

                Rectangle r = m_layout.GetBounds(parentArea);
                if (r != m_Bounds)
                {
                    m_privateFlags &= ~ElementInternalFlags.RecalculateBounds;
                    InvalidateChange(r);
                    m_Bounds = r;
                    if (s != m_Bounds.Size)
                    {
                        m_privateFlags |= ElementInternalFlags.LayoutUpdated;
                        OnResize(m_Bounds.Size);
                    }
                }
                m_privateFlags &= ~ElementInternalFlags.RecalculateBounds;
            }
        }

        /// <summary>
        /// Placing in a wrap panel calls OnResize on any change of the rectangle, even a pure move,
        /// and marks layout dirty.
        /// </summary>
        internal void SetWrapPanelPosition(Rectangle parentArea)
        {
            Rectangle r = m_layout.GetBounds(parentArea);
            if (r != m_Bounds)
            {
                m_privateFlags &= ~ElementInternalFlags.RecalculateBounds;
                InvalidateChange(r);
                m_Bounds = r;
                SetFlags(ElementInternalFlags.LayoutUpdated, true);
                OnResize(m_Bounds.Size);
            }
			m_privateFlags &= ~ElementInternalFlags.RecalculateBounds;
        }

        /// <summary>
        /// Rewrites the requested layout for a stack: in a vertical stack vertical alignment
        /// becomes Center with no vertical margins, and only the horizontal margin on the aligned
        /// side is kept, all of it for Stretch. A horizontal stack mirrors this. Example: vertical
        /// stack, Left with margins (4,3,5,3) becomes Left, Center with margins (4,0,0,0).
        /// </summary>
        internal void SetStackPanelPosition(Rectangle parentArea, bool bVertical)
        {
            if ((m_privateFlags & (ElementInternalFlags.AutoSizeMode | ElementInternalFlags.ValidAutoSize))
                == ElementInternalFlags.AutoSizeMode)
            {
                SetAutosize();
            }

            Size s = this.Size;
            // use actual values
            if (bVertical)
            {
                HAlignment h = m_layout.HorizontalAlignment;
                switch (h)
                {
                    case HAlignment.Left:
                        m_layout = new ElementLayout(h, VAlignment.Center, new Thickness(m_layout.Margin.Left, 0, 0, 0), m_layout.Size);
                        break;
                    case HAlignment.Right:
                        m_layout = new ElementLayout(h, VAlignment.Center, new Thickness(0, 0, m_layout.Margin.Right, 0), m_layout.Size);
                        break;
                    case HAlignment.Center:
                        m_layout = new ElementLayout(h, VAlignment.Center, Thickness.Empty, m_layout.Size);
                        break;
                    case HAlignment.Stretch:
                        m_layout = new ElementLayout(h, VAlignment.Center, new Thickness(m_layout.Margin.Left, 0, m_layout.Margin.Right, 0), m_layout.Size);
                        break;
                }
            }
            else
            {
                VAlignment v = m_layout.VerticalAlignment;
                switch (v)
                {
                    case VAlignment.Top:
                        m_layout = new ElementLayout(HAlignment.Center, v, new Thickness(0, m_layout.Margin.Top, 0, 0), m_layout.Size);
                        break;
                    case VAlignment.Bottom:
                        m_layout = new ElementLayout(HAlignment.Center, v, new Thickness(0, 0, 0, m_layout.Margin.Bottom), m_layout.Size);
                        break;
                    case VAlignment.Center:
                        m_layout = new ElementLayout(HAlignment.Center, v, Thickness.Empty, m_layout.Size);
                        break;
                    case VAlignment.Stretch:
                        m_layout = new ElementLayout(HAlignment.Center, v, new Thickness(0, m_layout.Margin.Top, 0, m_layout.Margin.Bottom), m_layout.Size);
                        break;
                }
            }
            m_Bounds = m_layout.GetBounds(parentArea);
            if (m_Bounds.Size != s)
            {
                SetFlags(ElementInternalFlags.LayoutUpdated, true);
                OnResize(m_Bounds.Size);
            }
            m_privateFlags &= ~ElementInternalFlags.RecalculateBounds;
        }

        /// <summary>
        /// While set, CanInvalidate reports false, so style changes do not repaint step by step.
        /// </summary>
        internal bool StyleApplying
        {
            get { return (m_privateFlags & ElementInternalFlags.StyleApplying) == ElementInternalFlags.StyleApplying; }
            set { SetFlags(ElementInternalFlags.StyleApplying, value); }
        }



        /// <summary>
        /// Templates are drawn by their owner, not as children of a panel.
        /// </summary>
        internal bool IsTemplate
        {
            get { return (m_privateFlags & (ElementInternalFlags.Template)) != 0; }
        }
        /// <summary>
        /// True for the root element the host draws itself; several setters treat it specially or
        /// ignore it.
        /// </summary>
        internal bool IsContainersPanel
        {
            get { return (m_control != null && ((object)m_control.m_elementCtrl == (object)this)); }
        }
        /// <summary>
        /// Makes DrawElement clip OnPaint to the content rectangle.
        /// </summary>
        protected internal virtual bool ClipContentArea
        {
            get { return (m_privateFlags & ElementInternalFlags.ClipContent) == ElementInternalFlags.ClipContent; }
            set
            {
                SetFlags(ElementInternalFlags.ClipContent, value);
            }
        }
        /// <summary>
        /// LockOnResized is set while the host control is resized and cleared afterwards. The root
        /// layout then becomes a fixed top-left layout of that size at the origin.
        /// </summary>
        internal void SetContainerSize(Size sz)
        {
            SetFlags(ElementInternalFlags.LockOnResized, true);
            m_control.Size = sz; // Bug 9243
            m_layout = new ElementLayout(HAlignment.Left, VAlignment.Top, Thickness.Empty, sz);
            m_Bounds.Location = Point.Empty;
            m_Bounds.Size = sz;
            SetFlags(ElementInternalFlags.LockOnResized, false);
        }

        /// <summary>
        /// Rearranges the parent panel only for non-template, hosted elements whose parent asks for
        /// it and is not already rearranging, which prevents re-entry.
        /// </summary>
        private void RearrangePanel()
        {
            // rearrange parent panel
            if (m_parent != null && m_parent is UIPanel
                && (m_privateFlags & ElementInternalFlags.Template) == 0
                && this.m_control != null
                && (m_parent.m_privateFlags & (ElementInternalFlags.RearrangeOnChildLayoutChanged | ElementInternalFlags.IsRearranging))
                    == ElementInternalFlags.RearrangeOnChildLayoutChanged)
                ((UIPanel)m_parent).Rearrange(false);
        }

        /// <summary>
        /// Takes the area from the parent, or the host's client size. A host's root panel simply
        /// fills the host. With neither, bounds come from the layout's location and size and
        /// RecalculateBounds is set again, so every read recomputes until the element is attached.
        /// </summary>
        internal void RecalculateBounds()
        {
            if (m_parent != null)
            {
                RecalculateBounds(m_parent.GetElementArea(this));
                RearrangePanel();
            }
            else if (m_control != null)
            {
                if (this.m_control.m_elementCtrl != this)
                    RecalculateBounds(new Rectangle(0, 0, m_control.Width, m_control.Height));
                else
                {
                    Size oldSize = m_Bounds.Size;
                    m_Bounds = new Rectangle(0, 0, m_control.Size.Width, m_control.Size.Height); // Bug 9243
                    m_layout = ElementLayout.Empty;
                    if (m_Bounds.Size != oldSize)
                    {
                        SetFlags(ElementInternalFlags.LayoutUpdated, true);
                        OnResize(m_Bounds.Size);
                    }
                    m_privateFlags &= ~ElementInternalFlags.RecalculateBounds;
                }
            }
            else
            {
                Point p = this.Layout.Location;
                Size s = this.Layout.Size;
                m_Bounds = new Rectangle(p.X, p.Y, s.Width, s.Height);
                m_privateFlags |= ElementInternalFlags.RecalculateBounds;
            }
        }
        /// <summary>
        /// A pending layout update runs first because it can change the measured size.
        /// ValidAutoSize is set before DesiredSize is measured so nested Width, Height or Size
        /// reads do not start another measurement.
        /// </summary>
        internal void SetAutosize()
        {
            if ((m_privateFlags & ElementInternalFlags.LayoutUpdated) != 0)
            {
                DoLayoutUpdate();
                m_privateFlags &= ~ElementInternalFlags.LayoutUpdated;
            }
            m_privateFlags |= ElementInternalFlags.ValidAutoSize;
            m_layout.Size = this.DesiredSize;
            m_Bounds.Size = m_layout.Size;
        }

        /// <summary>
        /// Auto-size is measured only when not suspended; a size change marks layout dirty and
        /// calls OnResize.
        /// </summary>
        internal void RecalculateBounds(Rectangle parentArea)
        {
            Size oldSize = m_Bounds.Size;
            if ((m_privateFlags & (ElementInternalFlags.AutoSizeMode | ElementInternalFlags.ValidAutoSize)) == ElementInternalFlags.AutoSizeMode && !IsLayoutSuspended)
            {
                SetAutosize();
            }
            m_Bounds = m_layout.GetBounds(parentArea);
            if (m_Bounds.Size != oldSize)
            {
                m_privateFlags |= ElementInternalFlags.LayoutUpdated;
                m_privateFlags &= ~ElementInternalFlags.RecalculateBounds;
                OnResize(m_Bounds.Size);
            }
            m_privateFlags &= ~ElementInternalFlags.RecalculateBounds;
        }


        /// <summary>
        /// The size comparison reads Size before m_Bounds is overwritten, so OnResize fires only
        /// when the host's size really differs.
        /// </summary>
        internal void OnContainerResized(Size sz)
        {
            bool flag = this.Size != sz;
            m_Bounds = new Rectangle(0, 0, sz.Width, sz.Height);
            m_layout = new ElementLayout(0);
            m_privateFlags &= ~ElementInternalFlags.RecalculateBounds;
            if(flag)
            {
                SetFlags(ElementInternalFlags.LayoutUpdated, true);
                OnResize(sz);
            }
        }
        /// <summary>
        /// Returns true when the requested size changed. Stretch alignments become Center when
        /// asked, since a stretched axis would ignore the size; a host's root panel resizes its
        /// host instead.
        /// </summary>
        internal bool SetSize(Size sz, bool changeStretch)
        {
            if (changeStretch)
            {
                if (m_layout.HorizontalAlignment == HAlignment.Stretch)
                    m_layout.HorizontalAlignment = HAlignment.Center;
                if (m_layout.VerticalAlignment == VAlignment.Stretch)
                    m_layout.VerticalAlignment = VAlignment.Center;
            }
            if (m_layout.Size != sz)
            {
                if (IsContainersPanel)
                    SetContainerSize(sz);
                else
                {
                    InvalidateChange(new Rectangle(m_Bounds.X, m_Bounds.Y, sz.Width, sz.Height));
                    m_layout.Size = sz;
                    m_privateFlags |= ElementInternalFlags.LayoutUpdated | ElementInternalFlags.RearrangePanel | ElementInternalFlags.RecalculateBounds;
                }

                OnLayoutChanged(EventArgs.Empty);
                return true;
            }
            return false;
        }

        /// <summary>
        /// ParentChanged is raised only when the owner changes or the element was not a template
        /// before.
        /// </summary>
        internal void RegisterAsTemplate(UIControl owner)
        {
			bool wasTemplate = (m_privateFlags & ElementInternalFlags.Template) == ElementInternalFlags.Template;
            UIControl oldOwner = this.m_parent;
            OnRegisterAsTemplate(owner, true);
            if (oldOwner != owner || !wasTemplate)
                OnParentChanged(EventArgs.Empty);
        }

        /// <summary>
        /// Drops focus, leaves a previous owner's child list, resets layout rules and repaints from
        /// scratch. The owner is stored directly, without adding the element to its children.
        /// Registering marks the element a template and stops child-layout rearranges;
        /// unregistering clears that and forces bounds recalculation.
        /// </summary>
        internal virtual void OnRegisterAsTemplate(UIControl owner, bool bRegister)
        {
            if (bRegister && Focused && m_control != null)
                m_control.SetFocusedElement(null);

            UIControl oldOwner = m_parent;
            if (oldOwner != null && oldOwner != owner)
                this.Parent = null;

            ResetActualDrawObjects(DrawObjects.Flags.DrawChanged);
            m_layoutRules = LayoutBehaviorRules.MoveableAndSizeable;

            m_parent = owner;
            if(owner != null)
                m_control = owner.ElementContainer;
            if (bRegister)
            {
                m_privateFlags &= ~ElementInternalFlags.RearrangeOnChildLayoutChanged;
                m_privateFlags |= ElementInternalFlags.Template;
            }
            else
            {
                m_privateFlags |= ElementInternalFlags.RecalculateBounds;
                m_privateFlags &= ~ElementInternalFlags.Template;
            }
        }

        /// <summary>
        /// The resize check compares the old size with parentArea's size, not with the new bounds,
        /// and OnResize receives parentArea's size.
        /// </summary>
        internal void CalculateBounds(Rectangle parentArea)
        {
            bool invokeChanges = m_Bounds.Size != parentArea.Size;
            m_privateFlags &= ~ElementInternalFlags.RecalculateBounds;
            m_Bounds = m_layout.GetBounds(parentArea);
            if(invokeChanges)
                OnResize(parentArea.Size);
        }

        /// <summary>
        /// Pins the element at point p with size sz and lays it out against an area of that size;
        /// OnResize fires only when the size changes.
        /// </summary>
        internal void SetRollerPosition(Point p, Size sz)
        {
            bool invokeChanges = m_Bounds.Size != sz;
            m_privateFlags &= ~ElementInternalFlags.RecalculateBounds;
            m_layout = new ElementLayout(HAlignment.Left, VAlignment.Top, new Thickness(p.X, p.Y, 0, 0), sz);
            m_Bounds = m_layout.GetBounds(sz);
            if(invokeChanges)
                OnResize(sz);
        }

        /// <summary>
        /// Lays the element out in parentArea and calls OnResize when the size changes.
        /// </summary>
        internal void SetBounds(Rectangle parentArea)
        {
            Size oldSize = m_Bounds.Size;
            m_privateFlags &= ~ElementInternalFlags.RecalculateBounds;
            m_Bounds = m_layout.GetBounds(parentArea);
            if (oldSize != m_Bounds.Size)
            {
                OnResize(m_Bounds.Size);
            }
        }

        /// <summary>
        /// Uses the rectangle directly for bounds and a matching fixed layout.
        /// </summary>
        internal void SetFixedBounds(Rectangle bounds)
        {
            Size oldSize = m_Bounds.Size;
            m_privateFlags &= ~ElementInternalFlags.RecalculateBounds;
            m_Bounds = bounds;
            m_layout = new ElementLayout(bounds);
            if (oldSize != m_Bounds.Size)
            {
                OnResize(m_Bounds.Size);
            }
        }

        /// <summary>
        /// Lays the element out in an area of size sz at the origin, then offsets it by p; the
        /// offset does not count as a resize.
        /// </summary>
        internal void SetPosition(Point p, Size sz)
        {
            Size oldSize = m_Bounds.Size;
            m_privateFlags &= ~ElementInternalFlags.RecalculateBounds;
            m_Bounds = m_layout.GetBounds(sz);
            if (oldSize != m_Bounds.Size)
            {
                OnResize(m_Bounds.Size);
            }
            m_Bounds.Offset(p);
        }

        /// <summary>
        /// Moves only the stored rectangle; the layout is unchanged, so the next recalculation puts
        /// the element back.
        /// </summary>
        internal void ShiftElement(int shiftX, int shiftY)
        {
            m_Bounds.Offset(shiftX, shiftY);
        }
        #endregion

        #region FlatLook
        /// <summary>
        /// Saves under the default style name for this element.
        /// </summary>
        public bool SaveAppearanceToTheme()
        {
            return SaveAppearanceToTheme(null);
        }

        /// <summary>
        /// Applies the theme's existing style for this element, if any, and leaves the element
        /// unchanged otherwise.
        /// </summary>
        internal virtual void OnSetTheme(Renvaren.UIElements.Themes.UITheme theme)
		{
            Themes.UIStyle defaultStyle = theme.GetExistingStyle(this);
            if (defaultStyle != null)
            {
                ResetActualDrawObjects(DrawObjects.Flags.DrawChanged);
                OnInitializeStyle(defaultStyle, null);
            }
		}

        public bool SaveAppearanceToTheme(string name)
		{
			// Finds or creates the named style for this element in the current theme.
			Themes.UIStyle style = Themes.UIThemeManager.CurrentTheme.GetOrCreateStyle(this, name);
			return OnSaveAppearanceToTheme(style);
		}

		/// <summary>
		/// Writes the element's settings into the style, then, except on Windows CE, makes sure the
		/// element keeps its own clone so later edits do not change the style.
		/// </summary>
		internal virtual bool OnSaveAppearanceToTheme(Themes.UIStyle style)
		{
			ResetActualDrawObjects(DrawObjects.Flags.DrawChanged);
			style.ElementToStyle(this);
            if (!WinCEPlatform && m_baseAppearance != null)
                CloneElementStyle(m_baseAppearance);
			return true;
		}

        /// <summary>
        /// Produce object style from UIStyle.
        /// 
        /// </summary>
        /// <param name="style">Initial style - if null theme.DefaultStyle is used.</param>
        /// <param name="styleName">Variant for parent initial style - alternative element style name.</param>
        protected virtual void OnInitializeStyle(Themes.UIStyle style, string styleName)
        {
            // Given a style and a name, the named element style inside it is used; given only a
            // style, that style; given only a name, the current theme applies by name; given
            // neither, the current theme's style for this element.
            if (style != null)
            {
                if (styleName != null)// then style is typed style (type is provided by object)
                    style = style.GetOrCreateElementStyle(styleName);
                if (style != null)
                    style.ApplyStyle(this);
            }
            else if (styleName != null)
                Renvaren.UIElements.Themes.UIThemeManager.CurrentTheme.ApplyStyle(this, styleName);
            else
                Renvaren.UIElements.Themes.UIThemeManager.CurrentTheme.ApplyStyle(this);

            // When no style supplied an appearance, a private empty one is created, filled by
            // SetDefaultAppearance and subscribed for each of the four states.
            if (m_baseAppearance == null)
            {
                m_baseAppearance = new UIElementAppearance((Themes.UIStyle)null);
                m_privateFlags |= ElementInternalFlags.AppearanceCloned;
                SetDefaultAppearance(m_baseAppearance, Themes.UIStyle.Empty);
                AddAppearanceEvents(m_baseAppearance.Normal);
                AddAppearanceEvents(m_baseAppearance.Disabled);
                AddAppearanceEvents(m_baseAppearance.Focused);
                AddAppearanceEvents(m_baseAppearance.Pressed);

            }
        }

        /// <summary>
        /// Hook for subclasses to fill the fallback appearance; the base adds nothing.
        /// </summary>
        internal virtual void SetDefaultAppearance(UIElementAppearance p, Themes.UIStyle style)
        {
        }
			
		#endregion

		#region UIStyle Accessors

        /// <summary>
        /// True when the element owns a private appearance rather than sharing the style's.
        /// </summary>
        internal bool IsAppearanceCloned { get { return (m_privateFlags & ElementInternalFlags.AppearanceCloned) != 0; } }
        internal Themes.UIStyle Style { get { return m_baseAppearance.Style; } }
        /// <summary>
        /// The style's normal brush, or null without a style; used as the baseline by the
        /// ShouldSerialize methods.
        /// </summary>
        internal UIBrush StyleBackground
        {
            get { return m_baseAppearance.Style != null ? m_baseAppearance.Style.UIBaseAppearance.Normal.m_brush : null; }
        }
        internal UIText StyleText
        {
            get { return m_baseAppearance.Style != null ? m_baseAppearance.Style.UIBaseAppearance.Normal.m_text : null; }
        }

        /// <summary>
        /// Style lookup by property name, null without a style.
        /// </summary>
        internal object StyleValue(string propertyName)
        {
            return m_baseAppearance.Style != null ? m_baseAppearance.Style.Get(propertyName) : null;
        }
		#endregion

		#region Other

        /// <summary>
        /// Only a private appearance is unsubscribed and disposed; it is replaced by
        /// UIElementAppearance.Invalid and the bit is cleared. A shared appearance is left alone
        /// and false is returned.
        /// </summary>
        internal bool DisposeAppearence()
        {
            if (IsAppearanceCloned)
            {
                RemoveAppearanceEvents(m_baseAppearance.Normal);
                RemoveAppearanceEvents(m_baseAppearance.Disabled);
                RemoveAppearanceEvents(m_baseAppearance.Focused);
                RemoveAppearanceEvents(m_baseAppearance.Pressed);

                m_baseAppearance.Dispose();
                m_baseAppearance = UIElementAppearance.Invalid;// it does not share with style but throw exception if not set - standard element behavior
                m_privateFlags &= ~ElementInternalFlags.AppearanceCloned;
                return true;
            }
            return false;
        }

		internal bool CloneElementStyle() { return CloneElementStyle(m_baseAppearance); }
        /// <summary>
        /// Copy-on-write: clones src only when the element does not already own an appearance,
        /// resets the style marker to Default, marks the cache stale and subscribes the cloned
        /// brushes. Returns true only when a clone was made.
        /// </summary>
        internal bool CloneElementStyle(UIElementAppearance src)
        {
            if ((m_privateFlags & ElementInternalFlags.AppearanceCloned) == 0)
            {
                m_privateFlags |= ElementInternalFlags.AppearanceCloned;
                m_baseAppearance = src.Clone();
				m_baseAppearance.AppearanceStyle = AppearanceStyle.Default;

				ResetActualDrawObjects(DrawObjects.Flags.DrawChanged);
				AddAppearanceEvents(m_baseAppearance.Normal);
				AddAppearanceEvents(m_baseAppearance.Disabled);
				AddAppearanceEvents(m_baseAppearance.Focused);
				AddAppearanceEvents(m_baseAppearance.Pressed);
				return true;
            }
            return false;
        }

        /// <summary>
        /// Reset current appearance brush to brush provided from style if avaiable, otherwise to brush initialized in constructor
        /// </summary>
        /// <param name="state">Element state</param>
        internal void ResetBackground(ElementState state)
        {
            // Only a private appearance is reset; a shared one already shows the style's brush.
            if ((m_privateFlags & ElementInternalFlags.AppearanceCloned) != 0)
            {
                this.ResetActualDrawObjects(DrawObjects.Flags.BkgndChanged);
                m_baseAppearance.SetBrushFromStyle(state);
            }
        }

        /// <summary>
        /// Subscribes to a state's brush only when the brush exists and has no handler yet.
        /// </summary>
        internal virtual void AddAppearanceEvents(UIAppearance appearance)
        {
            if (appearance != null)
            {
				UIBrush b = appearance.m_brush;
				if (b != null && !b.HasPropertyChangedEvent)
					b.PropertyChanged += new UIBrushEventHandler(OnBackgroundChanged);
            }
        }

        /// <summary>
        /// Unsubscribes only when the brush reports a handler.
        /// </summary>
        internal virtual void RemoveAppearanceEvents(UIAppearance appearance)
        {
            if (appearance != null)
            {
				UIBrush b = appearance.m_brush;
				if (b != null && b.HasPropertyChangedEvent)
					b.PropertyChanged -= new UIBrushEventHandler(OnBackgroundChanged);
            }
        }


        #region Style Reader

        /// <summary>
        /// Takes padding and corner settings from the style, and the style's size only for a root
        /// element. The style's appearance replaces the current one as shared. Except on Windows CE
        /// it is cloned at once and marked Custom, so the element owns its brushes.
        /// </summary>
        protected internal virtual void OnApplyStyle(Themes.UIStyle style)
        {
            UIElementAppearance baseAppearance = style.UIBaseAppearance;
            m_padding = style.m_padding;
			m_roundedCornerStyles = style.m_roundedCornerStyles;
			m_roundedCornerRadius = style.m_roundedCornerRadius;

            if (m_parent == null && !style.Size.IsEmpty)
            {
                this.Size = style.Size;
            }

			if(baseAppearance != null)
			{
				if(m_baseAppearance != null && !IsAppearanceCloned)
					DisposeAppearence();

				m_privateFlags &= ~(ElementInternalFlags.AppearanceCloned);
				m_baseAppearance = baseAppearance;
			}
            
            if (!WinCEPlatform)
            {
                if (m_baseAppearance != null)
                {
                    CloneElementStyle(m_baseAppearance);
					m_baseAppearance.AppearanceStyle = AppearanceStyle.Custom;
                }
            }
        }

        #endregion
        #endregion

        #region Serialize / Deserialize

        /// <summary>
        /// Types in this library are written without the namespace: the prefix
        /// "Renvaren.UIElements." has 20 characters, so "Renvaren.UIElements.UIElement" is written
        /// as "UIElement". Other types use the assembly-qualified name. Flags are written only when
        /// their serializable bits differ from the defaults.
        /// </summary>
        public void WriteXml(UIWriter writer, string name)
        {
            Type t = this.GetType();
            string classType = t.FullName;
            writer.WriteStartElement(name);
            if (classType.StartsWith("Renvaren.UIElements."))
                writer.WriteAttributeString("Type", classType.Substring(20));
            else
            {
                writer.WriteAttributeString("Type", t.AssemblyQualifiedName);
            }
            
            name = this.Name;
            if (!string.IsNullOrEmpty(name))
                writer.WriteAttributeString("Name", name);

            ElementInternalFlags f = m_privateFlags & ElementInternalFlags.SerializableMask;
            if (f != (this.DefaultFlags() & ElementInternalFlags.SerializableMask))
                writer.WriteAttributeString("Flags", ((uint)f).ToString());
            OnWriteXml(writer);
            writer.WriteEndElement();
        }

        /// <summary>
        /// Writes layout, grid cell, padding, corner settings and a positive tab index, then
        /// attribute properties, the private appearance if any, and finally element properties.
        /// </summary>
        protected virtual void OnWriteXml(UIWriter writer)
        {
            //	Paretn - hardly serializable
            System.ComponentModel.PropertyCache pc = writer.GetProperties(this);

            m_layout.WriteXml(writer, null);
            if (m_gridPosition != GridLocation.Empty)
                m_gridPosition.WriteXml(writer, "Grid");
            if (ShouldSerializePadding())
                writer.WriteAttributeString("Padding", m_padding.ToShortString(writer.X_DPIUnscale, writer.Y_DPIUnscale));
            if (m_roundedCornerStyles != RoundedCornerStyles.All)
                writer.WriteAttributeString("RoundedCornerStyles", m_roundedCornerStyles.ToString());
            if (m_roundedCornerRadius > 0)
                writer.WriteUnscaledX("RoundedCornerRadius", m_roundedCornerRadius);
            if (_TabIndex > 0)
                writer.WriteAttributeString("TabIndex", _TabIndex.ToString());

            writer.WriteAttributes(pc, this);
            if (IsAppearanceCloned)
                m_baseAppearance.Write(writer);

            writer.WriteProperties(pc, this);
        }


        /// <summary>
        /// Flags restart from the defaults before reading, with only the serializable bits taken
        /// from the file. Afterwards layout, bounds and drawing cache are marked stale and the
        /// element is marked styled so it can paint.
        /// </summary>
        public void ReadXml(UIReader reader)
        {
            string value;

            if (!string.IsNullOrEmpty(value = reader.GetAttribute("Name")))
                this.Name = value;

            m_privateFlags = DefaultFlags();

            if (!string.IsNullOrEmpty(value = reader.GetAttribute("Flags")))
            {
                m_privateFlags &= ~ElementInternalFlags.SerializableMask;
                m_privateFlags |= (ElementInternalFlags)Convert.ToUInt32(value) & ElementInternalFlags.SerializableMask;
            }
            OnReadXml(reader);

            m_privateFlags |= ElementInternalFlags.LayoutUpdated | ElementInternalFlags.StyleInitialized | ElementInternalFlags.RecalculateBounds;
            ResetActualDrawObjects(DrawObjects.Flags.DrawChanged);
        }

        /// <summary>
        /// Reads layout and grid attributes, then every property exposed as an XML attribute, then
        /// padding, tab index and corner settings. Child elements are read until the closing tag:
        /// Property elements set a named value, and other elements go to OnReadDescendantElement or
        /// are set as a property of that name.
        /// </summary>
        protected virtual void OnReadXml(UIReader reader)
        {
            m_layout.ReadXml(reader);
            m_gridPosition.ReadXml(reader);

            string value;
            foreach (PropertyDescriptor pd in new System.ComponentModel.PropertyCache(GetType()).XmlAttributes)
                if ((value = reader.GetAttribute(pd.Name)) != null)
                    reader.SetProperty(this, pd.Name, value);
            if (!string.IsNullOrEmpty(value = reader.GetAttribute("Padding")))
                m_padding.FromShortString(value);
            if (!string.IsNullOrEmpty(value = reader.GetAttribute("TabIndex")))
                _TabIndex = Convert.ToInt32(value);
			if (!string.IsNullOrEmpty(value = reader.GetAttribute("RoundedCornerRadius")))
				m_roundedCornerRadius = (short)Convert.ToInt32(value);
			m_roundedCornerStyles = (RoundedCornerStyles)reader.AttributeToEnum(typeof(RoundedCornerStyles), "RoundedCornerStyles", RoundedCornerStyles.All);

            if (!reader.IsEmptyElement)
            {
                while (reader.Read())
                {
                    if (reader.NodeType == System.Xml.XmlNodeType.Element)
                    {
                        string sRead = reader.Name;
                        if (sRead == "Property")
                        { // serialized property
                            reader.SetProperty(this, reader["Name"], reader["Value"]);
                            continue;
                        }
                        else if (!OnReadDescendantElement(reader, sRead))
                            reader.SetProperty(this, sRead);
                    }
                    else if (reader.NodeType == System.Xml.XmlNodeType.EndElement)
                        break;
                }
            }
        }

        /// <summary>
        /// A Brush element whose name matches one of the state background names, Normal through
        /// Pressed, becomes that state's brush on a private appearance; other brush names are set
        /// as properties.
        /// </summary>
        protected virtual bool OnReadDescendantElement(UIReader reader, string elementName)
        {
            if (elementName == "Brush")
            {
                string name = reader["Name"];
                for (ElementState s = ElementState.Normal; s <= ElementState.Pressed; s++)
                    if (name == Themes.UIStyle.bkgndNames[(int)s])
                    {
                        Renvaren.UIElements.UIBrush b = new UIBrush(reader);
                        SetClonedBackground(s, b);
                        return true;
                    }
                return reader.SetProperty(this, name);
            }
            return false;
        }
        #endregion

        #region UIElementCollection
		/// <summary>
		/// Child list of a panel that also hands out tab indices to newly added elements.
		/// </summary>
		public class UIElementCollection : UIBaseElementCollection
		{
			/// <summary>
			/// Highest tab index seen in this collection; -1 while none has been seen.
			/// </summary>
			private int m_maxTabIndex = -1;

			public UIElementCollection(UIPanel owner)
				: base(owner)
			{
			}

			protected UIPanel Owner { get { return (UIPanel)m_owner; } }

			/// <summary>
			/// Inserts at the end, then assigns a tab index if the element has none.
			/// </summary>
			public virtual int Add(UIElement value)
			{
				int index = List.Add(value);
				UpdateTabIndex(value);
				return index;
			}


			/// <summary>
			/// The tab index is handled as in Add, whatever the position.
			/// </summary>
			public void Insert(int index, UIElement value)
			{
				List.Insert(index, value);
				UpdateTabIndex(value);
			}

			/// <summary>
			/// Removing an unknown element does nothing.
			/// </summary>
			public void Remove(UIElement value)
			{
				int index = List.IndexOf(value);
				if (index >= 0)
					RemoveAt(index);
			}

			/// <summary>
			/// Unassigned elements get one more than the highest index so far, and larger explicit
			/// indices raise the maximum. Example: an empty collection gives an unassigned element
			/// 0, an element with 5 raises the maximum to 5, and the next unassigned one gets 6.
			/// Removal never lowers the maximum.
			/// </summary>
			private void UpdateTabIndex(UIElement value)
			{
				if (value._TabIndex < 0)
					value._TabIndex = m_maxTabIndex = m_maxTabIndex + 1;
				else if (value._TabIndex > m_maxTabIndex)
					m_maxTabIndex = value._TabIndex;
			}

			/// <summary>
			/// Moves the child to the last position.
			/// </summary>
			internal void BringToFront(UIElement child)
			{
				SetChildIndex(child, Count - 1);
			}

            /// <summary>
            /// Moves the child to position 0.
            /// </summary>
            public void SendToBack(UIElement child)
			{
				SetChildIndex(child, 0);
			}

			/// <summary>
			/// A negative target is ignored and a target beyond the end is clamped to the last
			/// position. Neighbouring positions are exchanged; longer moves shift the elements in
			/// between by one. Example: moving A in [A,B,C,D] to 3 copies B, C, D to positions 0 to
			/// 2, then A goes to 3, giving [B,C,D,A]. The parent is rearranged and the child
			/// repainted.
			/// </summary>
			public void SetChildIndex(UIElement child, int newIndex)
			{
				int childIndex = List.IndexOf(child);
				if (newIndex < 0)
					return;
				if (newIndex >= Count)
					newIndex = Count - 1;
				if (childIndex < 0 || childIndex == newIndex)
					return;

				int step = newIndex - childIndex;
				int start, where;

				switch (step)
				{
					case (-1):
					case (1):
						InnerList[childIndex] = InnerList[newIndex];
						break;

					default:
						start = 0; where = 0;
						if (step > 0)
						{
							start = childIndex + 1;
							where = childIndex;
						}
						else
						{
							start = newIndex;
							where = newIndex + 1;
							step = -step;
						}
						Copy(this, start, this, where, step);
						break;
				}
				InnerList[newIndex] = child;
                child.RearrangePanel();
				child.Invalidate();
			}

			/// <summary>
			/// Searches this list, then each nested panel depth-first; nestedCollection receives
			/// the collection that holds the child. When nothing is found, -1 is returned with this
			/// collection.
			/// </summary>
			public int GetChildIndex(UIElement child, out UIElementCollection nestedCollection)
			{
				int rec = List.IndexOf(child);

				if (rec < 0)
				{ // searching in all
					foreach (UIElement e in List)
						if (e is UIPanel)
						{
							rec = ((UIPanel)e).Children.GetChildIndex(child, out nestedCollection);
							if (rec >= 0)
								return rec;
						}
				}
				nestedCollection = this;
				return rec;
			}

            /// <summary>
            /// Comparison used for forward search and to keep the lowest candidate when searching
            /// backward.
            /// </summary>
            private static bool HigherTabIndex(UIElement e, UIElement elemToCompare)
            {
                return e.TabIndex > elemToCompare.TabIndex;
            }

            private static bool LowerTabIndex(UIElement e, UIElement elemToCompare)
            {
                return e.TabIndex < elemToCompare.TabIndex;
            }

            /// <summary>
            /// Forward, a candidate must have a higher tab index than element, or the same index
            /// and come after it in the list; the lowest such index wins, ties going to the first
            /// one met. Backward mirrors this. A null element selects the first eligible one in
            /// that direction. A nested panel found this way is entered from its first eligible
            /// child, and if it has none the search continues past the panel.
            /// </summary>
            public UIElement GetNextByTabIndex(UIElement element, bool forward, bool tabStopOnly, bool nested)
			{
				int startTabIndex;
				int endTabIndex;
				int step;

				Func<UIElement, UIElement, bool> numCompar;
				Func<UIElement, UIElement, bool> nextAcceptable;

				if (forward)
				{
					numCompar = HigherTabIndex;
					nextAcceptable = LowerTabIndex;
					startTabIndex = 0;
					endTabIndex = this.Count;
					step = 1;
				}
				else
				{
					numCompar = LowerTabIndex;
					nextAcceptable = HigherTabIndex;
					startTabIndex = this.Count - 1;
					endTabIndex = -1;
					step = -1;
				}
				UIElement nextElement = null;
				if (element != null) // get next index order to elemnt (Ctrl.SetActiveControl|TAB|Ctrl+TAB)
				{
					bool processed = false;
					for (int i = startTabIndex; i != endTabIndex; i += step)
					{
						UIElement e = this[i];
						// Eligible means enabled and visible, and either focusable and a tab stop
						// where required, or a tab-stop panel when nested search is on.
						if (e.IsEnabledVisible && ((e.IsFocusable && (!tabStopOnly || e.TabStop)) || (e.TabStop && nested && e is UIPanel)))
						{
							if (numCompar(e, element) || (e.TabIndex == element.TabIndex && processed))
							{
								if (nextElement == null || nextAcceptable(e, nextElement))
								{
									nextElement = e;
								}
							}
						}
						if (e == element)
						{
							processed = true;
						}
					}
				}
				else // get first element according to direction
				{
					for (int i = startTabIndex; i != endTabIndex; i += step)
					{
						UIElement e = this[i];
						if (e.IsEnabledVisible && ((e.IsFocusable && (!tabStopOnly || e.TabStop)) || (e.TabStop && nested && e is UIPanel)))
						{
							if (nextElement == null || nextAcceptable(e, nextElement))
							{
								nextElement = e;
							}
						}
					}
				}

				if (nested && nextElement is UIPanel)
				{
					UIElement nestedElement = (nextElement as UIPanel).Children.GetNextByTabIndex(null, forward, tabStopOnly, nested);
					if (nestedElement == null)
						nestedElement = GetNextByTabIndex(nextElement, forward, tabStopOnly, nested);
					return nestedElement;
				}
				else
					return nextElement;
			}

			/// <summary>
			/// Out-of-range indexes return null on read and are ignored on write.
			/// </summary>
			public UIElement this[int index]
			{
				get
				{
					if (index >= 0 && index < List.Count)
						return (UIElement)InnerList[index];
					return null;
				}
				set
				{
					if (index >= 0 && index < List.Count)
						List[index] = value;
				}
			}

            /// <summary>
            /// An element that still belongs to another panel is removed there first, so it is
            /// never in two child lists.
            /// </summary>
            protected override void OnInsert(int index, object value)
            {
                UIElement e = value as UIElement;
                if (e != null)
                {
                    if (e.Parent != null && e.Parent != m_owner)// parent != null & parent != this => move
                        if (e.Parent is UIPanel)
                            ((UIPanel)e.Parent).Children.Remove(e);
                }
                base.OnInsert(index, value);
            }
			/// <summary>
			/// Lets the owning panel raise its added-element notification.
			/// </summary>
			internal override void OnElementAdded(UIElement e)
			{
				((UIPanel)m_owner).OnControlAdded(new UIElementEventArgs(e)); // create event for whole tree 
			}

			/// <summary>
			/// Lets the owning panel raise its removed-element notification.
			/// </summary>
			internal override void OnElementRemoved(UIElement e)
			{
				((UIPanel)m_owner).OnControlRemoved(new UIElementEventArgs(e));
			}
		}
        #endregion
	}
}
