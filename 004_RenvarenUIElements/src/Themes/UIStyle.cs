using System;
using System.Drawing;
using System.Collections.Generic;
using Renvaren.UIElements.Internals;
using System.Xml;
using System.ComponentModel;
using Renvaren.Drawing;

namespace Renvaren.UIElements.Themes
{
	/// <summary>
	/// UIStyle provides information for users to create more sophisticated visual appearance, and to repeatedly
	/// distribute it on different objects of the same type.
	/// <para>An element style, or just UIStyle, defines a common visual appearance of an element in several states.
	/// An application element theme then uses it to create actual
	/// appearances for all UIElement objects in the application.
	/// </para><para>Characteristics of UIStyle
	/// UIStyle is a feature that makes creating a uniform appearance for the whole application element theme very easy.
	/// It is defined within the application element theme as a list of the properties that concern the style of an element.    
	/// When the application element theme is activated, UIStyle definitions are used to form actual UIElementAppearance objects 
	/// for all UIElement objects that are styled properly. At this moment, a UIElementAppearance object 
	/// is created for every UIElement from its UIStyle. The UIStyle and UITheme are kept as names or references 
	/// within UIElement, and are used to calculate the appearance of UIElement according to theme each 
	/// time it is drawn.</para>
	/// </summary>
	public class UIStyle : UIBaseStyle
	{
		///<summary>
		/// Determines the current thickness of the border that surrounds UIElement object.
		/// Values can be assigned either in absolute dimensions of universal measure, or in relative dimensions of the Device Independent Pixel.
		/// </summary>
		///<remarks>
		/// <b>Note</b>: You can set the Padding property using either one or two values of the <see cref="Renvaren.Drawing.Thickness"/> structure.
		/// </remarks>
		/// <example>
		/// [C#]
		/// <code>
		/// // when we only need to set only one value, for the padding from left side, when all sides should have the same padding:
		/// uiElement.Padding = new Thickness(5);
		/// 
		/// // if we want to set horizontal and vertical paddings:
		/// uiElement.Padding = new Thickness(5, 7);
		/// 
		/// // but when we need to set each padding separately:
		/// uiElement.Padding = new Thickness(5, 7, 11, 13);
		/// </code>
		/// </example>
		///<seealso cref="Renvaren.Drawing.Thickness"/>
		///<seealso cref="AdvancedProperties_Appearance_Dimensions"/>
		///<seealso cref="UIGridStyle.FixCellPadding"/>
		internal Thickness m_padding = Thickness.Empty;

		/// <summary>
		/// Gets or sets the size of the <see cref="UIElement"/>.
		/// </summary>
		/// Values can be assigned either in absolute dimensions of universal measure, or in relative dimensions of the Device Independent Pixel. 
		/// <seealso cref="AdvancedProperties_Appearance_Dimensions"/>
		internal Size Size = Size.Empty;

		///<summary>
		///Determines the horizontal alignment of additional content of the UIElement.
		///</summary>
		///<seealso cref="Renvaren.Drawing.TextBehavior"/>
		///<seealso cref="Renvaren.Drawing.TextGaps"/>
		///<seealso cref="Renvaren.Drawing.Alignment"/>
		internal Alignment m_textAlignment = Alignment.Center | Alignment.Top;

		///<summary>
		/// Sets which corners are rounded by the radius set in RoundedCornerRadius.
		/// Default value is <see cref="RoundedCornerStyles.All"/>. You can select all individual corners or use predefined values such as
		/// <see cref="RoundedCornerStyles.None"/>, <see cref="RoundedCornerStyles.All"/> or <see cref="RoundedCornerStyles.Default"/>. 
		/// <para>
		/// Individual corners can be selected using |(or).
		/// </para>
		/// </summary>
		///<remarks>
		/// <para><b>Note</b>:
		/// Specific bevel corners are defined only for the <see cref="ButtonElement"/> and its descendant
		/// controls. You can achieve the similar graphical effect in other element types by 
		/// combining setting this property with <see cref="UIElementAppearance.SetBevel"/>.
		/// </para>
		/// </remarks>
		///<example>
		/// [C#]
		/// <code>
		/// // we want the round corners only on the top:
		/// element.RoundedCornerStyles = new RoundedCornerStyles(RoundedCornerStyles.TopLeft | RoundedCornerStyles.TopRight);
		/// </code>
		/// </example>
		///<seealso cref="AdvancedProperties_Appearance_Rounding"/>
		///<seealso cref="RoundedCornerRadius"/>
		///<seealso cref="Renvaren.Drawing.RoundedCornerStyles"/>
		internal RoundedCornerStyles m_roundedCornerStyles = RoundedCornerStyles.Default;
		///<summary>
		/// Sets the radius of the corners of the bevel for the element.
		///</summary>
		///<remarks>
		/// For values of radius less or equal to zero a rectangular shape is drawn.
		/// To have visible effect you also have to set <see cref="UIElement.FillShape"/> property to true for
		/// the element(s) the rounded corners should be visible for.
		/// </remarks>
		///<seealso cref="RoundedCornerStyles"/>
		///<seealso cref="AdvancedProperties_Appearance_Rounding"/>
		internal short m_roundedCornerRadius;
		
		/// <summary>
		/// An empty UIStyle instance.
		/// </summary>
		/// <remarks>If any <see cref="UIElement"/> is set to use UIStyle.Empty as <see cref="UIElement.Style"/>,
		/// no changes to the element appearance are performed in response to ApplyTheme (or UIElement.ApplyStyle).
		/// This usage has no effect on the member elements, i.e. buttons in a button container, or a header and a footer in a list control.
		/// In order to modify their appearance, you need to set their style to UIStyle.Empty, too.
		/// </remarks>
		public static readonly UIStyle Empty = new UIStyle((UITheme)null);

		/// <summary>
		/// Optional parent style; ApplyStyle applies the parent chain first, so this style's own
		/// settings override what the parent set.
		/// </summary>
		protected UIStyle m_parent = null;
		private UITheme m_theme = null;
		private UIElementAppearance m_baseAppearance = null;

		/// <summary>
		/// Constructor of the UIStyle object.
		/// </summary>
		/// <param name="theme">UITheme object that is heard about changes colors.</param>
		/// <remarks>The whole application uses only one application element theme unless <see cref="UITheme.ApplyTheme"/>
		/// is called on UIElement to force using a different theme.</remarks>
		public UIStyle(UITheme theme)
		{
			// A null theme is allowed, as for Empty; Colors then falls back to
			// UIThemeStyle.Default.
			m_theme = theme;
		}

		/// <summary>
		/// Constructor of the UIStyle object. 
		/// </summary>
		/// <param name="parent">The parent UIStyle of the new instance of the UIStyle object.</param>
		/// <remarks>
		/// Every UIStyle object except the topmost object dependent on some higher parent can use other UIStyle object as its parent. 
		/// In the case that new objects cannot find an appropriate property within their own definition list, 
		/// there is an automatic sequential search in the definition list of the parent on all hierarchical levels, 
		/// until the proper UIElementAppearance object is found. In this way, it is possible to create a basic description of the style, 
		/// common for all actual objects, and that is inherited if the actual descriptions of style are not found. 
		/// </remarks>
		public UIStyle(UIStyle parent)
		{
			m_parent = parent;
			// The child shares the parent's theme, so a null parent throws here rather than
			// creating an orphan style.
			m_theme = parent.m_theme;
		}

		/// <summary>
		/// Gets the parent (the next higher object) of the UIStyle object.
		/// </summary>
		public UIStyle Parent
		{
			get { return m_parent; }
		}


		internal override void Copy(UIBaseStyle src)
		{
			// Named style values are copied by the base class; the fields below are copied only
			// when the source is also a UIStyle.
			base.Copy(src);

			UIStyle style;
			if (src is UIStyle)
			{
				style = (UIStyle)src;

				// The old appearance is disposed before being replaced, so any appearance still
				// attached to an element from this style is no longer usable.
				if (m_baseAppearance != null)
				{
					m_baseAppearance.Dispose();
					m_baseAppearance = null;
				}
				m_padding = style.m_padding;
				this.Size = style.Size;
				m_textAlignment = style.m_textAlignment;
				m_roundedCornerStyles = style.m_roundedCornerStyles;
				m_roundedCornerRadius = style.m_roundedCornerRadius;

				// The appearance is cloned rather than shared, so later changes to either style do
				// not affect the other.
				if (style.m_baseAppearance != null)
					m_baseAppearance = style.m_baseAppearance.Clone();
			}
		}

		/// <summary>
		/// Adds a new definition item and as a return value returns the instance of the new object to be further defined.
		/// </summary>
		/// <param name="propertyName">This is the name of the property the style is for. When the type is UIStyle, <paramref name="propertyName"/> should match the name of any property of type UIElement. In other cases, a property with the same name must be found.</param>
		/// <returns>Returns th instance of the new object to be further defined.</returns>
		/// <remarks>Every <see cref="UIStyle"/> object has a definition list within itself, which is the list of the properties that concern appearance. 
		/// For every property within a <see ref="UIStyle"/> that is used to describe an object in <see cref="UIElement"/>, 
		/// there is a newly created <see cref="UIStyle"/> object. A definition item is added to the theme, with the <b>Property</b> reference to this object.
		/// <para>
		/// While adding a definition item, a new 
		/// <see ref="UIStyle"/> object is added to the list. The name under which the definition item appears is set.
		/// </para>
		/// </remarks> 
		public UIStyle AddElementStyle(Type propertyName)
		{
			UIStyle newStyle = new UIStyle(m_theme);

			// Always adds a new entry, even when the name already exists; use
			// GetOrCreateElementStyle to reuse an existing entry.
			m_styleValues.Add(new StyleValue(propertyName.ToString(), newStyle));
			return newStyle;
		}

		public UIStyle GetOrCreateElementStyle(Type propertyName)
		{
			// The sub-style is keyed by the type's full name, as returned by Type.ToString.
			return (UIStyle)Set(propertyName.ToString(), new UIStyle(m_theme));
		}

		///<summary>
		/// Adds a new definition item and returns the instance of the new object to be further defined.
		/// </summary>
		/// <param name="propertyName">This is the name of the property the style is for. When the type is UIStyle, <paramref name="propertyName"/> should match the name of any property of type UIElement. In other cases, a property with the same name must be found.</param>
		/// <returns>Returns th instance of the new object to be further defined.</returns>
		/// <remarks>Every <see cref="UIStyle"/> object has a definition list within itself, which is the list of the properties that concern appearance. 
		/// For every property within a <see ref="UIStyle"/> that is used to describe an object in <see cref="UIElement"/>, 
		/// there is a newly created <see cref="UIStyle"/> object. A definition item is added to the theme, with the <b>Property</b> reference to this object.
		/// <para>
		/// While adding a definition item, a new 
		/// <see ref="UIStyle"/> object is added to the list. The name under which the definition item appears is set.
		/// </para>
		/// </remarks>
		public UIStyle AddElementStyle(string propertyName)
		{
			UIStyle newStyle = new UIStyle(m_theme);

			m_styleValues.Add(new StyleValue(propertyName, newStyle));

			return newStyle;
		}

		public UIStyle GetOrCreateElementStyle(string propertyName)
		{
			return (UIStyle)Set(propertyName, new UIStyle(m_theme));
		}

		///<summary>
		/// Adds a new definition item and returns the instance of the new object to be further defined.
		/// </summary>
		/// <param name="propertyName">This is the name of the property the style is for. When the type is UIStyle, <paramref name="propertyName"/> should match the name of any property of type UIElement. In other cases, a property with the same name must be found.</param>
		/// <returns>Returns th instance of the new object to be further defined.</returns>
		/// <remarks>Every <see cref="UIStyle"/> object has a definition list within itself, which is the list of the properties that concern appearance. 
		/// For every property within a <see ref="UIStyle"/> that is used to describe an object in <see cref="UIElement"/>, 
		/// there is a newly created <see cref="UIStyle"/> object. A definition item is added to the theme, with the <b>Property</b> reference to this object.
		/// <para>
		/// While adding a definition item, a new 
		/// <see cref="UIBrushStyle"/> object is added to the list. The name under which the definition item appears is set.
		/// </para>
		/// </remarks>
		public UIBrushStyle AddBrushStyle(string propertyName)
		{
			UIBrushStyle newBrushStyle = new UIBrushStyle();

			m_styleValues.Add(new StyleValue(propertyName, newBrushStyle));

			return newBrushStyle;
		}


		/// <summary>
		/// Gets the object when defining element's style.
		/// </summary>
		public UIBrushStyle GetBrushStyle(string propertyName)
		{
			object o = Get(propertyName);

			// Returns null both when the name is missing and when it holds a different kind of
			// value.
			if (!(o is UIBrushStyle))
				return null;

			return (UIBrushStyle)o;
		}

		/// <summary>
		/// Adds a new definition item and returns the instance of the new object to be further defined.
		/// </summary>
		/// <param name="propertyName">This is the name of the property the style is for.  The property with the same name must exist. </param>
		/// <returns>Returns th instance of the new object to be further defined.</returns>
		/// <remarks>Every <see cref="UIStyle"/> object has a definition list within itself, which is the list of the properties that concern appearance. 
		/// For every property within a <see ref="UIStyle"/> that is used to describe an object in <see cref="UIElement"/>, 
		/// there is a newly created <see cref="UIStyle"/> object. A definition item is added to the theme, with the <b>Property</b> reference to this object.
		/// <para>
		/// While adding a definition item, a new 
		/// <see cref="UITextStyle"/> object is added to the list. The name under which the definition item appears is set.
		/// </para>
		/// </remarks>
		public UITextStyle AddTextStyle(string propertyName)
		{
			UITextStyle newTextStyle = new UITextStyle();

			m_styleValues.Add(new StyleValue(propertyName, newTextStyle));

			return newTextStyle;
		}


		/// <summary>
		/// Gets the object when reading the application element theme.
		/// </summary>
		public UITextStyle GetTextStyle(string propertyName)
		{
			// Despite the name, this creates and stores a new text style when none exists, so it
			// never returns null for a missing name.
			return (UITextStyle)Set(propertyName, new UITextStyle());
		}


		/// <summary>
		/// Applies the style object to the element with changing the inner structure of the component.
		/// </summary>
		/// <param name="component">
		/// The instance of the component the style is applied on.
		/// A default style for the element is defined by the defaultAppearanceStyle parameter.
		/// The component can be an object of any type, but additional manipulation is done with objects derived from
		/// the UIElement class. Other types of components can have only their public properties manipulated.
		/// </param>
		/// <remarks>
		/// For better readability of the application element theme, the default style is as concise as possible.
		/// That means that all the UIStyle objects have their parent properties set to global UIStyle objects within the
		/// application element theme list. In that way, it is not necessary to repeat settings that are the same (or almost the same)
		/// for all appearance styles, because the inheritance mechanism takes care of them.
		/// 
		/// When a component is applied, the inner structure is defined with all the properties of the type sequentially
		/// using the UIBaseStyle.ApplyStyle member of the parent UIStyle object, applying priorities in the following order:
		/// -	all properties of the style object 
		/// -	properties of the global UIStyle object that is a parent object of the style object the ApplyStyle method
		///     is called on (this is default for all directly instantiated objects)
		/// </remarks>
		public void ApplyStyle(object component)
		{
			// A null component is ignored; the protected overload does not check for null.
			if (component == null)
				return;

			PropertyDescriptorCollection pdc = null;
			// pdc starts as null and is filled lazily on the first named property that needs a
			// descriptor, then reused across the whole parent chain and all named values for this
			// component.
			ApplyStyle(component, ref pdc);
		}

		protected void ApplyStyle(object component, ref PropertyDescriptorCollection pdc)
		{
			// Components that are not UIElement only get named properties set through their
			// descriptors; padding, corners and appearance are skipped.
			UIElement element = (component is UIElement) ? (UIElement)component : null;

			// first apply style recursively:
			// this will also give access to grid control fixrow properties which are not readable
			if (m_parent != null)
				m_parent.ApplyStyle(component, ref pdc);

			if (element != null)
			{
				// now we are prepared to load default properties
				element.StyleApplying = true;

				// The first element styled through this style seeds the appearance and the default
				// padding, corners and alignment from itself; later elements reuse those captured
				// values.
				if (m_baseAppearance == null)
				{
					// update brush styles
					m_baseAppearance = new UIElementAppearance(this);
					element.SetDefaultAppearance(m_baseAppearance, this);

					// The flag controls whether named values are pushed onto components; it is
					// recomputed only when the appearance is first created here.
					if (m_styleValues.Count > 0)
						m_flags |= InternalStyleFlags.UpdateFromStyleValues;
					else
						m_flags &= ~InternalStyleFlags.UpdateFromStyleValues;

					// get other default properties
					m_padding = element.Padding;
					m_roundedCornerStyles = element.RoundedCornerStyles;
					m_roundedCornerRadius = element.m_roundedCornerRadius;

					// this one will be irrelevant soon:
					if (element is UIControl)
						m_textAlignment = ((UIControl)element).TextAlignment;

				}

				// update appearance style
				if (m_baseAppearance.AppearanceStyle != AppearanceStyle.Default && m_baseAppearance.AppearanceStyle != AppearanceStyle.DefaultGlossy)
					m_baseAppearance.AppearanceStyle = AppearanceStyle.Default;

				// Called after the defaults are captured, so the element sees the final appearance
				// of this style.
				element.OnApplyStyle(this);
			}


			// update all named properties:
			if ((m_flags & InternalStyleFlags.UpdateFromStyleValues) == InternalStyleFlags.UpdateFromStyleValues)
			{
				// fill properties with already read data:
				int cnt = m_styleValues.Count;
				// The count is captured before the loop, so entries added while applying, for
				// example by nested ReadXml, are not visited in this pass.
				for (int i = 0; i < cnt; i++)
				{
					StyleValue sv = (StyleValue)m_styleValues[i];
					// Values that UIBaseAppearance already decoded into fields, such as
					// backgrounds or Padding, are skipped so they are not also set by reflection.
					if (sv != null && !sv.KnownProperty)
						SetProperty(component, sv, ref pdc);
				}
			}

			// StyleApplying stays true while named properties are set, so the element can tell
			// style changes from user changes.
			if (element != null)
				element.StyleApplying = false;
		}


		//this method replace functionality of BindDefaults methods in all controls
		internal void ElementToStyle(UIElement element)
		{
			//Clear current style.
			if (m_styleValues.Count > 0)
				m_styleValues.Clear();

			// brush styles: make sure we have a clean appearance
			if (m_baseAppearance == null)
				m_baseAppearance = new UIElementAppearance(this);

			// update other properties
			m_padding = element.Padding;
			// Uses the public RoundedCornerRadius, unlike ApplyStyle, which reads the field; the
			// value is narrowed to short.
			m_roundedCornerStyles = element.RoundedCornerStyles;
			m_roundedCornerRadius = (short)element.RoundedCornerRadius;

			// A cloned appearance belongs to the element, so its contents move into this style and
			// the element then points back to the shared style appearance.
			if (element.IsAppearanceCloned)
			{
				// move default appearances clones
				m_baseAppearance.Move( element.m_baseAppearance);
				element.DisposeAppearence();
				element.m_baseAppearance = m_baseAppearance;
			}

			// this one will be irrelevant soon:
			if (element is UIControl)
				m_textAlignment = ((UIControl)element).TextAlignment;

		}


		// set the same properties to element and set element's appearance to style
		internal void StyleToElement( UIElement element)
		{
			// Cached drawing objects are reset first so the new padding and appearance take effect
			// on the next paint.
			element.ResetActualDrawObjects( DrawObjects.Flags.DrawChanged);
			element.Padding = m_padding;
			element.RoundedCornerStyles = m_roundedCornerStyles;
			element.m_roundedCornerRadius = m_roundedCornerRadius;

			if (element is UIControl)
				((UIControl)element).m_textAlignment = m_textAlignment;

			// The element drops its own appearance and shares the style's instance, which is owned
			// by the style.
			element.DisposeAppearence();
			element.m_baseAppearance = m_baseAppearance;
		}

		internal UIThemeStyle Colors
		{
			get
			{
				if (m_theme == null)
					return UIThemeStyle.Default;
				return m_theme.m_themeStyle;
			}
		}

		internal void ResetScaleFlags()
		{
			if (m_baseAppearance != null)
			{
				// Each state may lack an appearance or a brush, so each one is checked separately
				// before the pen-zoom flag is cleared.
				if (m_baseAppearance.Normal != null && m_baseAppearance.Normal.m_brush != null)
					m_baseAppearance.Normal.m_brush.m_internalFlags &= ~InternalBrushFlags.PenZoomEmbed;

				if (m_baseAppearance.Focused != null && m_baseAppearance.Focused.m_brush != null)
					m_baseAppearance.Focused.m_brush.m_internalFlags &= ~InternalBrushFlags.PenZoomEmbed;

				if (m_baseAppearance.Disabled != null && m_baseAppearance.Disabled.m_brush != null)
					m_baseAppearance.Disabled.m_brush.m_internalFlags &= ~InternalBrushFlags.PenZoomEmbed;

				if (m_baseAppearance.Pressed != null && m_baseAppearance.Pressed.m_brush != null)
					m_baseAppearance.Pressed.m_brush.m_internalFlags &= ~InternalBrushFlags.PenZoomEmbed;
			}
		}


		internal UIElementAppearance UIBaseAppearance
		{
			get
			{
				// Created lazily so that reading the property never returns null.
				if (m_baseAppearance == null)
					m_baseAppearance = new UIElementAppearance(this);

				// first check the unknown properties:
				if (m_lastDecodedIndex < m_styleValues.Count)
				{
					for (int i = m_lastDecodedIndex; i < m_styleValues.Count; i++)
					{
						StyleValue sv = (StyleValue)m_styleValues[i];
						if (!sv.KnownProperty)
						{
							// a) check if it is a valid brush
							if (sv.Value is UIBrushStyle)
							{
								UIBrushStyle brush = (UIBrushStyle)sv.Value;

								// The state loop assumes Normal through Focused map to indexes 0
								// to 3, in the order of bkgndNames and txtNames.
								for (ElementState state = ElementState.Normal; state <= ElementState.Focused; state++)
								{
									if (sv.Name == bkgndNames[(int)state])
									{
										m_baseAppearance.SetBackground(state, brush.Brush);
										sv.KnownProperty = true;
										break;
									}
								}
							}
							else if (sv.Value is UITextStyle)
							{
								UITextStyle text = (UITextStyle)sv.Value;

								for (ElementState state = ElementState.Normal; state <= ElementState.Focused; state++)
								{
									if (sv.Name == txtNames[(int)state])
									{
										m_baseAppearance.SetText(state, text.Text);
										sv.KnownProperty = true;
										break;
									}
								}
							}
							else if (String.Compare(sv.Name, "AppearanceStyle") == 0)
							{
								m_baseAppearance.AppearanceStyle = (AppearanceStyle)sv.Value;
								sv.KnownProperty = true;
							}
							else if (String.Compare(sv.Name, "RoundedCornerRadius") == 0)
							{
								// The boxed value must be an int; it is unboxed as int and then
								// narrowed to short, so any other boxed type throws.
								m_roundedCornerRadius = (short)(int)sv.Value;
								sv.KnownProperty = true;
							}
							else if (String.Compare(sv.Name, "RoundedCornerStyles") == 0)
							{
								m_roundedCornerStyles = (RoundedCornerStyles)sv.Value;
								sv.KnownProperty = true;
							}
							else if (String.Compare(sv.Name, "Padding") == 0)
							{
								m_padding = (Thickness)sv.Value;
								sv.KnownProperty = true;
							}
							else if (String.Compare(sv.Name, "Size") == 0)
							{
								Size size = (Size)sv.Value;
								Size = size;
								sv.KnownProperty = true;
							}
							else if (String.Compare(sv.Name, "TextAlignment") == 0)
							{
								m_textAlignment = (Alignment)sv.Value;
								sv.KnownProperty = true;
							}
						}

						// update the flag to fill again next time if still unknown
						if (!sv.KnownProperty)
							m_flags |= InternalStyleFlags.UpdateFromStyleValues;
					}

					// Entries are never decoded twice, even if one stays unknown; it is then
					// handled only by ApplyStyle.
					m_lastDecodedIndex = m_styleValues.Count;
				}

				return m_baseAppearance;
			}
		}

		private bool IsModified
		{
			get
			{
				// Any appearance or named value counts as modified, even when it matches the
				// defaults.
				if (m_baseAppearance != null || m_styleValues.Count > 0)
					return true;

				// These comparisons must match the field initializers; otherwise a default style
				// would be written, or a changed one skipped.
				if (m_padding == Thickness.Empty &&
					m_textAlignment == ( Alignment.Center | Alignment.Top ) &&
					m_roundedCornerStyles == RoundedCornerStyles.Default &&
					m_roundedCornerRadius <= 0)
				{
					return false;
				}

				return true;
			}
		}

		public override void ReadXml(UIReader reader)
		{
			bool isEmpty = reader.IsEmptyElement;

			// use define first
			string useDefine = reader.GetAttribute("UseDefine");
			// UseDefine is applied before the other attributes, so attributes on this element
			// override the copied base style.
			if (useDefine != null)
			{
				object o = reader.GetStackObject(useDefine);
				if (o is UIStyle)
					this.Copy((UIStyle)o);
			}

			// The appearance is fetched after Copy, since Copy may replace it with a clone of the
			// source.
			UIElementAppearance appearance = UIBaseAppearance;

			// read all attributes
			if (reader.AttributeCount > 1)
			{
				// "Name" and "UseDefine" are read by reader and Copy method

				while (reader.MoveToNextAttribute())
				{

					switch (reader.Name)
					{
						case "Name": break;
						case "UseDefine": break;
						case "DefaultWidth":
							// Size is a field of a struct type, so the width is assigned in place
							// on this style's own copy.
							Size.Width = System.Convert.ToInt32(reader.Value);
							break;
						case "DefaultHeight":
							Size.Height = System.Convert.ToInt32(reader.Value);
							break;
						case "Padding":
							// Called on the field so the parsed values land in this style's
							// padding.
							m_padding.FromShortString(reader.Value);
							break;
						case "TextAlignment":
							// Parsing is case-sensitive, and an unknown name throws.
							m_textAlignment = (Alignment)Enum.Parse(typeof(Alignment), reader.Value, false);
							break;
						case "RoundedCornerStyles":
							m_roundedCornerStyles = (RoundedCornerStyles)Enum.Parse(typeof(RoundedCornerStyles), reader.Value, false);
							break;
						case "RoundedCornerRadius":
							m_roundedCornerRadius = (short)System.Convert.ToInt32(reader.Value);
							break;

						case "NormalBackground":
							// SetNotNull leaves the state untouched when the conversion gives
							// null.
							UIAppearance.SetNotNull(ref appearance.Normal, reader.ToUIBrush(reader.Value));
							break;
						case "PressedBackground":
							UIAppearance.SetNotNull(ref appearance.Pressed, reader.ToUIBrush(reader.Value));
							break;
						case "DisabledBackground":
							UIAppearance.SetNotNull(ref appearance.Disabled, reader.ToUIBrush(reader.Value));
							break;
						case "FocusedBackground":
							UIAppearance.SetNotNull(ref appearance.Focused, reader.ToUIBrush(reader.Value));
							break;

						case "NormalText":
							UIAppearance.SetNotNull(ref appearance.Normal, reader.ToUIText(reader.Value));
							break;
						case "PressedText":
							UIAppearance.SetNotNull(ref appearance.Pressed, reader.ToUIText(reader.Value));
							break;
						case "DisabledText":
							UIAppearance.SetNotNull(ref appearance.Disabled, reader.ToUIText(reader.Value));
							break;
						case "FocusedText":
							UIAppearance.SetNotNull(ref appearance.Focused, reader.ToUIText(reader.Value));
							break;
					}
				}
			}

			if (!isEmpty)
			{
				// The depth of this start element; reading stops at the first end element at or
				// above it, so nested elements are consumed by their own ReadXml.
				int depth = reader.Depth;

				while (reader.Read())
				{
					// read all nodes

					XmlNodeType nodeType = reader.NodeType;

					if (nodeType == XmlNodeType.Element)
					{
						string elementName = reader.Name;
						string name = reader["Name"];

						switch (elementName)
						{
							case "Brush":
								{
									UIBrush newBrush = null;

									// see if it is a background element
									for (ElementState state = ElementState.Normal; state <= ElementState.Focused; state++)
									{
										// Brushes named like a state background become part of the
										// appearance; any other name becomes a named brush value.
										if (name == bkgndNames[(int)state])
										{
											newBrush = new UIBrush();
											appearance.SetBackground(state, newBrush);
											// For backgrounds the brush is attached before it is
											// read, while for text below it is read before it is
											// attached.
											newBrush.ReadXml(reader);
											break;
										}
									}

									// just named brush
									if (newBrush == null)
									{
										UIBrushStyle brush = AddBrushStyle(name);
										brush.Brush.ReadXml(reader);
									}
								}
								break;
							case "Text":
								{
									UIText newText = null;

									// see if it is a text element
									for (ElementState state = ElementState.Normal; state <= ElementState.Focused; state++)
									{
										if (name == txtNames[(int)state])
										{
											newText = new UIText();
											newText.ReadXml(reader);
											appearance.SetText(state, newText);
											break;
										}
									}

									// just named text
									if (newText == null)
									{
										UITextStyle txt = AddTextStyle(name);
										txt.Text.ReadXml(reader);

									}
								}
								break;
							case "Element":
								{
									// A child Element creates a nested sub-style that reads its
									// own subtree, including its own closing tag.
									UIStyle style = AddElementStyle(name);
									style.ReadXml(reader);
								}
								break;
							case "Property":
								{
									StyleValue newSV = new StyleValue(reader);
									m_styleValues.Add(newSV);
								}
								break;
						}
					}
					else if (nodeType == XmlNodeType.EndElement && reader.Depth <= depth)
						return;
				}
			}
		}

		/// <summary>
		/// Serializes the style to the file or stream in the XML format, so that
		/// it can be subsequently deserialized.
		/// </summary>
		/// <param name="writer">Object of UIWriter which serializes UI objects to XML. </param>
		/// <param name="name">A name of the element that is written.</param>
		public override void WriteXml(UIWriter writer, string name)
		{
			// Unmodified styles write nothing at all, not even an empty element.
			if (!IsModified)
				return;

			// Going through the property decodes any pending named values into fields before the
			// attributes are written.
			m_baseAppearance = UIBaseAppearance;


			writer.WriteStartElement("Element");
			writer.WriteAttributeString("Name", name);



			// now write all attributes
			if (m_padding != Thickness.Empty)
				writer.WriteAttributeString("Padding", m_padding.ToShortString(writer.X_DPIUnscale, writer.Y_DPIUnscale));

			if (Size.Width > 0)
				writer.WriteAttributeString("DefaultWidth", Size.Width.ToString());

			if (Size.Height > 0)
				writer.WriteAttributeString("DefaultHeight", Size.Height.ToString());

			if (m_textAlignment != ( Alignment.Center | Alignment.Top))
				writer.WriteAttributeString("TextAlignment", m_textAlignment.ToString());

			if (m_roundedCornerStyles != RoundedCornerStyles.Default)
				writer.WriteAttributeString("RoundedCornerStyles", m_roundedCornerStyles.ToString());

			if (m_roundedCornerRadius > 0)
				writer.WriteUnscaledX("RoundedCornerRadius", m_roundedCornerRadius);

			m_baseAppearance.WriteAll(writer);

			// now elements
			base.WriteXml(writer, null);	//there are no named properties yet


			writer.WriteEndElement();
		}


		private void SetProperty(object component, StyleValue styleValue, ref PropertyDescriptorCollection pdc)
		{
			// first try the defined properties
			if (styleValue.Property == null)
			{
				// The styled-property lookup result is cached on the value; unknown names fall
				// back to the default handler. This needs a non-null theme.
				styleValue.Property = m_theme.StyledProperties[styleValue.Name] as UIStyledProperty;
				if (styleValue.Property == null)
					styleValue.Property = UITheme.DefaultStyledProperty;
			}

			PropertyDescriptor pd = null;

			if (styleValue.Property.RequirePropertyDescriptor)
			{
				if (pdc == null)
				{
					Type t = component.GetType();
					// Descriptors are cached per component type in a static dictionary shared by
					// all styles.
					m_typeProperties.TryGetValue(t, out pdc);
					if (pdc == null)
					{
						pdc = TypeDescriptor.GetProperties(component);
						m_typeProperties.Add(t, pdc);
					}
				}
				// Find is case-sensitive, so pd can be null when the component has no property of
				// that name.
				pd = pdc.Find(styleValue.Name, false);
			}

			// now set it
			object value = styleValue.Value;

			// Sub-styles go to the object the property returns, or to each item when it is
			// enumerable, unless the property has its own set handler.
			if (value is UIStyle)
			{
				if (styleValue.Property.HasSetHandler)
				{
					styleValue.Property.SetValue(component, value, pd);
				}
				else
				{
					UIStyle elemStyle = (UIStyle)value;

					object elemObject = styleValue.Property.GetValue(component, pd); // we have to find the exact object now
					if (elemObject is System.Collections.IEnumerable)
					{
						// yes this can be enumerable of the proper elements
						System.Collections.IEnumerable elementObjectList = (System.Collections.IEnumerable)elemObject;
						foreach (object elementObject in elementObjectList)
							elemStyle.ApplyStyle(elementObject);
					}
					else
						elemStyle.ApplyStyle(elemObject);
				}
			}
			else if (value is UITheme)
			{
				UITheme thmStyle = (UITheme)value;

				object thmObject = styleValue.Property.GetValue(component, pd); // we have to find the exact object now
				if (thmObject is System.Collections.IEnumerable)
				{
					// yes this can be enumerable of the proper elements
					System.Collections.IEnumerable thmObjectList = (System.Collections.IEnumerable)thmObject;
					foreach (object elementObject in thmObjectList)
						thmStyle.ApplyStyle(elementObject);
				}
				else
					thmStyle.ApplyStyle(thmObject);
			}
			else if (value is UIBrushStyle)
			{
				// Brush and text wrappers are unwrapped, so the property receives the UIBrush or
				// UIText itself.
				styleValue.Property.SetValue(component, ((UIBrushStyle)value).Brush, pd);
			}
			else if (value is UITextStyle)
			{
				styleValue.Property.SetValue(component, ((UITextStyle)value).Text, pd);
			}
			else
				styleValue.Property.SetValue(component, value, pd);
		}

		/// <summary>
		/// Static and shared across all styles, with no locking, so it assumes access from the UI
		/// thread.
		/// </summary>
		static Dictionary<Type, PropertyDescriptorCollection> m_typeProperties = new Dictionary<Type, PropertyDescriptorCollection>();

		/// <summary>
		/// The order must follow the ElementState values from Normal to Focused, because both
		/// arrays are indexed by (int)state.
		/// </summary>
		internal static string[] bkgndNames = new string[4] { "NormalBackground", "PressedBackground", "DisabledBackground", "FocusedBackground" };
		internal static string[] txtNames = new string[4] { "NormalText", "PressedText", "DisabledText", "FocusedText" };
	}
}
