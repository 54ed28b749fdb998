/*
 * Represents one item of a button bar. It stores checked, disabled and hidden flags, a text,
 * per-state icons, and a position and size used by the owning bar. The Check, Enabled, Visible,
 * Text, ImageTransparentColor and ImageList setters act only when the value really changes. They
 * then call the parent's OnItemPropertyChanged with a property name, provided a parent has been
 * set through SetParent. Icon edits reach the parent through OnImagePropertyChanged, which is
 * registered when GetUIIcon fetches an icon. The state icon collection is created lazily. ReadXml
 * and WriteXml persist the flags and text as attributes and the icons as a child element.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using Renvaren.Controls;

namespace Renvaren.UIElements
{
	[DesignTimeVisible(false)]
	public class UIBarItem : Component, IUISerializable
	{
		#region Fields

		internal UIBarItemFlags m_flags;
		internal UIStateIcons m_stateImages;
		/// <summary>
		/// Right adds these two, so a position of 10 and a size of 24 give 34.
		/// </summary>
		internal int m_position;
		internal int m_size;

		/// <summary>
		/// Starts empty, but the Text setter accepts null, so this field can become null.
		/// </summary>
		private string m_text = string.Empty;
		private UIBaseButtonBar m_parent;
		#endregion
		#region Constructors
		internal UIBarItem (UIReader reader)
		{
			ReadXml (reader);
		}
		public UIBarItem ()
		{}
		#endregion
		#region Properties
		internal int Right
		{
			get		{ return m_position + m_size; }
		}
		[DesignerSerializationVisibility (DesignerSerializationVisibility.Hidden)]
		public bool Check
		{
			// Checked is stored directly, while Disabled and Hidden are stored inverted. A zero
			// flag set therefore means unchecked, enabled and visible.
			get		{ return (m_flags & UIBarItemFlags.Checked) != 0; }
			set	
			{
				// The bit is toggled only when the value differs, so one flip always produces the
				// requested value.
				if (Check != value)
				{
					if ((m_flags & UIBarItemFlags.Checked) != 0)
						m_flags &= ~UIBarItemFlags.Checked;
					else
						m_flags |= UIBarItemFlags.Checked;
					if (m_parent != null)
						m_parent.OnItemPropertyChanged (this, BarItemPropertyName.Check);
				}
			}
		}
		public bool Enabled
		{
			get		{ return (m_flags & UIBarItemFlags.Disabled) == 0; }
			set
			{
				if (Enabled != value)
				{
					if ((m_flags & UIBarItemFlags.Disabled) == 0)
						m_flags |= UIBarItemFlags.Disabled;
					else
						m_flags &= ~UIBarItemFlags.Disabled;
					if (m_parent != null)
						m_parent.OnItemPropertyChanged (this, BarItemPropertyName.Enabled);
				}
			}
		}
		public bool Visible
		{
			get		{ return (m_flags & UIBarItemFlags.Hidden) == 0; }
			set
			{
				if (Visible != value)
				{
					if ((m_flags & UIBarItemFlags.Hidden) == 0)
						m_flags |= UIBarItemFlags.Hidden;
					else
						m_flags &= ~UIBarItemFlags.Hidden;
					if (m_parent != null)
						m_parent.OnItemPropertyChanged (this, BarItemPropertyName.Visible);
				}
			}
		}
		[DefaultValue ("")]
		public virtual string Text 
		{ 
			get	{ return m_text; }
			set
			{
				// Two nulls, or equal strings under String.Compare's default culture-sensitive,
				// case-sensitive rules, change nothing. The parent is told before the TextChanged
				// event is raised.
				if (m_text == null && value == null)
					return;
				if (m_text != null && value != null && String.Compare (m_text, value) == 0)
					return;

				m_text = value;
				if (m_parent != null)
					m_parent.OnItemPropertyChanged (this, BarItemPropertyName.Text);

				OnTextChanged (EventArgs.Empty);
			} 
		}

		UIStateIcons StateImages
		{
			get
			{
				if (m_stateImages==null)
					m_stateImages = new UIStateIcons();
				return m_stateImages;
			}
		}

		/// <summary>
		/// Creates the icon collection when it is missing and passes OnImagePropertyChanged, so
		/// edits to the returned icon are reported to the parent.
		/// </summary>
		private UIIcon GetUIIcon(ElementState state)
		{
			if (m_stateImages==null)
				m_stateImages = new UIStateIcons();
			return m_stateImages.GetValidStateIcon(state, new EventHandler(OnImagePropertyChanged));
		}

		public Image Image		
		{ 
			// The getter never allocates anything; the setter allocates through GetUIIcon only
			// when the value differs.
			get { return m_stateImages != null ? m_stateImages.GetStateImage(ElementState.Normal) : null; }
			set
			{
				if (Image != value)
					GetUIIcon(ElementState.Normal).Image = value;
			}
		}
		protected virtual bool ShouldSerializeImage()
		{
			return m_stateImages != null ? m_stateImages.ShouldSerializeImage(ElementState.Normal) : false;
		}
		public virtual void ResetImage ()
		{
			if (m_stateImages!=null)
				m_stateImages.ResetImage(ElementState.Normal);
		}

		public Color ImageTransparentColor
		{
			get { return m_stateImages != null ? m_stateImages.ImageTransparentColor : Color.Transparent; }
			set
			{
				if (value!=ImageTransparentColor)
				{
					StateImages.ImageTransparentColor = value;
					if (m_parent != null)
						m_parent.OnItemPropertyChanged (this, BarItemPropertyName.ImageTransparentColor);
				}
			}
		}

		public ImageListEx ImageList
		{
			get { return m_stateImages != null ? m_stateImages.ImageList : null; }
			set
			{
				if (ImageList != value)
				{
					StateImages.ImageList = value;
					if (m_parent != null)
						m_parent.OnItemPropertyChanged (this, BarItemPropertyName.ImageList);
				}
			}
		}
		protected virtual bool ShouldSerializeImageList()
		{
			return ImageList != null && ImageList.Images.Count > 0;
		}
		/// <summary>
		/// Clears only when icons already exist, so resetting does not allocate through
		/// StateImages.
		/// </summary>
		public virtual void ResetImageList ()
		{
			if (m_stateImages != null)
				ImageList = null;
		}

		public int ImageIndex	
		{ 
			get { return m_stateImages != null ? m_stateImages.GetImageIndex(ElementState.Normal) : -1; }
			set
			{
				if (ImageIndex != value)
					GetUIIcon(ElementState.Normal).ImageIndex = value;
			}
		}

		[System.Xml.Serialization.XmlIgnore()]
		public StateIcon StateIcon
		{ 
			get { return m_stateImages != null ? m_stateImages.GetStateIcon(ElementState.Normal) : StateIcon.None; }
			set
			{
				if (this.StateIcon != value)
					GetUIIcon(ElementState.Normal).StateIcon = value;
			}
		}
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public UIIcon DisabledImage
		{ 
			// Merely reading this property allocates the icon collection, for example when a
			// designer inspects it.
			get { return GetUIIcon(ElementState.Disabled); }
		}
		protected virtual bool ShouldSerializeDisabledImage()
		{
			return m_stateImages != null ? m_stateImages.ShouldSerializeIcon(ElementState.Disabled) : false;
		}
		public void ResetDisabledImage ()
		{
			if (m_stateImages!=null)
				m_stateImages.ResetIcon(ElementState.Disabled, new EventHandler(OnImagePropertyChanged));
		}
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public UIIcon PressedImage
		{ 
			get { return GetUIIcon(ElementState.Pressed); }
		}

		protected virtual bool ShouldSerializePressedImage()
		{
			return m_stateImages != null ? m_stateImages.ShouldSerializeIcon(ElementState.Pressed) : false;
		}
		public void ResetPressedImage ()
		{
			if (m_stateImages!=null)
				m_stateImages.ResetIcon(ElementState.Pressed, new EventHandler(OnImagePropertyChanged));
		}
		#endregion
		#region Methods
		internal void SetParent (UIBaseButtonBar p)
		{
			m_parent = p;
		}
		internal void OnImagePropertyChanged (object sender, EventArgs args)
		{
			if (m_parent != null)
				m_parent.OnItemPropertyChanged (this, BarItemPropertyName.StateImage);
		}
		#endregion
		#region Events
		public event EventHandler TextChanged;
		protected virtual void OnTextChanged (EventArgs e) 
		{
			if (TextChanged != null) 
				TextChanged(this, e);
		}
		#endregion
		#region IUISerializable Members
		/// <summary>
		/// Discards any existing icons first. Flags and Text keep their previous values when their
		/// attributes are missing. Unknown attributes are ignored, and a non-numeric Flags value
		/// makes Convert.ToUInt32 throw.
		/// </summary>
		public void ReadXml (UIReader reader)
		{
			bool empty = reader.IsEmptyElement;

			if (m_stateImages!=null)
			{
				m_stateImages.Dispose();
				m_stateImages = null;
			}

			while (reader.MoveToNextAttribute())
			{
				switch (reader.Name)
				{
					case "Flags":
						m_flags = (UIBarItemFlags) Convert.ToUInt32 (reader.Value);
						break;
					case "Text":
						m_text = reader.Value;
						break;
				}
			}		

			// An empty element has no children and no end tag, so reading its content is skipped.
			if (!empty)
				while (reader.Read ())
				{
					switch (reader.NodeType)
					{
						case System.Xml.XmlNodeType.Element :
							if (reader.Name.CompareTo ("Icons")==0)
							{
								m_stateImages = new UIStateIcons (reader);
							}
							break;
						// Stops at the first end element the reader meets.
						case System.Xml.XmlNodeType.EndElement :
							return;
					}
				}
		}
		/// <summary>
		/// Zero flags and empty text are left out, which matches the defaults of a newly
		/// constructed item.
		/// </summary>
		public void WriteXml (UIWriter writer, string name)
		{
			writer.WriteStartElement (name);

			if (m_flags != 0)
				writer.WriteAttributeString("Flags", ((uint)m_flags).ToString());
			if (m_text != string.Empty)
				writer.WriteAttributeString("Text", m_text);

			if (m_stateImages != null)
				m_stateImages.WriteXml (writer, null);
			
			writer.WriteEndElement();
		}
		#endregion
	}
}
