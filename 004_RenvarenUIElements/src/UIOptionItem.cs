using System;
using System.ComponentModel;	//DefaultValueAttribute
using System.Xml.Serialization;
using System.Drawing;

namespace Renvaren.UIElements
{
	/// <summary>
	/// Base class for all Option lists items
	/// </summary>
	[DesignTimeVisible(false)]
	public class OptionItem : Component, IUISerializable
	{
        #region Variables
        /// <summary>
        /// Set by the owning collection; Invalidate and the layout refreshes do nothing while it is
        /// null.
        /// </summary>
        private OptionItemCollection m_parentCollection;
        internal InternalOptionItemFlags m_flags;
		internal string m_title;
		private string m_name;
		private object m_tag;
        /// <summary>
        /// -1 until the view positions the item; Invalidate skips unpositioned items.
        /// </summary>
        internal int m_position = -1;
		internal int m_height;
		private UIElement m_element;
		#endregion

		#region Constructors

		/// <summary>
		/// Default Contructor
		/// </summary>
		public OptionItem()
		{
		}

		/// <summary>
		/// Consrtuctor with title
		/// </summary>
		/// <param name="title"></param>
		public OptionItem(string title)
		{
			m_title = title;
		}
		#endregion


		#region Dispose

		/// <summary>
		/// Release all allocated resources
		/// </summary>
		/// <param name="disposing"></param>
		protected override void Dispose(bool disposing)
		{
			m_parentCollection = null;
			if (m_element != null)
			{
				m_element.Dispose();
				m_element = null;
			}
			base.Dispose(disposing);
		}
		#endregion

		#region Properties
		/// <summary>
		/// Gets or sets the option link is enbaled. 
		/// If you set the option link to false the option link is disabled.
		/// </summary>
		[XmlAttribute]
		[DefaultValue(true)]
		public virtual bool Enabled
		{
			// Disabled is stored as a flag, so items are enabled by default.
			get { return !((m_flags & InternalOptionItemFlags.Disabled) == InternalOptionItemFlags.Disabled); }
			set
			{
				if (Enabled != value)
				{
					if (value)
						m_flags &= ~InternalOptionItemFlags.Disabled;
					else
						m_flags |= InternalOptionItemFlags.Disabled;

					// Only an already created control is updated; reading RightControl creates the
					// control if it does not exist yet.
					if (RightControl != null)
						RightControl.Enabled = value;
					Invalidate();
				}
			}
		}

		/// <summary>
		/// Gets the option link title
		/// </summary>
		[XmlIgnore]
		internal virtual string DisplayText
		{
			get { return m_title; }
		}

		/// <summary>
		/// Gets or sets the option link title
		/// </summary>
		[DefaultValue("")]
		[XmlIgnore]
		public virtual string Text
		{
			// Null is stored but reads back as an empty string.
			get { return m_title ?? string.Empty; }
			set
			{
				if (m_title != value)
				{
					m_title = value;
					// With AutoHeight a text change can change the row height, so a layout
					// recalculation replaces a plain repaint.
					if ((m_flags & InternalOptionItemFlags.AutoHeight) != 0)
						RefreshAutoHeight();
					else
						Invalidate();
				}
			}
		}

        [XmlIgnore]
        [Obsolete("Use property \"Text\" instead of \"Title\" ", false)]
        public string Title
        {
            get { return Text; }
            set { Text = value; }
        }

		/// <summary>
		/// Gets or sets the option link name
		/// </summary>
		[System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public string Name
		{
			get
			{
				string name = m_name;
				// Without an explicit name, the designer site name is used, and an empty string is
				// returned when there is none.
				if (string.IsNullOrEmpty(name))
				{
					if (Site != null) name = Site.Name;
					if (name == null) name = "";
				}
				return name;
			}
			set
			{
				// Empty names are stored as null so the site name fallback applies.
				if (string.IsNullOrEmpty(value)) m_name = null;
				else m_name = value;
			}
		}

		/// <summary>
		/// Gets or sets the option link tag
		/// </summary>
		public object Tag
		{
			get { return m_tag; }
			set { m_tag = value; }
		}
		protected virtual bool ShouldSerializeTag()
		{
			return Tag != null;
		}
		public virtual void ResetTag()
		{
			Tag = null;
		}
		#endregion


		/// <summary>
		/// Gets the y-coordinate of the item's bottom edge.
		/// </summary>
		internal int Bottom
		{
			get { return m_position + m_height; }
		}

		public virtual void Invalidate()
		{
			UIOptionView view = null;
			if (m_position >= 0 && m_parentCollection != null && (view = m_parentCollection.Owner) != null)
				view.Invalidate(this);
		}
		/// <summary>
		/// evaluate max height of OptionItems 
		/// </summary>
		internal void RefreshAutoHeight()
		{
			if (m_parentCollection != null)
			{
				UIOptionView view = m_parentCollection.Owner;
				// Only OptionLabel items take part in auto sizing, and nothing happens while the
				// view's layout is suspended.
				if (view != null && !view.IsLayoutSuspended && this is OptionLabel) view.RecalculateAutoSizes((OptionLabel)this);
			}
		}

		internal void UpdateViewlayout()
		{
			if (m_parentCollection != null)
			{
				UIOptionView view = m_parentCollection.Owner;
				if (view != null && !view.IsLayoutSuspended)
				{
					view.DoLayoutUpdate();
					view.InvalidateContent();
				}
			}
		}


        #region Events, EventHandlers

        #region ParentCollection
        /// <summary>
        /// Gets the parent collection of OptionItems
        /// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public OptionItemCollection ParentCollection
        {
            get { return m_parentCollection; }
        }

        /// <summary>
        /// When overridden in a derived class, provides a notification that
        /// <see cref="ParentCollection"/> property has changed.
        /// </summary>
        /// <param name="e">EventArgs instance containing event data</param>
        protected virtual void OnParentCollectionChanged(EventArgs e)
        {
        }

        /// <summary>
        /// Sets parent collection of Option links
        /// </summary>
        /// <param name="parentCollection"></param>
        internal virtual void SetParentCollection(OptionItemCollection parentCollection)
        {
            m_parentCollection = parentCollection;
			if (m_element != null && parentCollection!=null)
			{
				UIOptionView view;
				if((view = parentCollection.Owner)!= null)
				{
					// Registration is skipped when the control is already a template of this same
					// view, so moving between collections of one view does not register it twice.
					if (!m_element.IsTemplate || m_element.Parent != parentCollection.Owner)
					{
                        m_element.RegisterAsTemplate(view);
						// Bounds can be computed only once the item has a height.
						if (m_height > 0)	m_element.SetBounds(view.ItemBounds(this));
					}
				}
			}
            OnParentCollectionChanged(EventArgs.Empty);
        }
        #endregion

        #endregion

        #region Element/RightControl
        /// <summary>
        /// Gets the UI control that is embedded in option item
        /// </summary>
        [XmlIgnore]
		public UIElement RightControl
        {
			get
            {
				// Created lazily on first access; the Measured flag is set even when no control is
				// created, so recalculation can proceed.
				if (m_element == null)
                {
					UIOptionView view;
					if ((m_element = OnCreateElement()) != null)
                    {
						// Allows the template control to invalidate the row it is drawn in.
						m_element.SetFlags(ElementInternalFlags.CanInvalidateTemplate, true);
						if (ParentCollection != null) {
							if ((view = ParentCollection.Owner) != null)
                            {
                                m_element.RegisterAsTemplate(view);
								if (m_height > 0) m_element.SetBounds(view.ItemBounds(this));
							}
						}
						// Leaving the focusable control ends editing through
						// OnSelectionChanged(false).
						if (m_element.IsFocusable) m_element.LostFocus += new EventHandler(OnLostFocus);
                    }
					m_flags |= InternalOptionItemFlags.Measured;
				}
				return m_element;
			}
		}

		internal bool HasVisibleFocusableControl
		{
			get
			{
				return m_element != null && m_element.IsEnabledVisible && m_element.IsFocusable && Enabled;
			}
		}

		private void OnLostFocus(object sender, EventArgs e)
		{
			OnSelectionChanged(false);
		}

        /// <summary>
        /// Creates an instance of the UI control that is embedded in option item
        /// </summary>
        /// <returns>Instance of UI control</returns>
        protected virtual UIElement OnCreateElement()
        {
            return null;
        }

		/// <summary>
		/// Starts or ends editing in the embedded control when the item's selection changes
		/// </summary>
		/// <param name="bSelected"></param>
		protected internal virtual void OnSelectionChanged(bool bSelected)
		{
			// Only focusable embedded controls enter an editing mode; other items just repaint.
			if (m_element != null && m_element.IsFocusable)
			{
				if (bSelected)
				{
					if (Enabled)
					{
						m_flags |= InternalOptionItemFlags.Editing;
						// While editing the control is shown as a real child instead of being
						// drawn as a template.
						m_element.SetFlags(ElementInternalFlags.Template, false);
						if (m_element is UIControl) ((UIControl)m_element).Text = m_title;
						m_element.Visible = true;
						m_element.Focus();
					}
				}
				else
				{
					m_flags &= ~InternalOptionItemFlags.Editing;
					if (m_element.ElementIsVisible)
					{
						// The edited text is copied back through Text, so AutoHeight and repaint
						// logic run; this happens before hiding the control.
						if (m_element is UIControl) Text = ((UIControl)m_element).Text;
						m_element.SetFlags(ElementInternalFlags.Template, true);
						m_element.Visible = false;
						m_element.Parent.Focus();

						if ((m_flags & InternalOptionItemFlags.AutoHeight) != 0)
						{
							// The cast to OptionLabel assumes AutoHeight is only set on labels, as
							// its only setter lives there.
							UIOptionView cont = (UIOptionView)m_element.Parent;
							if (cont != null)
							{
								if (cont.RecalculateAutoSizes((OptionLabel)this)) m_flags |= InternalOptionItemFlags.Measured;
								// The auto-size recalculation repaints the row, so the Invalidate
								// below is skipped.
								return;
							}
						}
					}
				}
				Invalidate();
			}
		}
		/// <summary>
		/// get control that will be used for recalculation
		/// </summary>
		internal UIElement ControlToRecalculate
		{
			get
			{
				UIElement elem = RightControl;
				if (elem == null) return null;

				// A pending layout update is applied before the control is used for measuring; an
				// item that was never measured returns null.
				if (elem.HasFlags(ElementInternalFlags.LayoutUpdated))
				{
					elem.SetFlags(ElementInternalFlags.LayoutUpdated, false);
					elem.DoLayoutUpdate();
					m_flags |= InternalOptionItemFlags.Measured;
				}
				if ((m_flags & InternalOptionItemFlags.Measured) == 0) return null;

				return elem;
			}
		}
		protected internal virtual void DrawRightControl(UIPaintEventArgs e, Rectangle rect, Point pos)
		{
			UIElement elem = RightControl;
			if (elem != null && elem.ElementIsVisible)
			{
				// The control bounds are relative to the row, so the row position is added.
				Point pt = elem.Bounds.Location;
				pt.Offset(pos.X, pos.Y);
				elem.DrawElement(e, pt);
			}
		}

		#endregion

		#region Serialization
		public virtual void ReadXml(UIReader reader)
		{
			reader.ReadProperties(this, true);
		}
		public virtual void WriteXml(UIWriter writer, string name)
		{
			writer.WriteStartElement(name);
			writer.WriteType(this);
			// Text is written explicitly because the property is marked XmlIgnore.
			if (m_title != null) writer.WriteAttributeString("Text", m_title);
			writer.WriteProperties(this, true);
			writer.WriteEndElement();
		}
		#endregion

	}


	/// <summary>
	/// Option link item with title
	/// </summary>
	public class OptionLabel : OptionItem
	{
		#region Variables
		internal OptionLabelType m_optionRowType = OptionLabelType.Default;
		internal Bitmap m_icon;
		/// <summary>
		/// -1 means no image from the image list.
		/// </summary>
		internal short m_imageIndex = -1;
		internal short m_labelWidth, m_labelHeight, m_textHeight;
		private string m_subTitle;
		#endregion



		/// <summary>
		/// Constructor
		/// </summary>
		public OptionLabel() : base(null)
		{
		}

		/// <summary>
		/// Constructor with title
		/// </summary>
		/// <param name="title"></param>
		public OptionLabel(string title) : base(title)
		{
		}

		/// <summary>
		/// Constructor with type, title and subtitle
		/// </summary>
		/// <param name="type">OptionLabel row type</param>
		/// <param name="title">OptionLabel title</param>
		/// <param name="subtitle">OptionLabel subtitle</param>
		public OptionLabel(OptionLabelType type, string title, string subtitle) : base(title)
		{
			m_optionRowType = type;
			m_subTitle = subtitle;
		}

		#region Implementation
		/// <summary>
		/// Gets or sets the option link type
		/// </summary>
		public OptionLabelType OptionLabelType
		{
			get { return m_optionRowType; }
			set
			{
				if (m_optionRowType != value)
				{
					m_optionRowType = value;
					if ((m_flags & InternalOptionItemFlags.AutoHeight) != 0)
						RefreshAutoHeight();
					else
						Invalidate();
				}
			}
		}


		protected virtual bool ShouldSerializeOptionLabelType()
		{
			return m_optionRowType != OptionLabelType.Default;
		}
		public virtual void ResetOptionLabelType()
		{
			OptionLabelType = OptionLabelType.Default;
		}

		/// <summary>
		/// Check if option link item has an icon
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public bool HasIcon
		{
			get { return m_icon != null && m_icon.Width > 0; }
		}

		/// <summary>
		/// Gets or sets the option link image index
		/// </summary>
		[XmlAttribute]
		[DefaultValue(-1)]
		public int ImageIndex
		{
			get { return m_imageIndex; }
			set
			{
				if (ImageIndex != value)
				{
					// Values outside the short range are truncated by the cast.
					m_imageIndex = (short)value;
					Invalidate();
				}
			}
		}

		/// <summary>
		/// Gets / sets the option link icon
		/// </summary>
		public Bitmap Icon
		{
			get { return m_icon; }
			set
			{
				if (m_icon != value)
				{
					m_icon = value;
					Invalidate();
				}
			}
		}
		protected virtual bool ShouldSerializeIcon()
		{
			return m_icon != null;
		}
		public virtual void ResetIcon()
		{
			Icon = null;
		}

		/// <summary>
		/// Gets or sets the option link subtitle
		/// </summary>
		[XmlAttribute]
		[DefaultValue("")]
		public string Label
		{
			get { return m_subTitle ?? string.Empty; }
			set
			{
				if (m_subTitle != value)
				{
					m_subTitle = value;
					if ((m_flags & InternalOptionItemFlags.AutoHeight) != 0)
						RefreshAutoHeight();
					else
						Invalidate();
				}
			}
		}

        /// <summary>
        /// Use property "Label" instead of "SubTitle"
        /// </summary>
        [XmlIgnore]
        [Obsolete("Use property \"Label\" instead of \"SubTitle\"", false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public string SubTitle {
			get { return Label; }
			set { Label = value; }
		}


		/// <summary>
		/// Do wrap text in OptionLink
		/// </summary>
		[XmlAttribute]
		[DefaultValue(false)]
		public bool WrapText
		{
			get { return !((m_flags & InternalOptionItemFlags.WrapText) == 0); }
			set
			{
				if (WrapText != value)
				{
					if (value)
						m_flags |= InternalOptionItemFlags.WrapText;
					else
						m_flags &= ~InternalOptionItemFlags.WrapText;
					if ((m_flags & InternalOptionItemFlags.AutoHeight) != 0)
						RefreshAutoHeight();
					else
						Invalidate();
				}
			}
		}

		/// <summary>
		/// Do wrap subtitle in OptionLink
		/// </summary>
		[DefaultValue(false)]
		[XmlAttribute]
		public bool WrapLabel
		{
			get { return !((m_flags & InternalOptionItemFlags.WrapSubTitle) == 0); }
			set
			{
				if (WrapLabel != value)
				{
					if (value)
						m_flags |= InternalOptionItemFlags.WrapSubTitle;
					else
						m_flags &= ~InternalOptionItemFlags.WrapSubTitle;
					if ((m_flags & InternalOptionItemFlags.AutoHeight) != 0)
						RefreshAutoHeight();
					else
						Invalidate();
				}
			}
		}


		/// <summary>
		/// AutoHeight is true when height is set as maximum needed for drawing this OptionLink
		/// </summary>
		[XmlAttribute]
		[DefaultValue(false)]
		public bool AutoHeight
		{
			get { return !((m_flags & InternalOptionItemFlags.AutoHeight) == 0); }
			set
			{
				if (AutoHeight != value)
				{
					if (value)
						m_flags |= InternalOptionItemFlags.AutoHeight;
					else
						m_flags &= ~InternalOptionItemFlags.AutoHeight;
					RefreshAutoHeight();
				}
			}
		}

		
		/// <summary>
		/// Gets / sets height of this item;
		/// If space between this one and next one is greater than height, it's filled with background.
		/// </summary>
		[XmlAttribute]
		[DefaultValue(-1)]
		public int Height
		{
			get
			{
				// Returns -1 unless a positive height was set explicitly.
				if ((m_flags & InternalOptionItemFlags.IsHeightExplicitlySet) != 0) return m_height;
				return -1;
			}
			set
			{
				if (m_height != value)
				{
					m_height = value;
					// Setting a height always turns AutoHeight off; zero or negative values leave
					// the height implicit.
					m_flags &= ~(InternalOptionItemFlags.AutoHeight | InternalOptionItemFlags.IsHeightExplicitlySet);
					if (m_height > 0) m_flags |= InternalOptionItemFlags.IsHeightExplicitlySet;
					UpdateViewlayout();
				}
			}
		}

		#region Events
		protected virtual void OnItemChanging(UIOptionItemChangingEventArgs e)
		{
			if (ParentCollection != null && ParentCollection.Owner != null)
				ParentCollection.Owner.OnItemChanging(e);
		}

		protected virtual void OnItemChanged(UIOptionActionEventArgs e)
		{
			if (ParentCollection != null && ParentCollection.Owner != null)
				ParentCollection.Owner.OnItemChanged(e);
		}
		#endregion



		#endregion
		/// <summary>
		/// Shared item with no title; it is static, so it must not be disposed or added to a
		/// collection.
		/// </summary>
		public static readonly OptionLabel Empty = new OptionLabel(null);
	}

	/// <summary>
	/// OptionList item with Checkbox
	/// </summary>
	public class OptionCheckBox : OptionLabel
	{
		/// <summary>
		/// Constructor
		/// </summary>
		public OptionCheckBox() : base()
		{
			m_flags |= InternalOptionItemFlags.FullRowTouch;
		}
		
		/// <summary>
		/// Gets or sets checkbox Checked state
		/// </summary>
		[DefaultValue(false)]
		[XmlAttribute]
		public virtual bool Checked
		{
			get
			{
				UIElement elem = RightControl;
				// Without a button control the item reads as checked.
				if (elem == null || !(elem is UIButton)) return true;
				return ((UIButton)elem).IsPressed;
			}
			set
			{
				bool oldValue = Checked;
				if (oldValue != value)
				{
					UIOptionItemChangingEventArgs e = new UIOptionItemChangingEventArgs(this, oldValue, value);
					OnItemChanging(e);
					if (e.Cancel) return;
					// A handler may replace the new value through the event arguments.
					value = (bool)e.NewValue;
					UIElement elem = RightControl;
					if (elem != null && elem is UIButton)
					{
						((UIButton)elem).Check = value;
						Invalidate();
					}

					OnItemChanged(new UIOptionActionEventArgs(this));
				}
			}
		}

		[XmlIgnore]
		public bool FullRowCheck
		{
			get { return !((m_flags & InternalOptionItemFlags.FullRowTouch) == 0); }
			set
			{
				if (value)
					m_flags |= InternalOptionItemFlags.FullRowTouch;
				else
					m_flags &= ~InternalOptionItemFlags.FullRowTouch;
			}
		}
        protected override UIElement OnCreateElement()
        {
			UIButton elem = new UICheckBox();
			((UICheckBox)elem).CheckAlign = Renvaren.Drawing.Alignment.Near;
			elem.IsFocusable = false;
			elem.FocusedBackground.BorderThickness = 0;
			(elem).AutoSize = false;
			// Uses the checked image size when present so the layout matches the drawn box.
			Size size = ((UICheckBox)elem).CheckedBoxImage != null ? ((UICheckBox)elem).CheckedBoxImage.Size : ((UICheckBox)elem).DefaultSize;
			elem.Layout = new ElementLayout(HAlignment.Right, VAlignment.Center, Thickness.Empty, size);
			return elem;
		}
	}


    /// <summary>
    /// OptionList item with switch button
    /// </summary>
    public class OptionSwitchButton : OptionCheckBox
    {
        /// <summary>
        /// Constructor
        /// </summary>
        public OptionSwitchButton()
            : base()
        {
			//disable FullRowCheck that's set in OptionCheckBox()
			m_flags &= ~InternalOptionItemFlags.FullRowTouch;
        }

        protected override UIElement OnCreateElement()
        {
			UIButton elem = new UISwitchButton();
			elem.IsFocusable = false;
			(elem).AutoSize = false;
			Size size = Size.Empty;
			if (((UISwitchButton)elem).CheckedBoxImage != null)
			{
				size = ((UISwitchButton)elem).CheckedBoxImage.Size;
				// The image is at device resolution; dividing by the DPI scale gives logical
				// units, which the layout presumably scales up again.
				if (Renvaren.UIElements.Constants.X_DPIScale > 1.0)
				{
					size.Width = (int)(size.Width / Renvaren.UIElements.Constants.X_DPIScale);
					size.Height = (int)(size.Height / Renvaren.UIElements.Constants.Y_DPIScale);
				}
			}
			else
				size = ((UISwitchButton)elem).DefaultSize;
			elem.FocusedBackground.BorderThickness = 0;
			elem.Layout = new ElementLayout(HAlignment.Right, VAlignment.Center, Thickness.Empty, size);
			return elem;
		}
    }
}
