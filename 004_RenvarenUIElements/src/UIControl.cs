using System;
using System.Drawing;
using System.Xml.Serialization;
using System.ComponentModel;
using System.Windows.Forms;
using Renvaren.Drawing;
using Renvaren.UIElements.Controls;
using Renvaren.UIElements.Internals;

namespace Renvaren.UIElements
{
	/// <summary>
	/// Base class for UI controls
	/// </summary>
	public class UIControl: UIElement, IBindableElement
	{
		string m_text = string.Empty; // share empty strings
		static Brush m_defaultForeBrush;
		static Font m_defaultFont;

		/// <summary>
		/// Creates a new control with no style and no name
		/// </summary>
		public UIControl() : this(null, null)
		{
		}

		internal UIControl(Themes.UIStyle style, string name): base(style, name)
		{
		}
		#region Destruction

		/// <summary>
		/// Destructor
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				// Templates is read before the bindings are disposed.
				TemplateList templates = Templates;

				if (m_elementBindings != null)
				{
					m_elementBindings.CollectionChanged -= new CollectionChangeEventHandler(OnElementBindingsCollectionChanged);
					m_elementBindings.Dispose();
				}

				if (templates != null)
					templates.Dispose();
			}
			// References are cleared even when disposing is false, so a finalizer pass drops them
			// as well.
			m_elementBindings = null;
			m_dataContext = null;
			m_bindingContext = null;

			base.Dispose(disposing);
		}

		#endregion

		internal virtual TemplateList Templates
		{
			get { return null; }
		}

		#region Text
		/// <summary>
		/// Text of control
		/// </summary>
		[XmlIgnore]
		public virtual string Text
		{
			get { return m_text; }
			set
			{
				// Null and empty are different values here. Equal strings are compared
				// ordinally-by-culture via string.Compare and ignored, so setting the same text
				// raises no TextChanged and causes no repaint.
				if (m_text == null && value == null)
					return;
				else if (m_text != null && value != null && string.Compare(m_text, value) == 0)
					return;

				// The cached display text is cleared before the new text is stored so it is
				// rebuilt from the new value.
				m_displayText = null; 

				m_text = value;
				ResetAutoSizeValue();
				OnTextChanged(EventArgs.Empty);
				Invalidate();
			}
		}

		internal string m_displayText;

		/// <summary>
		/// Event fired after control text changed
		/// </summary>
		public event EventHandler TextChanged;

		/// <summary>
		/// Called after control text changed
		/// </summary>
		protected virtual void OnTextChanged(EventArgs e)
		{
			if (TextChanged != null)
				TextChanged(this, e);
		}
		#endregion
		
		#region Default Font and Color

		/// <summary>
		/// The default fore brush
		/// </summary>
		[XmlIgnore]
		public static Brush DefaultForeBrush
		{
			get
			{
				if (m_defaultForeBrush == null)
					m_defaultForeBrush = new SolidBrush(SystemColors.ControlText);
				return m_defaultForeBrush;
			}
		}
		/// <summary>
		/// The default font
		/// </summary>
		[XmlIgnore]
		public static Font DefaultFont
		{
			get
			{
				if (m_defaultFont == null)
					m_defaultFont = new Font("Tahoma", 9, FontStyle.Regular);
				return m_defaultFont;
			}
		}
		#endregion

		#region Font & Color

		internal bool HasOwnForeColor
		{
			get 
			{
				UIText text = m_baseAppearance.Normal.m_text;
				// Alpha zero means no own colour, so Transparent or an unset colour counts as
				// inherited.
				return text != null && text.ForeColor.A != 0;
			}
		}
		internal bool HasOwnFont
		{
			get 
			{
				UIText text = m_baseAppearance.Normal.m_text;
				// A font that is the shared default instance does not count as the control's own
				// font.
				return text != null && text.Font != null && text.Font != m_defaultFont;
			}
		}

		private int m_fontHeight;
		private WeakReference m_fontHeightLast;
		

		/// <summary>
		/// Foreground color
		/// </summary>
		[XmlIgnore]
		public Color ForeColor
		{
			get
			{ 
				// A transparent-flagged fore colour is inherited from the parent or, failing that,
				// from the container. With neither, the stored colour is returned as it is.
				if (m_baseAppearance.Normal.m_text.TransparentForeColor)
				{
					if (this.Parent != null)
						return this.Parent.ForeColor;
					else if (ElementContainer != null)
						return ElementContainer.ForeColor;
				}
				return m_baseAppearance.Normal.m_text.ForeColor;
			}
			set
			{ 
				// An empty colour means "use the default": the style's colour when the appearance
				// is cloned and a style text exists, otherwise Transparent.
				if (value.IsEmpty)
				{
					if (IsAppearanceCloned && StyleText != null)
						value = StyleText.ForeColor;
					else
						value = Color.Transparent;
				}
				if (m_baseAppearance.Normal.m_text.ForeColor != value)
				{
					ResetActualDrawObjects(DrawObjects.Flags.FontChanged);
					// Writing goes through GetClonedText, which clones the style appearance first
					// so the shared style object is never changed.
					GetClonedText(m_baseAppearance.Normal, ElementState.Normal).ForeColor = value;
					OnForeColorChanged();
					Invalidate();
				}
			}
		}

		/// <summary>
		/// Called when the foreground color changes
		/// </summary>
		protected virtual void OnForeColorChanged()
		{
		}

		/// <summary>
		/// Should the designer serialize the fore color property
		/// </summary>
		protected internal virtual bool ShouldSerializeForeColor()
		{
			if (IsAppearanceCloned)
			{
				UIText styleText = StyleText;
				Color styleForeColor = styleText != null ? styleText.ForeColor : Color.Transparent;
				return styleForeColor != this.m_baseAppearance.Normal.m_text.ForeColor;
			}
			else
				return false;
		}
		/// <summary>
		/// Resets the foreground color to default value
		/// </summary>
		public virtual void ResetForeColor()
		{
			if (IsAppearanceCloned)
			{
				UIText styleText = StyleText;
				ForeColor = styleText != null ? styleText.ForeColor : Color.Transparent;
			}
		}

		/// <summary>
		/// Foreground color of a shadow
		/// </summary>
		[XmlIgnore]
		public Color ForeShadow
		{
			get { return m_baseAppearance.Normal.m_text.ForeShadow; }
			set
			{ 
				if (value.IsEmpty)
					value = Color.Transparent;
				if (m_baseAppearance.Normal.m_text.ForeShadow != value)
				{
					ResetActualDrawObjects(DrawObjects.Flags.FontChanged);
					GetClonedText(m_baseAppearance.Normal, ElementState.Normal).ForeShadow = value;
					OnForeColorChanged();
					Invalidate();
				}
			}
		}
		/// <summary>
		/// Should the designer serialize the fore shadow property
		/// </summary>
		protected virtual bool ShouldSerializeForeShadow()
		{
			if (IsAppearanceCloned)
			{
				UIText styleText = StyleText;
				Color styleForeShadow = styleText != null ? styleText.ForeShadow : Color.Transparent;
				return styleForeShadow != m_baseAppearance.Normal.m_text.ForeShadow;
			}
			else
				return false;
		}
		/// <summary>
		/// Resets the fore shadow color to default value
		/// </summary>
		public virtual void ResetForeShadow()
		{
			if (IsAppearanceCloned)
			{
				UIText styleText = StyleText;
				ForeShadow = styleText != null ? styleText.ForeShadow : Color.Transparent;
			}
		}

		/// <summary>
		/// Foreground font
		/// </summary>
		[XmlIgnore]
		public virtual Font Font
		{
			get 
			{ 
				Font result = null;
				if (m_baseAppearance.Normal.m_text.Font == null)
				{
					// With no font of its own, the control uses the parent's font and copies the
					// parent's height straight into the cache. This returns early and skips the
					// stale-cache check below.
					if (this.Parent != null)
					{
						result = Parent.Font;
						m_fontHeight = Parent.FontHeight;
						return result;
					}
					else if (ElementContainer != null)
						result = ElementContainer.Font;
					if (result == null)
						result = DefaultFont;
				}
				else
					result = m_baseAppearance.Normal.m_text.Font;

				// The cached height is only valid for the font it was measured with.
				// m_fontHeightLast holds that font weakly, so if it was collected or a different
				// font is now resolved, the cache is cleared and FontHeight measures again.
				if (m_fontHeight != 0 && (m_fontHeightLast == null ||
					!m_fontHeightLast.IsAlive || m_fontHeightLast.Target != result))
					m_fontHeight = 0;

				return result;
			}
			set
			{
				// Draw objects are reset even when the font is equal; only a real change clears
				// the height cache and raises OnFontChanged.
				ResetActualDrawObjects(DrawObjects.Flags.FontChanged);
				if (!EqualFonts(m_baseAppearance.Normal.m_text.Font, value))
				{
					GetClonedText(m_baseAppearance.Normal, ElementState.Normal).Font = value;
					m_fontHeight = 0;
					m_fontHeightLast = null;

					OnFontChanged(this, value);
					Invalidate();
				}
			}
		}

		internal static bool EqualFonts(Font a, Font b)
		{
			// Reference equality covers the both-null case and the same instance; value equality
			// covers two Font objects that compare equal.
			if ((a == null && b == null) || (a == b))
				return true;
			if (a != null && b != null && a.Equals(b))
				return true;
			return false;
		}

		/// <summary>
		/// Called after font changed
		/// </summary>
		protected internal virtual void OnFontChanged(UIElement fontOwner, Font font)
		{
			ResetAutoSizeValue();
		}
		/// <summary>
		/// Should the designer serialize the font property
		/// </summary>
		protected internal virtual bool ShouldSerializeFont()
		{
			return m_baseAppearance.Normal.m_text.Font != null;
		}
		/// <summary>
		/// Resets the fore font to default value
		/// </summary>
		public virtual void ResetFont()
		{
			Font = null;
			m_fontHeight = 0;
			m_fontHeightLast = null;
		}

		/// <summary>
		/// Sets the text appearance to the appearance of the parent
		/// </summary>
		public void UseParentsTextAppearance()
		{
			if (!CloneElementStyle(m_baseAppearance))
				ResetActualDrawObjects(DrawObjects.Flags.FontChanged);
			UIAppearance.ResetText(m_baseAppearance.Normal);
			UIAppearance.ResetText(m_baseAppearance.Disabled);
			UIAppearance.ResetText(m_baseAppearance.Focused);
			UIAppearance.ResetText(m_baseAppearance.Pressed);
			if (Parent != null)
				TextAlignment = Parent.TextAlignment;
		}

		/// <summary>
		/// Foreground color used for drawing the control
		/// </summary>
		protected internal Color DrawForeColor { get { return ActualDrawObjects.ForeColor; } }
		/// <summary>
		/// Foreground brush used for drawing the control
		/// </summary>
		protected internal SolidBrush DrawForeBrush { get { return ActualDrawObjects.ForeBrush; } }
		/// <summary>
		/// Foreground font of control
		/// </summary>
		protected internal Font DrawFont { get { return ActualDrawObjects.Font; } }
		#endregion

		#region TextAlignment
		internal Alignment m_textAlignment = Alignment.HCenter | Alignment.VCenter;

		/// <summary>
		/// Text alignment
		/// </summary>
		[XmlIgnore]
		public virtual Alignment TextAlignment
		{
			get { return m_textAlignment; }
			set 
			{ 
				if (m_textAlignment != value)
				{
					m_textAlignment = value;
					// During style initialisation or application no repaint is requested; the
					// style pass is expected to repaint afterwards.
					if (!HasFlags(ElementInternalFlags.StyleInitialized | ElementInternalFlags.StyleApplying))
						Invalidate();
				}
			}
		}

		/// <summary>
		/// Should the designer serialize the TextAlignment property
		/// </summary>
		protected bool ShouldSerializeTextAlignment()
		{
			return this.Style.m_textAlignment != TextAlignment;
		}
		/// <summary>
		/// Resets the text alignment to default value
		/// </summary>
		public void ResetTextAlignment()
		{
			TextAlignment = Style.m_textAlignment;
		}
		#endregion

		#region Text Methods
		/// <summary>
		/// Returns the height of the control's font
		/// </summary>
		[System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
		public int FontHeight
		{
			get 
			{ 
				if (m_fontHeight == 0)
				{
					// A positive height from the text appearance is trusted and cached against
					// that font. Zero or less falls through to measuring "Q" with the resolved
					// font, and that measurement can also be zero when no graphics are available.
					if ((m_fontHeight = m_baseAppearance.Normal.m_text.FontHeight(ElementContainer)) > 0)
						m_fontHeightLast = new WeakReference(m_baseAppearance.Normal.m_text.Font);
					else
					{
						Font font = Font;
						if (font == null)
							font = DefaultFont;
						m_fontHeightLast = new WeakReference(font);
						m_fontHeight = MeasureString("Q", font).Height;
					}
				}
				return m_fontHeight; 
			}
		}

		/// <summary>
		/// Calculates the line width of string
		/// </summary>
		public Size MeasureString(string str)
		{
			Font font = Font;
			return MeasureString(str, font != null ? font : DefaultFont);
		}

		private Size MeasureString(string str, Font font)
		{
			// When there is no container of its own, the parent chain is walked until some
			// ancestor reports one; the loop body is empty because all the work happens in the
			// loop header.
			UIElementControl ec = ElementContainer;
			if (ec == null)
				for (UIElement p = Parent; ec == null && p != null; ec = p.ElementContainer, p = p.Parent)
					;

			if (ec != null && !ec.IsDisposed)
			{
				using (Graphics gr = ec.CreateGraphics())
					return GraphicsEx.MeasureString(gr, str, font, false);
			}
			else
			{		
				// With no live container, a screen graphics object is used for measuring. If it
				// gives no Graphics, the result is Size.Empty, so callers must handle a zero size.
				using (ScreenGraphics gx = new ScreenGraphics())
				{
					if (gx != null && gx.Graphics != null)
						return GraphicsEx.MeasureString(gx.Graphics, str, font, false);
				}
				return Size.Empty;
			} 
		}
		/// <summary>
		/// Calculates the line width of string
		/// </summary>
		public Size MeasureString(Graphics gr, string str, int maxWidth)
		{
			Font font = Font;
			return GraphicsEx.MeasureString(gr, str, font != null ? font : DefaultFont, maxWidth);
		}

		/// <summary>
		/// Calculates the line width of string
		/// </summary>
		public Size MeasureString(Graphics gr, string str)
		{
			Font font = Font;
			return GraphicsEx.MeasureString(gr, str, font != null ? font : DefaultFont, false);
		}


		/// <summary>
		/// Draws a formated text
		/// </summary>
		/// <param name="gx">Graphics to draw on</param>
		/// <param name="txt">Text to draw</param>
		/// <param name="rect">Bounding rectangle</param>
		/// <param name="foreBrush">Foreground brush</param>
		protected void DrawString(Graphics gx, string txt, Rectangle rect, Brush foreBrush)
		{
			ActualDrawObjects.DrawString(this, gx, txt, rect, foreBrush, m_textAlignment);
		}

		/// <summary>
		/// Draws a formated text
		/// </summary>
		/// <param name="gx">Graphics to draw on</param>
		/// <param name="txt">Text to draw</param>
		/// <param name="rect">Bounding rectangle</param>
		/// <param name="drawOptions">DrawStringOptions</param>
		protected void DrawString(Graphics gx, string txt, Rectangle rect, DrawStringOptions drawOptions)
		{
			ActualDrawObjects.DrawString(this, gx, txt, rect, m_textAlignment, drawOptions);
		}
		/// <summary>
		/// Draws a formated text
		/// </summary>
		/// <param name="gx">Graphics to draw on</param>
		/// <param name="txt">Text to draw</param>
		/// <param name="rect">Bounding rectangle</param>
		protected void DrawString(Graphics gx, string txt, Rectangle rect)
		{
			ActualDrawObjects.DrawString(this, gx, txt, rect, m_textAlignment, DrawStringOptions.None);
		}
		#endregion

		#region Appearance
		internal UIText GetClonedText(UIAppearance a, ElementState state)
		{
			// The first write to any state clones the whole style appearance, and the state's
			// appearance is then looked up again in the cloned copy because the argument referred
			// to the shared one.
			if (!HasFlags(ElementInternalFlags.AppearanceCloned))
			{
				CloneElementStyle(m_baseAppearance);
				a = m_baseAppearance.ValidAppearance(state);
			}
			else if (a == null)
				a = m_baseAppearance.ValidAppearance(state);

			if (a.m_text != null)
				return a.m_text;

			// A missing UIText is created on demand and hooked to OnForegroundChanged, so later
			// property edits invalidate the draw objects.
			ResetActualDrawObjects(DrawObjects.Flags.FontChanged);
			a.m_text = new UIText();
			a.m_text.PropertyChanged += new UITextEventHandler(OnForegroundChanged);
			return a.m_text;
		}

		internal void SetClonedText(ElementState state, UIText newTxt)
		{
			CloneElementStyle(m_baseAppearance);
			UIAppearance a = m_baseAppearance.ValidAppearance(state);
			a.m_text = newTxt;
			// The handler is attached only when the text has none yet, so assigning the same
			// UIText twice does not subscribe it twice.
			if (!newTxt.HasPropertyChangedEvent)
				newTxt.PropertyChanged += new UITextEventHandler(OnForegroundChanged);
			ResetActualDrawObjects(DrawObjects.Flags.FontChanged);
			Invalidate();
		}

		internal void ResetText(ElementState state)
		{
			if (HasFlags(ElementInternalFlags.AppearanceCloned))
			{
				ResetActualDrawObjects(DrawObjects.Flags.FontChanged);
				// Reset copies the style's text for that state when there is one, otherwise it
				// clears the text. Nothing happens while the appearance is still shared with the
				// style.
				m_baseAppearance.SetTextFromStyle(state);
			}
		}

		/// <summary>
		/// Called when a text appearance property changes
		/// </summary>
		protected virtual void OnForegroundChanged(object sender, UITextEventArgs e)
		{
			ResetActualDrawObjects(DrawObjects.Flags.FontChanged);
			Invalidate();
		}

		#region Focused
		/// <summary>
		/// Foreground color when the control is in focus
		/// </summary>
		[System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
		public Color FocusedForeColor
		{
			get
			{
				UIText t = UIAppearance.GetText(m_baseAppearance.Focused);
				if (t == null)
					return ForeColor;
				return t.ForeColor;
			}
			set
			{ 
				// Setting the current effective colour does nothing, which avoids cloning the
				// appearance just to store an unchanged value.
				if (this.FocusedForeColor != value)
					FocusedText.ForeColor = value;
			}
		}
		/// <summary>
		/// Gets or sets the text of whole UIControl when is in focus
		/// </summary>
		[XmlIgnore]
		[System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Content)]
		public UIText FocusedText
		{
			get { return GetClonedText(m_baseAppearance.Focused, ElementState.Focused); }
			set { SetClonedText(ElementState.Focused, value); }
		}
		/// <summary>
		/// Should the designer serialize the FocusedText property
		/// </summary>
		protected virtual bool ShouldSerializeFocusedText()
		{
			return m_baseAppearance.TextChanged(ElementState.Focused);
		}
		/// <summary>
		/// Resets the Focused text appearance
		/// </summary>
		public void ResetFocusedText()
		{
			ResetText(ElementState.Focused);
		}
		#endregion

		#region Disabled
		/// <summary>
		/// Gets or sets the text of whole UIControl when is disabled
		/// </summary>
		[XmlIgnore]
		[System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Content)]
		public UIText DisabledText
		{
			get { return GetClonedText(m_baseAppearance.Disabled, ElementState.Disabled); }
			set { SetClonedText(ElementState.Disabled, value); }
		}
		/// <summary>
		/// Should the designer serialize the DisabledText property
		/// </summary>
		protected virtual bool ShouldSerializeDisabledText() 
		{ 
			return m_baseAppearance.TextChanged(ElementState.Disabled);
		}
		/// <summary>
		/// Resets the disabled text appearance
		/// </summary>
		public void ResetDisabledText()
		{
			ResetText(ElementState.Disabled);
		}
		/// <summary>
		/// Foreground color when control is disabled
		/// </summary>
		[System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
		public Color DisabledForeColor
		{
			get
			{
				UIText t = UIAppearance.GetText(m_baseAppearance.Disabled);
				if (t == null)
					return ForeColor;
				return t.ForeColor;
			}
			set
			{ 
				if (this.DisabledForeColor != value)
					DisabledText.ForeColor = value;
			}
		}
		#endregion
		#endregion

		#region Style
		/// <summary>
		/// Applies the UI style
		/// </summary>
		/// <param name="style">UI style to apply</param>
		protected internal override void OnApplyStyle(Renvaren.UIElements.Themes.UIStyle style)
		{
			TextAlignment = style.m_textAlignment;
			base.OnApplyStyle(style);
		}
		#endregion

		#region Binding

		/// <summary>
		/// Gets or sets data context
		/// </summary>
		[System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
		public virtual object DataContext 
		{ 
			get
			{
				if (m_dataContext != null)
					return m_dataContext;
				if (Parent != null)
					return Parent.GetDataContext();
				return null;
			}
			set { SetDataContext(value, false); }
		}

		/// <summary>
		/// Should the designer serialize the DataContext property
		/// </summary>
		protected virtual bool ShouldSerializeDataContext() { return m_dataContext != null; } 

		/// <summary>
		/// Resets the DataContext to the default value.
		/// </summary>
		public virtual void ResetDataContext() 
		{
			DataContext = null;
		}

		object m_dataContext;

		/// <summary>
		/// Gets the Data Context
		/// </summary>
		protected virtual object GetDataContext()
		{
			return DataContext;
		}

		private void SetDataContext(object value, bool force)
		{
			if (m_dataContext != value || force)
			{
				m_dataContext = value;
				ResetAutoSizeValue();
				SetFlags(ElementInternalFlags.LayoutUpdated, true);
				// With no BindingContext yet, the new value is only stored and nothing is
				// notified. OnBindingContextChanged later re-applies it with force set.
				if (this.BindingContext != null)
				{
					OnDataContextChanged(EventArgs.Empty);
					Invalidate();
				}
			}
		}

		ElementBindingsCollection m_elementBindings;

		/// <summary>
		/// Gets or sets Data bindings 
		/// </summary>
		[XmlIgnore]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public ElementBindingsCollection DataBindings
		{
			get 
			{
				if (m_elementBindings == null)
				{
					m_elementBindings = new ElementBindingsCollection(this);
					m_elementBindings.CollectionChanged +=new CollectionChangeEventHandler(OnElementBindingsCollectionChanged);
				}
				return m_elementBindings; 
			} 
		}

		/// <summary>
		/// Should the designer serialize the DataBindings property
		/// </summary>
		protected virtual bool ShouldSerializeDataBindings() 
		{ 
			return m_elementBindings != null && m_elementBindings.Count > 0;
		}


		BindingContext m_bindingContext;

		/// <summary>
		/// Gets the Binding Context
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public virtual BindingContext BindingContext
		{
			get
			{
				if (m_bindingContext != null)
					return m_bindingContext;
				if (Parent != null)
				{
					// A template and a non-template element do not share a context. When this
					// control and its parent differ in IsTemplate, the control gets its own new
					// BindingContext through the setter, which raises OnBindingContextChanged.
					if (IsTemplate == Parent.IsTemplate)
						return Parent.BindingContext;
					else
					{
						if (m_bindingContext == null)
						{
							BindingContext context = new BindingContext();
							this.BindingContext = context;
							return context;
						}
					}
				}
				// Non-templates fall back to the container's context. A template with no parent
				// and no context of its own returns null.
				if (!IsTemplate && ElementContainer != null)
					return ElementContainer.BindingContext;
				return m_bindingContext;
			}
			set 
			{ 
				if (m_bindingContext!= value)
				{
					m_bindingContext = value;
					OnBindingContextChanged(EventArgs.Empty);
				}
			}
		}
		
		/// <summary>
		/// Returns element client area
		/// </summary>
		protected internal virtual Rectangle GetElementArea(UIElement element)
		{
			Rectangle rect = ContentRectangle;
			return new Rectangle(0, 0, rect.Width, rect.Height);
		}
			
		/// <summary>
		/// Called after the datacontext has changed.
		/// </summary>
		/// <param name="e">An EventArgs that contains the event data.</param>
		protected virtual void OnDataContextChanged(EventArgs e)
		{
			UpdateBindings();

			if (this is UIPanel)
			{
				object panelDataContext = DataContext;
				UIPanel panel = this as UIPanel;

				UIElement.UIElementCollection elements = panel.Children;                
				if (elements != null)
				{
					for (int i = 0; i < elements.Count; i++)
					{
						UIControl child = elements[i] as UIControl;
						// Only children that inherit this panel's context are notified. A child
						// with its own DataContext returns a different object and is skipped.
						if (child != null && child.DataContext == panelDataContext)                        
							child.OnDataContextChanged(e);
					}
				}
			}  
		}
		
		/// <summary>
		/// Called after the BindingContext has changed.
		/// </summary>
        public event EventHandler BindingContextChanged;

		bool m_bBindingContextChanging;

		/// <summary>
		/// Called after the BindingContext has changed.
		/// </summary>
		/// <param name="e">An EventArgs that contains the event data.</param>
		protected internal virtual void OnBindingContextChanged(EventArgs e)
		{
			// m_bBindingContextChanging guards against recursion: SetDataContext, UpdateBindings
			// and the child notifications can lead back here, and a nested call returns without
			// doing anything.
			if (m_bBindingContextChanging)
				return;
			m_bBindingContextChanging = true;
			// A forced reset makes SetDataContext re-run its side effects even though the value is
			// the same, so bindings rebind against the new context.
			if (m_dataContext != null)
				SetDataContext(m_dataContext, true);
			UpdateBindings();

			if (BindingContextChanged != null)
				BindingContextChanged(this, e);

			if (this is UIPanel)
			{
				UIPanel panel = this as UIPanel;
				UIElement.UIElementCollection elements = panel.Children;                
				if (elements != null)
				{
					for (int i = 0; i < elements.Count; i++)
					{
						UIControl child = elements[i] as UIControl;
						if (child != null)                        
							child.OnParentBindingContextChanged(e);
					}
				}
			}

			m_bBindingContextChanging = false;
		}

		/// <summary>
		/// Called after the BindingContext of Parent has changed.
		/// </summary>
		/// <param name="e">An EventArgs that contains the event data.</param>
		protected internal virtual void OnParentBindingContextChanged(EventArgs e)
		{
			// Only children that inherit their context react; a child with its own explicit
			// BindingContext keeps it when the parent's context changes.
			if (m_bindingContext == null)
				OnBindingContextChanged(e);
		}

		void OnElementBindingsCollectionChanged(object sender, CollectionChangeEventArgs e)
		{
			object dataContext = DataContext;
			if (dataContext != null)
			{
				// A binding added while a data context exists is bound to it at once. Bindings
				// added with no context wait for UpdateBindings.
				if (e.Action == CollectionChangeAction.Add && e.Element is ElementBinding)
					((ElementBinding)e.Element).BindTo(dataContext);
			}
		}

		/// <summary>
		/// Called when [parent changed].
		/// </summary>
		/// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
		protected override void OnParentChanged(EventArgs e)
		{
			if (ElementContainer != null)
				OnParentBindingContextChanged(e);
			base.OnParentChanged (e);
		}

		/// <summary>
		/// Updates the bindings.
		/// </summary>
		private void UpdateBindings()
		{
			if (m_elementBindings != null)
				m_elementBindings.UpdateDataBindings(DataContext);
		}
		#endregion
		#region validation

		/// <summary>
		/// Occurs when the control is validating.
		/// </summary>
		public event CancelEventHandler Validating;

		/// <summary>
		/// Occurs when the control is finished validating.
		/// </summary>
		public event EventHandler Validated;

		internal bool m_fSkipValidation;

		/// <summary>
		/// Called when [lost focus].
		/// </summary>
		protected internal override void OnLostFocus()
		{
			base.OnLostFocus ();
			DoValidation();
		}
		/// <summary>
		/// Performs validation.
		/// </summary>
		internal bool DoValidation()
		{
			// m_fSkipValidation is a reentrancy guard: Focus() or a Validating handler can move
			// focus and raise OnLostFocus again, and the flag makes that nested call return true
			// at once instead of validating twice.
			if (!m_fSkipValidation)
			{
				m_fSkipValidation = true;
				try
				{
					if (Validating != null)
					{
						CancelEventArgs ev = new CancelEventArgs();
						Validating(this, ev);
						if (ev.Cancel)
						{
							// When validation is cancelled, the element that already took focus
							// gets its skip flag set, so its own lost-focus validation does not
							// run when Focus() pulls focus back to this control.
							UIControl  fe = ElementContainer != null ? ElementContainer.FocusedElement as UIControl : null;
							if (fe != null)
								fe.m_fSkipValidation = true;
							Focus();
							if (fe != null)
								fe.m_fSkipValidation = false;
							// The flag is cleared before returning false so this control validates
							// again the next time it loses focus; the finally block clears it a
							// second time with the same result.
							m_fSkipValidation = false;
							return false;
						}
					}
					// The flag stays set while Validated runs, so a handler that moves focus
					// cannot start a second validation of this control.
					m_fSkipValidation = true;
					if (Validated != null)
						Validated(this, EventArgs.Empty);
				}
				finally
				{
					m_fSkipValidation = false;
				}
			}
			return true;
		}
		#endregion
		#region private
		internal override void ResetChildrenDrawObject(DrawObjects.Flags flags)
		{
			TemplateList templates = Templates;
			if (templates != null)
				templates.ResetDrawObjects(flags);
		}

		internal override void SetDefaultAppearance(UIElementAppearance p, Themes.UIStyle style)
		{
			UIAppearance.SetForeColor(ref p.Disabled, style.Colors.DisabledText);
			// Alignment goes back to centred both ways, the same value the field starts with.
			m_textAlignment = Alignment.HCenter | Alignment.VCenter;
		}
  
		internal override void AddAppearanceEvents(UIAppearance appearance)
		{
			if (appearance != null)
			{
				UIText text = appearance.m_text;
				if (text != null && !text.HasPropertyChangedEvent)
					text.PropertyChanged += new UITextEventHandler(this.OnForegroundChanged);
			}
			base.AddAppearanceEvents (appearance);
		}
		internal override void RemoveAppearanceEvents(UIAppearance appearance)
		{
			if (appearance != null)
			{
				UIText text = appearance.m_text;
				if (text != null && text.HasPropertyChangedEvent)
					text.PropertyChanged -= new UITextEventHandler(this.OnForegroundChanged);
			}
			base.RemoveAppearanceEvents (appearance);
		}

		/// <summary>
		/// Reads the Xml definition.
		/// </summary>
		/// <param name="reader">An UIReader to deserialize from.</param>
		protected override void OnReadXml(UIReader reader)
		{
			m_displayText = null;

			string str;
			if ((str = reader["TextAlignment"]) != null)
				TextAlignment = (Alignment)Enum.Parse(typeof(Alignment), str, true);
			// An empty or missing Text attribute leaves the current text as it is; the writer
			// below omits empty text, so the two sides match.
			if (!string.IsNullOrEmpty(str = reader.GetAttribute("Text")))
				Text = str;
			// Existing bindings are cleared before base reading, because Binding child elements
			// are added to DataBindings again as they are read.
			if (m_elementBindings != null)
				m_elementBindings.Clear();
			base.OnReadXml(reader);
		}
		/// <summary>
		/// Called when try to deserialize descendant element.
		/// </summary>
		/// <param name="reader">An UIReader to deserialize from.</param>
		/// <param name="elementName">An name of an element to be deserialized.</param>
		protected override bool OnReadDescendantElement(UIReader reader, string elementName)
		{
			bool bReaded = base.OnReadDescendantElement(reader, elementName);
			if (!bReaded)
			{
				if (elementName == "Text")
				{
					string name = reader["Name"];
					// The state loop relies on ElementState running from Normal to Pressed with
					// values that index txtNames.
					for (ElementState i = ElementState.Normal; i <= ElementState.Pressed; i++)
					{
						if (name == Themes.UIStyle.txtNames[(int)i])
						{
							UIText text = new UIText(reader);
							SetClonedText(i, text);
							return true;
						}
					}
					// A Text element whose name matches no state is applied as a named property of
					// this control.
					return reader.SetProperty(this, name);
				}
				if (elementName == "Binding")
				{
					ElementBinding eb =  new ElementBinding(reader);
					DataBindings.Add(eb);
					return true;
				}
			}
			return bReaded;
		}
		/// <summary>
		/// Writes the Xml definition.
		/// </summary>
		/// <param name="writer">An UIWriter to serialize to.</param>
		protected override void OnWriteXml(UIWriter writer)
		{
			if (ShouldSerializeTextAlignment())
				writer.WriteAttributeString("TextAlignment", m_textAlignment.ToString());
			if (!string.IsNullOrEmpty(m_text))
				writer.WriteAttributeString("Text", m_text);
			base.OnWriteXml(writer);

			if (m_elementBindings != null && m_elementBindings.Count > 0)
				writer.WriteCollection(m_elementBindings, null, "Binding", false);
		}
		#endregion
	}
}
