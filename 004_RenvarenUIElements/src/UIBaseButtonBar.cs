using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Xml.Serialization;
using Renvaren.Controls;
using Renvaren.Drawing;
using Renvaren.UIElements.Internals;
using Renvaren.UIElements.Themes;

namespace Renvaren.UIElements
{
	internal struct NormalImageToGraphics : IImagePrimitives
	{
		private System.Drawing.Graphics m_graphics;

		public NormalImageToGraphics(System.Drawing.Graphics graphics)
		{
			m_graphics = graphics;
		}

		public System.Drawing.Graphics Graphics
		{
			get
			{
				return m_graphics;
			}
		}

		public void DrawImage(System.Drawing.Image img, System.Drawing.Rectangle destRect, System.Drawing.Rectangle srcRect)
		{
			GraphicsEx.DrawImageEx(m_graphics, img, destRect, srcRect);
		}
	}

	internal struct NormalImageToVirtualBuffer : IImagePrimitives
	{
		private VirtualBitmap m_graphics;
		private System.Drawing.Graphics m_gr;

		public NormalImageToVirtualBuffer(VirtualBitmap graphics, System.Drawing.Graphics gr)
		{
			m_graphics = graphics;
			m_gr = gr;
		}

		public System.Drawing.Graphics Graphics
		{
			get
			{
				return m_gr;
			}
		}

		public void DrawImage(System.Drawing.Image img, System.Drawing.Rectangle destRect, System.Drawing.Rectangle srcRect)
		{
			GraphicsEx.DrawImageEx(m_graphics, img, destRect, srcRect, (System.Drawing.Imaging.ImageAttributes)null);
		}
	}

	// ScrollBar properties that are send in UIScrollPropertyChangedEvent
	public class UIScrollPropertyChangedEvent : System.EventArgs
	{
		private ScrollerPropery m_type;

		public UIScrollPropertyChangedEvent(ScrollerPropery name)
		{
			m_type = name;
		}

		public ScrollerPropery ScrollerPropery
		{
			get
			{
				return m_type;
			}
		}
	}

	public class UIBaseButtonBar : UIControl
	{
		#region UIBarItemCollection

		/// <summary>
		/// Stores a reference to the <see cref="UIBarItem"/> objects in the <see cref="UIBaseButtonBar"/>.
		/// </summary>
		public class UIBarItemCollection : System.Collections.CollectionBase, IUISerializable
		{
			internal UIControl m_owner;

			/// <summary>
			/// Initializes a new instance of the <see cref="UIBarItemCollection"/> class.
			/// </summary>
			/// <param name="owner">The <see cref="UIControl"/> that owns the collection</param>
			public UIBarItemCollection(UIControl owner)
			{
				m_owner = owner;
			}

			/// <summary>
			/// Returns the index of the specified child <see cref="UIBarItem"/>.
			/// </summary>
			/// <param name="child">A <see cref="UIBarItem"/> object located in the container</param>
			/// <returns>The index of the specified UIBarItem in the container</returns>
			public int GetChildIndex(UIBarItem child)
			{
				return List.IndexOf(child);
			}

			/// <summary>
			/// Returns the index of the specified item.
			/// </summary>
			/// <param name="value">A <see cref="UIBarItem"/></param>
			/// <returns>The index in the collection of the specified item</returns>
			public int IndexOf(UIBarItem value)
			{
				return List.IndexOf(value);
			}

			/// <summary>
			/// Determines whether the specified item is located in the collection or not.
			/// </summary>
			/// <param name="value">A <see cref="UIBarItem"/></param>
			/// <returns>Returns true if the collection contains the specified item; false otherwise</returns>
			public bool Contains(UIBarItem value)
			{
				return List.Contains(value);
			}

			/// <summary>
			/// Adds an item to the <see cref="UIBarItem"/> collection.
			/// </summary>
			/// <param name="value">The item to be added to the end of the collection</param>
			/// <returns>The position into which the new element was inserted.</returns>
			public int Add(UIBarItem value)
			{
				return List.Add(value);
			}

			/// <summary>
			/// Inserts an item into the <see cref="UIBarItem"/> collection at the specified index.
			/// </summary>
			/// <param name="index">The zero-based index at which item should be inserted</param>
			/// <param name="value">The Object to insert</param>
			public void Insert(int index, UIBarItem value)
			{
				List.Insert(index, value);
			}

			/// <summary>
			/// Removes a specific item from the collection.
			/// </summary>
			/// <param name="value">The item to remove from the collection</param>
			public void Remove(UIBarItem value)
			{
				List.Remove(value);
			}

			/// <summary>
			/// Gets or sets the item located at the specified index in the <see cref="UIBarItem"/> collection.
			/// </summary>
			public UIBarItem this[int index]
			{
				get
				{
					// Out-of-range reads return null and out-of-range writes are ignored; no
					// exception is thrown.
					if (index >= 0 && index < base.List.Count)
						return (UIBarItem)this.InnerList[index];
					else
						return null;
				}
				set
				{
					if (index >= 0 && index < base.List.Count)
						base.List[index] = value;
				}
			}

			/// <summary>
			/// Called when a new element has been inserted into the collection.
			/// </summary>
			/// <param name="index">index at which the new element was inserted</param>
			/// <param name="value">The element that was inserted</param>
			protected override void OnInsertComplete(int index, object value)
			{
				UIBarItem element = value as UIBarItem;
				if (element != null && m_owner != null)
					((UIBaseButtonBar)m_owner).OnButtonAdded(new UIBarItemEventArgs(element));
				base.OnInsertComplete(index, value);
			}

			/// <summary>
			/// Called when an element has been removed from the collection.
			/// </summary>
			/// <param name="index">index at which the element was removed</param>
			/// <param name="value">The element that was removed</param>
			protected override void OnRemoveComplete(int index, object value)
			{
				UIBarItem element = value as UIBarItem;
				if (element != null && m_owner != null)
					((UIBaseButtonBar)m_owner).OnButtonRemoved(new UIBarItemEventArgs(element));
				base.OnRemoveComplete(index, value);
			}

			/// <summary>
			/// Called when an element has been replaced in the collection.
			/// </summary>
			/// <param name="index">index at which the element was replaced</param>
			/// <param name="oldValue">The element that was replaced</param>
			/// <param name="newValue">The new element</param>
			protected override void OnSetComplete(int index, object oldValue, object newValue)
			{
				OnRemoveComplete(index, oldValue);
				OnInsertComplete(index, newValue);
				base.OnSetComplete(index, oldValue, newValue);
			}

			/// <summary>
			/// Called when the collection is about to be cleared. This process removes all objects.
			/// </summary>
			protected override void OnClear()
			{
				// Each element gets its removal notification before the list is emptied, because
				// CollectionBase.Clear does not call OnRemoveComplete per item.
				for (int i = 0; i < Count; i++)
				{
					if (InnerList[i] != null)
						OnRemoveComplete(i, InnerList[i]);
				}
				base.OnClear();
			}

			/// <summary>
			/// Disposes and Clears the collection
			/// </summary>
			internal void DisposeAndClear()
			{
				for (int i = 0; i < Count; i++)
				{
					if (InnerList[i] != null)
					{
						// The owner is notified first, which detaches the item, and only then is
						// the item disposed.
						OnRemoveComplete(i, InnerList[i]);

						UIBarItem element = InnerList[i] as UIBarItem;
						if (element != null)
							element.Dispose();
					}
				}
				InnerList.Clear();
			}

			/// <summary>
			/// Performs the XML-based deserialization of the object instance.
			/// </summary>
			/// <param name="reader">UIReader to read from.</param>
			public void ReadXml(UIReader reader)
			{
				// Reading replaces the contents. Existing items are disposed, not kept.
				DisposeAndClear();
				reader.ReadCollection(this, "BarItem", typeof(UIBarItem));
			}

			/// <summary>
			/// Performs the XML-based serialization of the object instance. 
			/// </summary>
			/// <example>
			/// <code>
			///	<![CDATA[ 
			///	<UIBaseButtonBar ...> 
			///		<Items> 
			///			<BarItem Image=".\Pictures\New.bmp" ImageIndex="0" Text="ToolBarButton1" />  
			///			<BarItem Image=".\Pictures\Print.bmp" ImageIndex="1" Style="ThemeName" Background="0xFFCCCCCC" Border="Width:1|Punch:0:0:0:0|Padding:0:0:0:0" Foreground="0xFF000000" Text="ToolBarButton2" TextAlignment="Center" PressedContentOffset="0" /> 
			///			<BarItem Image=".\Pictures\Cut.bmp" ImageIndex="2" Text="ToolBarButton3" /> 
			///			<BarItem Image=".\Pictures\Copy.bmp" ImageIndex="3" Text="ToolBarButton4" /> 
			///			<BarItem Image=".\Pictures\Paste.bmp" ImageIndex="4" Text="ToolBarButton5" /> 
			///		</Items>  
			///	</UIBaseButtonBar> ]]>
			/// </code>
			/// </example>
			/// <param name="writer">UIWriter to write to.</param>
			/// <param name="name">Name of root element of the colection</param>
			public void WriteXml(UIWriter writer, string name)
			{
				writer.WriteCollection(this, name, "BarItem", false);
			}
		}
		#endregion

		#region UIBarItemEventArgs

		/// <summary>
		/// Represents the method that will handle the event when an <see cref="UIBarItem"/> is added 
		/// to or removed from a <see cref="UIBaseButtonBar"/>.
		/// </summary>
		public delegate void UIBarItemEventHandler(object sender, UIBarItemEventArgs e);

		/// <summary>
		/// Contains data for the event an <see cref="UIBarItem"/> is added to or removed from a <see cref="UIBaseButtonBar"/>.
		/// </summary>
		public class UIBarItemEventArgs
		{
			private UIBarItem m_item;

			/// <summary>
			/// Initializes a new instance of the <see cref="UIBarItemEventArgs"/> class.
			/// </summary>
			/// <param name="element">The added or removed <see cref="UIBarItem"/>.</param>
			public UIBarItemEventArgs(UIBarItem element)
			{
				m_item = element;
			}

			/// <summary>
			/// The added or removed <see cref="UIBarItem"/>.
			/// </summary>
			public UIBarItem Item
			{
				get
				{
					return m_item;
				}
			}
		}
		#endregion

		#region enums
		internal enum Template
		{
			Item,
			LeftArrow,
			RightArrow,

			Count
		}

		internal enum CheckAction
		{
			Canceled,
			MouseDown,
			MouseUp,
		}
		#endregion

		#region fields

		/// <summary>
		/// Sentinel for "not scrolled". Every reader checks for it before using m_scrollPos as an
		/// offset.
		/// </summary>
		internal static int ResetedScrollPos = int.MinValue;

		internal TemplateList m_templates = new TemplateList((int)Template.Count);
		internal TextImageRelation m_textImageRelation = TextImageRelation.ImageBeforeText;
		internal System.Windows.Forms.Orientation m_orientation;
		private ImageListEx m_imageList;

		private Color m_imageTransparentColor = Color.Transparent;
		private int m_textImageSpacing = 0;

		internal int m_buttonSpacing = 0;
		internal int m_buttonSize = 0;

		internal int m_firstVisible = 0;

		internal int m_selectedIndex = -1;
		internal int m_separatorThickness = -1;
		internal Point m_originOffset = Point.Empty;
		internal int m_scrollPos = ResetedScrollPos;

		internal int m_focusedButton = -1;
		internal UIBarItem m_activeItem;
		internal UIBarItemCollection m_items;
		#endregion

		/// <summary>
		/// Initializes a new instance of the <see cref="UIBaseButtonBar"/> class.
		/// </summary>
		public UIBaseButtonBar()
			: this(null, null)
		{
		}

		internal UIBaseButtonBar(UIStyle style, string name)
			: base(style, name)
		{
		}

		#region Properties
		internal override ElementInternalFlags DefaultFlags()
		{
			return ElementInternalFlags.IsFocusable | 
				ElementInternalFlags.ClipContent | 
				ElementInternalFlags.ClipRoundedBounds | 
				ElementInternalFlags.IsTabStop;
		}

		protected override void Dispose(bool disposing)
		{
			// Items are disposed only on explicit disposal. The reference is dropped in both
			// paths.
			if (disposing && m_items != null)
				m_items.DisposeAndClear();
			m_items = null;
			base.Dispose(disposing);
		}

		internal override TemplateList Templates
		{
			get
			{
				return m_templates;
			}
		}

		/// <summary>
		/// Gets a <see cref="UIButton"/> control, which defines the visual appearance of an <see cref="UIBaseButtonBar"/> item.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content),
		Renvaren.UIElements.Design.FilterElement("Renvaren.UIElements.Design.FilterUIBaseButtonBarItemTemplate")]
		public UIButton ItemTemplate
		{
			get
			{
				UIButton button = (UIButton)m_templates[(int)Template.Item];
				if (button == null)
				{
					// The template is created lazily on first use and registered once. Any change
					// to it repaints the whole bar.
					button = OnCreateItemTemplate();
					button.IsFocusable = false;
					button.RegisterAsTemplate(this);
					button.Invalidated += new UIInvalidateEventHandler(ItemInvalidated);
					m_templates[(int)Template.Item] = button;
				}
				return button;
			}
		}

		protected internal override System.Drawing.Size DefaultSize
		{
			get { return new System.Drawing.Size(200, 30); }
		}

		/// <summary>
		/// Gets/Sets the size of the bar. Used when the bar size is not specified by the layout algorithm.
		/// </summary>
		public override System.Drawing.Size DesiredSize
		{
			get
			{
				// With a parent, the bar fills the container along its orientation and is 30 thick
				// across it.
				if (Parent != null)
				{
					System.Drawing.Size containerSize = Parent.ContentSize;
					if (m_orientation == System.Windows.Forms.Orientation.Horizontal)
						return new System.Drawing.Size(containerSize.Width, 30);
					return new System.Drawing.Size(30, containerSize.Height);
				}
				return base.DesiredSize;
			}
		}

		public override Alignment TextAlignment
		{
			get
			{
				return this.ItemTemplate.TextAlignment;
			}
			set
			{
				this.ItemTemplate.TextAlignment = value;
				base.TextAlignment = value;
			}
		}

		/// <summary>
		/// Indicates whether the buttons are aligned horizontally or vertically.
		/// </summary>
		[DefaultValue(System.Windows.Forms.Orientation.Horizontal)]
		public System.Windows.Forms.Orientation Orientation
		{
			get
			{
				return this.m_orientation;
			}
			set
			{
				if (m_orientation != value)
				{
					this.m_orientation = value;
					this.OnOrientationChanged();
					this.Rearrange();
				}
			}
		}

		/// <summary>
		/// Gets or sets the position of text and image relative to each other.
		/// </summary>
		public TextImageRelation TextImageRelation
		{
			get
			{
				return m_textImageRelation;
			}
			set
			{
				if (m_textImageRelation != value)
				{
					m_textImageRelation = value;
					this.ResetAutoSizeValue();
					Invalidate();
				}
			}
		}

		protected virtual bool ShouldSerializeTextImageRelation()
		{
			return m_textImageRelation != TextImageRelation.ImageBeforeText;
		}

		/// <summary>
		/// Specifies the <see cref="ImageListEx"/> that contains the images of the buttons.
		/// </summary>
		public Renvaren.Controls.ImageListEx ImageList
		{
			get
			{
				return m_imageList;
			}
			set
			{
				if (m_imageList != value)
				{
					ImageListEx imgList;
					// Items using the old bar list, or no list, follow the new one. Items with
					// their own list keep it.
					foreach (UIBarItem item in Items)
					{
						imgList = item.ImageList;
						if (imgList == null || imgList == m_imageList)
							item.ImageList = value;
					}
					m_imageList = value;
					ResetAutoSizeValue();
					Invalidate();
				}
			}
		}

		protected virtual bool ShouldSerializeImageList()
		{
			return (m_imageList != null) && (m_imageList.Images.Count > 0);
		}

		public virtual void ResetImageList()
		{
			if (m_imageList != null)
				m_imageList = null;
		}

		/// <summary>
		/// Gets or sets the amount of spacing between the image and text.
		/// </summary>
		[DefaultValue(0)]
		public int TextImageSpacing
		{
			get
			{
				return m_textImageSpacing;
			}
			set
			{
				if (m_textImageSpacing != value)
				{
					m_textImageSpacing = value;
					Invalidate();
				}
			}
		}

		/// <summary>
		/// Gets/Sets the transparent color of images in the bar.
		/// </summary>
		[DefaultValue("00FFFFFF")]
		public Color ImageTransparentColor
		{
			get
			{
				return m_imageTransparentColor;
			}
			set
			{
				if (value.IsEmpty)
					value = Color.Transparent;
				if (value != m_imageTransparentColor)
				{
					m_imageTransparentColor = value;
					ImageListEx imgList;
					foreach (UIBarItem item in Items)
					{
						imgList = item.ImageList;
						// The new colour reaches only items that share the bar's image list.
						if (imgList == m_imageList)
							item.ImageTransparentColor = value;
					}
					Invalidate();
				}
			}
		}
		
		/// <summary>
		/// Gets/Sets the thickness of separator lines between the buttons.
		/// </summary>
		public int SeparatorThickness
		{
			get
			{
				return m_separatorThickness;
			}
			set
			{
				if (m_separatorThickness != value)
				{
					m_separatorThickness = value;
					InvalidateContent();
				}
			}
		}

		protected virtual bool ShouldSerializeSeparatorThickness()
		{
			return m_separatorThickness != -1;
		}

		protected virtual UIButton OnCreateItemTemplate()
		{
			return new UIButton() { PressedContentOffset = 0 };
		}

		protected virtual void OnOrientationChanged()
		{
		}
		#endregion

		/// <summary>
		/// Returns the index of the button located at specified position.
		/// </summary>
		/// <param name="pt">The location of button in the BarItem units.</param>
		public virtual int GetItemAtPoint(Point pt)
		{
			System.Drawing.Size buttonsSize = ContentSize;
			Rectangle rect = new Rectangle(0, 0, buttonsSize.Width, buttonsSize.Height);

			int buttonCount = this.Items.Count;
			if (buttonCount <= 0)
				return -1;

			if (!rect.Contains(pt))
				return -1;

			int tmpMouse;
			int maxSize;

			if (this.Orientation == System.Windows.Forms.Orientation.Horizontal)
			{
				tmpMouse = pt.X;
				maxSize = rect.Width;
			}
			else
			{
				tmpMouse = pt.Y;
				maxSize = rect.Height;
			}

			// Repeats the rectangle check for the axis in use. For a point outside, this is
			// already excluded above.
			if (tmpMouse < 0 || tmpMouse >= maxSize)
				return -1;

			// Item positions are measured from the first visible item and shifted by the scroll
			// offset, matching how OnPaint places them. The sentinel value means no scroll offset
			// applies.
			int tmpLocation = this.FirstVisible.m_position;
			if (m_scrollPos != ResetedScrollPos)
				tmpLocation -= m_scrollPos;

			// The search starts at m_firstVisible, so items before it are never hit.
			for (int i = this.m_firstVisible; i < buttonCount; i++)
			{
				UIBarItem item = this.m_items[i];
				if (item.Visible)
				{
					int tmpLoc2 = item.m_position - tmpLocation;
					// The start is inclusive and the end exclusive, so a point on a shared edge
					// belongs to the later item.
					if (tmpLoc2 <= tmpMouse && tmpLoc2 + item.m_size > tmpMouse)
						return i;
				}
			}

			return -1;
		}

		protected UIBarItem FirstVisible
		{
			get
			{
				int count = this.Items.Count;
				if (count > 0)
				{
					// Clamps m_firstVisible into 0..count-1 as a side effect, so later readers of
					// the field see a valid index.
					if (this.m_firstVisible < 0)
						this.m_firstVisible = 0;
					else if (this.m_firstVisible >= count)
						this.m_firstVisible = count - 1;
					return this.Items[this.m_firstVisible];
				}
				return null;
			}
		}

		public void Invalidate(UIBarItem item)
		{
			if (item.Visible)
				InvalidateContent(GetBounds(item));
		}

		private void ItemInvalidated(object sender, UIInvalidateEventArgs e)
		{
			Invalidate();
		}

		protected virtual System.Drawing.Rectangle GetBounds(UIBarItem item)
		{
			UIBarItem firstVisItem = FirstVisible;
			if (firstVisItem != null)
			{
				// ResetedScrollPos (int.MinValue) marks "no scroll offset" and must be treated as
				// 0, never subtracted. Otherwise the arithmetic would overflow.
				int scrollPos = (m_scrollPos == ResetedScrollPos) ? 0 : m_scrollPos;

				if (m_orientation == System.Windows.Forms.Orientation.Horizontal)
					return new System.Drawing.Rectangle(item.m_position - firstVisItem.m_position + scrollPos, 0, item.m_size, ContentSize.Height);
				else
					return new System.Drawing.Rectangle(0, item.m_position - firstVisItem.m_position + scrollPos, ContentSize.Width, item.m_size);
			}
			return System.Drawing.Rectangle.Empty;
		}

		protected override void OnForegroundChanged(object sender, UITextEventArgs e)
		{
			this.m_templates.ResetDrawObjects(Renvaren.UIElements.Internals.DrawObjects.Flags.FontChanged);
			base.OnForegroundChanged(sender, e);
		}

		protected internal override void OnFontChanged(UIElement fontOwner, System.Drawing.Font font)
		{
			m_templates.ResetDrawObjects(Renvaren.UIElements.Internals.DrawObjects.Flags.FontChanged);
			base.OnFontChanged(fontOwner, font);
			Rearrange();
		}

		protected virtual void DrawItem(UIPaintEventArgs e, int index, UIBarItem item, System.Drawing.Rectangle rect, bool bChecked)
		{
			UIButton button = ItemTemplate;
			if (item.m_stateImages != null)
			{
				// Bar-wide text/image layout settings are pushed onto each item's images before
				// drawing.
				item.m_stateImages.TextImageRelation = m_textImageRelation;
				item.m_stateImages.TextImageSpacing = m_textImageSpacing;
			}

			// One template button draws every item. Its state images are swapped in for this item
			// and put back afterwards, so the template keeps its own images.
			UIStateIcons curImages = button.m_stateImages;
			button.m_stateImages = item.m_stateImages;
			button.Text = item.Text;
			button.Check = bChecked;
			button.Enabled = item.Enabled;
			button.DrawElement(e, rect.Location, rect.Size);

			button.m_stateImages = curImages;
		}

		protected override void ScaleElement(System.Drawing.SizeF factor, BoundsSpecified specified)
		{
			// A negative thickness is a "use default" marker and must not be scaled. Example:
			// factor 2 turns thickness 1 into 2 and spacing 5 into 10; 1.5 turns 3 into 4
			// (truncated).
			if (m_separatorThickness > 0)
				m_separatorThickness = (int)(m_separatorThickness * factor.Width);
			m_buttonSpacing = (int)(m_buttonSpacing * factor.Width);
			m_buttonSize = (int)(m_buttonSize * factor.Width);
			base.ScaleElement(factor, specified);
		}

		protected override void OnResize(System.Drawing.Size newCtrlSize)
		{
			base.OnResize(newCtrlSize);
			Rearrange();
		}

		internal virtual void Rearrange()
		{
			SetFlags(ElementInternalFlags.LayoutUpdated, true);
			InvalidateContent();
		}

		protected internal override void OnLayoutUpdated()
		{
			// While layout is suspended the LayoutUpdated flag stays set, so the work happens on a
			// later pass.
			if (!IsLayoutSuspended)
			{
				int position = 0;
				int count = Items.Count;
				if (count > 0)
				{
					// A fixed m_buttonSize stacks items at that size and ignores the content
					// length, so items may run past the visible area.
					if (m_buttonSize > 0)
					{
						foreach (UIBarItem item in Items)
						{
							if (item.Visible)
							{
								item.m_position = position;
								item.m_size = m_buttonSize;
								position += item.m_size + m_buttonSpacing;
							}
						}
					}
					else
					{
						// Layout runs along one axis only: the width for a horizontal bar, the
						// height for a vertical one. The other axis always spans the full content.
						int maxSize = (this.m_orientation == System.Windows.Forms.Orientation.Horizontal) ? this.ContentSize.Width : this.ContentSize.Height;

						int visAmount = 0;
						foreach (UIBarItem item in Items)
						{
							if (item.Visible)
								visAmount++;
						}

						// If every item is hidden, positions and sizes keep their previous values.
						if (visAmount > 0)
						{
							int buttonSize;
							int buttonSpacing;

							if (m_buttonSpacing > 0 && visAmount > 1)
							{
								buttonSpacing = m_buttonSpacing;
								// Divides what is left after the gaps evenly, rounding down.
								// Example: maxSize 200, 3 items, spacing 10 gives (200 - 20) / 3 =
								// 60.
								buttonSize = (maxSize - (visAmount - 1) * buttonSpacing) / visAmount;
								// Spreads the rounding remainder back over the gaps. With 200, 3
								// items and size 60: (200 - 180) / 2 = 10. This local value is
								// never read again; the placement loop below advances by
								// m_buttonSpacing.
								buttonSpacing = (maxSize - visAmount * buttonSize) / (visAmount - 1);
							}
							else
							{
								// With no spacing, or a single visible item, each item takes an
								// equal share. Any remainder goes to the last item below.
								buttonSize = maxSize / visAmount;
							}

							for (int i = 0, j = 0; i < count; i++)
							{
								UIBarItem item = Items[i];
								if (item.Visible)
								{
									item.m_position = position;
									// The last visible item stretches to the end of the content so
									// integer rounding leaves no empty strip. Example: maxSize
									// 100, 3 items gives sizes 33, 33, 34.
									item.m_size = (j < visAmount - 1) ? buttonSize : maxSize - position;
									position += item.m_size + m_buttonSpacing;
									j++;
								}
							}
						}
					}
					// The base layout runs only when items exist. The LayoutUpdated flag below is
					// cleared either way.
					base.OnLayoutUpdated();
				}
				SetFlags(ElementInternalFlags.LayoutUpdated, false);
			}
		}

		/// <summary>
		/// Resets the ScrollPos to ResetedScrollPos
		/// </summary>
		internal virtual void ResetScrollPos()
		{
			m_scrollPos = ResetedScrollPos;
		}

		private void DrawLine(UIPaintEventArgs e, Rectangle r, Color lineColor, SolidBrush lineBrush)
		{
			// Lines are clipped to the current draw clip before filling or blending.
			r.Intersect(this.ActualDrawObjects.ClipRectangle);
			if (lineBrush != null)
			{
				e.Graphics.FillRectangle(lineBrush, r);
			}
			else
			{
				e.VirtualBuffer.BlendRect(r, lineColor);
			}
		}

		protected override void OnPaint(UIPaintEventArgs e, System.Drawing.Rectangle rect)
		{
			int count = m_items != null ? m_items.Count : 0;
			Point location = rect.Location;

			m_originOffset = Point.Empty;

			if (m_items != null && count > 0)
			{
				System.Drawing.Rectangle clipRect = e.Clip.Rectangle;
				UIBarItem item;
				SolidBrush lineBrush = null;

				Color lineColor = BorderColor;
				int scrollPos = m_scrollPos == ResetedScrollPos ? 0 : m_scrollPos;
				
				// A negative m_separatorThickness means "use BorderOffset". 0 disables separators.
				int lineThickness = m_separatorThickness < 0 ? BorderOffset : m_separatorThickness;
				if (lineThickness > 0)
				{
					// Opaque colours, or drawing with no virtual buffer, use a GDI brush.
					// Translucent lines are alpha-blended into the virtual buffer instead (see
					// DrawLine).
					if (lineColor.A == 255 || e.VirtualBuffer == null)
					{
						lineBrush = new SolidBrush(lineColor);
					}
				}

				item = FirstVisible;

				// Items are culled against the part of the clip that lies inside the content
				// rectangle.
				clipRect.Intersect(rect);

				if (Orientation == System.Windows.Forms.Orientation.Horizontal)
				{
					// The origin is shifted so the first visible item lands at the scroll offset.
					// The result is kept in m_originOffset for later use.
					m_originOffset.X = scrollPos - item.m_position;
					int x = rect.X + m_originOffset.X;
					int y = rect.Y;
					int height = rect.Height;
					for (int i = 0; i < count; i++)
					{
						item = Items[i];
						if (item.Visible)
						{
							int itemX = x + item.m_position;
							// Items are laid out in increasing position, so once one starts past
							// the clip, none after it can be visible.
							if (itemX > clipRect.Right)
								break;
							if (itemX + item.m_size > clipRect.Left)
							{
								System.Drawing.Rectangle itemRect = new System.Drawing.Rectangle(itemX, y, item.m_size, height);

								DrawItem(e, i, item, itemRect, item.Check);

								// No separator follows the last item index. A hidden last item
								// still lets the item before it draw a line.
								if (lineThickness > 0 && i < count - 1)
								{
									// The separator lies inside the item's trailing edge,
									// overlapping its last lineThickness pixels rather than the
									// gap.
									itemRect = new System.Drawing.Rectangle(itemRect.Right - lineThickness, rect.Top, lineThickness, height);
									DrawLine(e, itemRect, lineColor, lineBrush);
								}
							}
						}
					}
				}
				else
				{
					m_originOffset.Y = scrollPos - item.m_position;
					int x = rect.X;
					int y = rect.Y + m_originOffset.Y;
					int width = rect.Width;
					for (int i = 0; i < count; i++)
					{
						item = Items[i];
						if (item.Visible)
						{
							int itemY = y + item.m_position;
							if (itemY > clipRect.Bottom)
								break;
							if (itemY + item.m_size > clipRect.Top)
							{
								System.Drawing.Rectangle itemRect = new System.Drawing.Rectangle(x, itemY, width, item.m_size);

								DrawItem(e, i, item, itemRect, item.Check);

								if (lineThickness > 0 && i < count - 1)
								{
									itemRect = new System.Drawing.Rectangle(itemRect.Left, itemRect.Bottom - lineThickness, width, lineThickness);
									DrawLine(e, itemRect, lineColor, lineBrush);
								}
							}
						}
					}
				}

				// The brush is created per paint and must be disposed here.
				if (lineBrush != null)
				{
					lineBrush.Dispose();
					lineBrush = null;
				}
			}
		}

		protected override void OnMouseDown(UIMouseEventArgs e)
		{
			// Any touch drops the scroll offset before hit-testing, so the hit test uses
			// unscrolled positions.
			ResetScrollPos();
			m_focusedButton = GetItemAtPoint(e.ContentLocation);
			// Disabled items are hit-tested but never become active.
			m_activeItem = (m_focusedButton >= 0 && this.Items[m_focusedButton].Enabled) ? this.Items[m_focusedButton] : null;
			if (m_activeItem != null)
			{
				OnItemChecked(m_focusedButton, CheckAction.MouseDown);
				Update();
			}
			base.OnMouseDown(e);
		}

		protected internal override void OnMouseUp(UIMouseEventArgs e)
		{
			if (m_activeItem != null)
			{
				int itemIndex = GetItemAtPoint(e.ContentLocation);
				// Releasing on a different item, or outside all items, cancels the press and marks
				// the up event as canceled.
				if (itemIndex < 0 || m_focusedButton != itemIndex)
				{
					e.UpEventCanceled = true;
					OnItemChecked(itemIndex, CheckAction.Canceled);
				}
				else
				{
					OnItemChecked(itemIndex, CheckAction.MouseUp);
				}
				// After a press, focus returns to the selected index, which derived classes may
				// update in OnItemChecked.
				m_focusedButton = m_selectedIndex;
				Update();
			}
			base.OnMouseUp(e);
		}

		internal virtual void OnItemPropertyChanged(UIBarItem item, BarItemPropertyName name)
		{
			switch (name)
			{
				case BarItemPropertyName.Visible:
					Rearrange();
					break;
				default:
					if (item.Visible && item.m_size > 0)
						Invalidate(item);
					break;
			}
		}

		internal virtual void OnItemChecked(int itemIndex, CheckAction action)
		{
		}

		protected override void OnKeyDown(System.Windows.Forms.KeyEventArgs e)
		{
			base.OnKeyDown(e);

			if (e.Handled)
				return;

			Keys code = e.KeyCode;
			if (code == Keys.Left)
			{
				// Left and Right move focus without wrapping, in either orientation. The key is
				// marked handled only when focus actually moves.
				if (m_focusedButton - 1 >= 0)
				{
					m_focusedButton--;
					e.Handled = true;
				}
			}
			else if (code == Keys.Right)
			{
				if (m_focusedButton + 1 < Items.Count)
				{
					m_focusedButton++;
					e.Handled = true;
				}
			}
			else if (code == Keys.Space || code == Keys.Return)
			{
				// Space and Return are consumed only when an item has focus. No action happens
				// here; derived classes would act on it.
				if (m_focusedButton >= 0 && m_focusedButton < this.Items.Count)
				{
					e.Handled = true;
				}
			}
		}

		protected override bool OnReadDescendantElement(UIReader reader, string elementName)
		{
			if (elementName == "Items")
			{
				this.Items.ReadXml(reader);
				return true;
			}
			return base.OnReadDescendantElement(reader, elementName);
		}

		protected override void OnWriteXml(UIWriter writer)
		{
			UIControl parent = Parent;
			base.OnWriteXml(writer);
			// Items are not written when the parent is a UITabPanel.
			if (Items.Count > 0 && !(parent is UITabPanel))
			{
				Items.WriteXml(writer, "Items");
			}
		}

		internal override void SetDefaultAppearance(UIElementAppearance p, UIStyle style)
		{
			base.SetDefaultAppearance(p, style);
			m_textAlignment = Alignment.Default;
		}

		/// <summary>
		/// Called when a button is added to the collection.
		/// </summary>
		/// <param name="e">Event arguments</param>
		protected internal virtual void OnButtonAdded(UIBarItemEventArgs e)
		{
			UIBarItem item = e.Item;
			// Only items without their own image list inherit the bar's list and transparent
			// colour.
			if (item.ImageList == null && m_imageList != null)
			{
				item.ImageList = m_imageList;
				item.ImageTransparentColor = m_imageTransparentColor;
			}
			item.SetParent(this);
			Rearrange();
		}

		/// <summary>
		/// Called when a button is removed from the collection.
		/// </summary>
		/// <param name="e">Event arguments</param>
		protected internal virtual void OnButtonRemoved(UIBarItemEventArgs e)
		{
			UIBarItem item = e.Item;
			// An item drops the image list only if it came from the bar, so an image list set by
			// the caller is kept.
			if (item.ImageList == m_imageList)
				item.ImageList = null;
			item.SetParent(null);
			Rearrange();
		}

		/// <summary>
		/// Gets a <see cref="UIBarItemCollection"/> that represents the items in the <see cref="UIBaseButtonBar"/>.
		/// </summary>
		[XmlIgnore, DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public UIBarItemCollection Items
		{
			get
			{
				if (m_items == null)
					m_items = new UIBarItemCollection(this);
				return m_items;
			}
		}
	}
}
