/*
 * Holds two internal helpers: UIElementAppearance and BindingHelper. UIElementAppearance keeps one
 * UIAppearance per element state (normal, disabled, focused, pressed). It fills those states from
 * theme colors. It compares them with its Style's base appearance to decide what to serialize, or
 * resets them to the style's values. BindingHelper reads binding-manager members through
 * reflection and caches them in a static table keyed by manager type. It walks dotted property
 * paths to read item values and to find the index of a matching list item.
 */
using System;
using System.Drawing;
using System.Diagnostics;
using System.Windows.Forms;
using System.ComponentModel;
using System.Collections;
using System.Reflection;

namespace Renvaren.UIElements
{
	/// <summary>
	/// Normal is created by the public constructors, while Disabled, Focused and Pressed stay null
	/// until a setter or ValidAppearance creates them; a null slot means the state has no own
	/// appearance.
	/// </summary>
	internal class UIElementAppearance : IDisposable
	{
		/// <summary>
		/// Background, Scale, Write and WriteAll use Normal without a null check, so it must be set
		/// for any instance built through a public constructor.
		/// </summary>
		public UIAppearance Normal;
		public UIAppearance Disabled;
		public UIAppearance Focused;
		public UIAppearance Pressed;
		/// <summary>
		/// Built by the private constructor, so all four appearances and Style are null on this
		/// instance.
		/// </summary>
		public static readonly UIElementAppearance Invalid = new UIElementAppearance();

		/// <summary>
		/// When null, ShouldSerializeBrush and TextChanged report a change and the reset methods
		/// fall back to clearing instead of copying style values.
		/// </summary>
		public Themes.UIStyle Style;

		AppearanceStyle m_appearanceStyle = AppearanceStyle.Default;

		private UIElementAppearance()
		{}

		public UIElementAppearance(Themes.UIStyle owner)
		{
			Style = owner;  
			Normal = new UIAppearance(new UIBrush(), new UIText());
		}

		/// <summary>
		/// Optional states are copied only when the source has them, so a null slot in the source
		/// stays null in the copy.
		/// </summary>
		public UIElementAppearance(UIElementAppearance src)
		{
			Style = src.Style;
			Normal = new UIAppearance(src.Normal, true);
			if (src.Disabled != null) Disabled = new UIAppearance(src.Disabled, false);
			if (src.Focused != null) Focused = new UIAppearance(src.Focused, false);
			if (src.Pressed != null) Pressed = new UIAppearance(src.Pressed, false);
		}

		public void Dispose()
		{
			UIAppearance.Dispose(ref Normal);
			UIAppearance.Dispose(ref Disabled);
			UIAppearance.Dispose(ref Focused);
			UIAppearance.Dispose(ref Pressed);
		}

		/// <summary>
		/// Whether all four states are scaled is decided by Normal's brush alone: scaling runs when
		/// that brush is null or lacks the Changed flag, or when bForce is set.
		/// </summary>
		public void Scale(float dx, float dy, bool bForce)
		{
			if ((null == Normal.m_brush || 0 == (Normal.m_brush.m_internalFlags & InternalBrushFlags.Changed)) || bForce)
			{
				UIAppearance.Scale(ref Normal, dx, dy, bForce);
				UIAppearance.Scale(ref Disabled, dx, dy, bForce);
				UIAppearance.Scale(ref Focused, dx, dy, bForce);
				UIAppearance.Scale(ref Pressed, dx, dy, bForce);
			}
		}

		public UIElementAppearance Clone()
		{
			return new UIElementAppearance(this);
		}

		/// <summary>
		/// Each slot is handed to UIAppearance.Move in turn; src must not be null, which is
		/// asserted only in debug builds.
		/// </summary>
		internal void Move(UIElementAppearance src)
		{
			Debug.Assert(src != null);
			UIAppearance.Move(ref Normal, src.Normal);
			UIAppearance.Move(ref Disabled, src.Disabled);
			UIAppearance.Move(ref Focused, src.Focused);
			UIAppearance.Move(ref Pressed, src.Pressed);
		}

		/// <summary>
		/// Same per-slot pattern as Move, but through UIAppearance.Copy.
		/// </summary>
		internal void Copy(UIElementAppearance src)
		{
			Debug.Assert(src != null);
			UIAppearance.Copy(ref Normal, src.Normal);
			UIAppearance.Copy(ref Disabled, src.Disabled);
			UIAppearance.Copy(ref Focused, src.Focused);
			UIAppearance.Copy(ref Pressed, src.Pressed);
		}

		/// <summary>
		/// A null brush is never serialized; if the style defines a brush for propertyName, the
		/// brush is serialized only when it differs from that one; with no style entry it is always
		/// serialized.
		/// </summary>
		internal bool ShouldSerialize(UIBrush brush, string propertyName)
		{
			if (UIBrush.IsNull(brush))
				return false;

			if (Style != null)
			{
				Themes.UIBrushStyle ss;
				if (null != (ss = Style.GetBrushStyle(propertyName)))
					return !brush.Equals((object)ss.Brush);
			}

			return true;
		}

		/// <summary>
		/// The style's brush is copied into the given instance, so callers holding that brush see
		/// the change; without a style entry the brush is made null.
		/// </summary>
		internal void Reset(UIBrush brush, string propertyName)
		{
			if (Style != null)
			{
				Themes.UIBrushStyle ss;
				if (null != (ss = Style.GetBrushStyle(propertyName)))
				{
					brush.Copy(ss.Brush);
					return;
				}
			}

			brush.MakeNULL();
		}

		/// <summary>
		/// Returns false when the state's appearance is the same object as the style's, when the
		/// style lacks the state and the own brush is empty, or when both brushes are equal;
		/// Style.UIBaseAppearance must not be null here.
		/// </summary>
		public bool ShouldSerializeBrush(ElementState state)
		{
			if (Style == null)
				return true;

			UIAppearance a = this.Appearance(state);
			UIAppearance b = Style.UIBaseAppearance.Appearance(state);

			if (a == b)
				return false;

			if (a != null && b == null && a.m_brush != null && a.m_brush.IsEmpty)
				return false;

			if (a != null && b != null)
			{
				UIBrush br1 = a.m_brush;
				// A missing base brush is compared against a new UIBrush(-1), so an own brush
				// equal to that value counts as unchanged.
				UIBrush br2 = b.m_brush ?? new UIBrush(-1);

				if (br1 != null && br2 != null && br1.Equals((object)br2))
					return false;
			}

			return true;
		}

		/// <summary>
		/// The state's appearance may be null for an optional state; the ref-based copy can
		/// therefore produce a new object.
		/// </summary>
		public void SetBrushFromStyle(ElementState state)
		{
			UIAppearance d = this.Appearance(state);

			if (Style != null)
			{
				UIAppearance baseAppearance;
				if (null != (baseAppearance = Style.UIBaseAppearance.Appearance(state)))
				{
					UIAppearance.CopyBrush(ref d, baseAppearance);
					// CopyBrush worked on the local d by ref, so the result must be written back
					// into the matching field or it would be lost.
					this.StoreAppearance(state, d);
					return;
				}
			}

			UIAppearance.ResetBrush(d);
		}

		/// <summary>
		/// Mirrors ShouldSerializeBrush, but compares UIText values, using a new UIText when the
		/// base has none.
		/// </summary>
		public bool TextChanged(ElementState state)
		{
			if (Style == null)
				return true;

			UIAppearance a = this.Appearance(state);
			UIAppearance b = Style.UIBaseAppearance.Appearance(state);

			if (a == b)
				return false;

			if (a != null && b == null && a.m_text != null && a.m_text.IsEmpty)
				return false;

			if (a != null && b != null)
			{
				UIText br1 = a.m_text;
				UIText br2 = b.m_text ?? new UIText();

				if (br1 != null && br2 != null && br1.Equals(br2))
					return false;
			}

			return true;
		}

		public void SetTextFromStyle(ElementState state)
		{
			UIAppearance d = this.Appearance(state);

			if (Style != null)
			{
				UIAppearance baseAppearance;
				if (null != (baseAppearance = Style.UIBaseAppearance.Appearance(state)))
				{
					UIAppearance.CopyText(ref d, baseAppearance);
					this.StoreAppearance(state, d);
					return;
				}
			}

			UIAppearance.ResetText(d);
		}

		/// <summary>
		/// Any state other than Normal, Disabled or Focused maps to Pressed; the result may be
		/// null.
		/// </summary>
		public UIAppearance Appearance(ElementState state)
		{
			if (state == ElementState.Normal)
				return Normal;
			else if (state == ElementState.Disabled)
				return Disabled;
			else if (state == ElementState.Focused)
				return Focused;
			else 
				return Pressed;
		}

		/// <summary>
		/// Unlike Appearance, this creates and stores a missing slot, so SetText and SetBackground
		/// can assign fields on the result directly.
		/// </summary>
		public UIAppearance ValidAppearance(ElementState state)
		{
			if (state == ElementState.Normal)
				return Normal;
			else if (state == ElementState.Disabled)
				return (Disabled == null) ? Disabled = new UIAppearance() : Disabled;
			else if (state == ElementState.Focused)
				return (Focused == null) ? Focused = new UIAppearance() : Focused;
			else 
				return (Pressed == null) ? Pressed = new UIAppearance() : Pressed;
		}

		/// <summary>
		/// Needed after the static UIAppearance helpers that take a ref to a local copy.
		/// </summary>
		private void StoreAppearance(ElementState state, UIAppearance ap)
		{
			if (state == ElementState.Normal)
				Normal = ap;
			else if (state == ElementState.Disabled)
				Disabled = ap;
			else if (state == ElementState.Focused)
				Focused = ap;
			else 
				Pressed = ap;
		}

		public void SetText(ElementState state, UIText txt)
		{
			UIAppearance ap = this.ValidAppearance(state);
			ap.m_text = txt;
		}

		/// <summary>
		/// Every state's brush is reset, including null slots, which are passed straight to
		/// ResetBrush.
		/// </summary>
		public void SetTransparent()
		{
			UIAppearance.ResetBrush(Normal);
			UIAppearance.ResetBrush(Disabled);
			UIAppearance.ResetBrush(Focused);
			UIAppearance.ResetBrush(Pressed);
		}
		
		public void SetBackground(ElementState state, UIBrush stateBkgnd)
		{
			UIAppearance ap = this.ValidAppearance(state);
			ap.m_brush = stateBkgnd;
		}

		public UIBrush Background
		{
			get
			{
				return Normal.m_brush;
			}
		}

		public AppearanceStyle AppearanceStyle
		{
			get
			{
				return m_appearanceStyle;
			}
			internal set
			{
				m_appearanceStyle = value;
			}
		}

		/// <summary>
		/// The focused border is twice the given thickness, e.g. border 1 gives a focused border of
		/// 2. The Background change notice includes BorderThickness only when the thickness
		/// actually changed.
		/// </summary>
		public void SetControlApparence(UIThemeStyle colors, int border, bool bFocusable)
		{
			// Read before the brush is replaced, because the notification at the end compares
			// against it.
			int oldBorder = Background.BorderThickness;

			if (colors.Style == AppearanceStyle.ColorizedGradient)
				UIAppearance.GetBrush(ref Normal).SetBrush(new Renvaren.Drawing.GradientColor(colors.GetColor(37), colors.GetColor(-37), Renvaren.Drawing.FillDirection.TopToBottom), colors.Border, border, false);
			else if (colors.Style == AppearanceStyle.Vista)
				UIAppearance.GetBrush(ref Normal).SetBrush(new Renvaren.Drawing.GradientColor(colors.Control, Renvaren.Drawing.FillDirection.TopToBottom), colors.Border, border, false);
			else
				UIAppearance.SetBrush(ref Normal, colors.Control, colors.Border, border);

			UIAppearance.SetForeColor(ref Normal, colors.Text);

			UIAppearance.SetBrush(ref Disabled, colors.DisabledBkgnd, colors.DisabledBorder, border);
			UIAppearance.SetForeColor(ref Disabled, colors.DisabledText);

			if (bFocusable)
				UIAppearance.SetBrush(ref Focused, Color.Transparent, colors.FocusedBorder, 2 * border);

			Background.OnPropertyChanged(BrushProperty.Color | (border != oldBorder ? BrushProperty.BorderThickness : 0));
		}

		public void SetProgressApparence(UIThemeStyle colors, int border)
		{
			int oldBorder = Background.BorderThickness;

			// The GetColor arguments are in the opposite order from SetControlApparence, so the
			// gradient runs the other way.
			if (colors.Style == AppearanceStyle.ColorizedGradient)
				UIAppearance.GetBrush(ref Normal).SetBrush(new Renvaren.Drawing.GradientColor(colors.GetColor(-37), colors.GetColor(37), Renvaren.Drawing.FillDirection.TopToBottom), colors.Border, border, false);
			else if (colors.Style == AppearanceStyle.Vista)
				UIAppearance.GetBrush(ref Normal).SetBrush(new Renvaren.Drawing.GradientColor(colors.Control, Renvaren.Drawing.FillDirection.TopToBottom), colors.Border, border, false);
			else
				UIAppearance.SetBrush(ref Normal, colors.Control, colors.Border, border);

			UIAppearance.SetForeColor(ref Normal, colors.Text);

			UIAppearance.SetBrush(ref Disabled, colors.DisabledBkgnd, colors.DisabledBorder, border);
			UIAppearance.SetForeColor(ref Disabled, colors.DisabledText);

			Background.OnPropertyChanged(BrushProperty.Color | (border != oldBorder ? BrushProperty.BorderThickness : 0));
		}

		/// <summary>
		/// Order matters: SetControlApparence must run before the Pressed brush is built, because
		/// in gradient mode the Pressed gradient reverses the start and end colors of the Normal
		/// gradient it just set.
		/// </summary>
		public void SetButtonApparence(UIThemeStyle colors, int border)
		{
			UIAppearance.SetForeColor(ref Pressed, colors.PressedText);
			SetControlApparence(colors, border, true);

			if (colors.Style == AppearanceStyle.ColorizedGradient)
			{
				Renvaren.Drawing.GradientColor gc = Background.Gradient;
				UIAppearance.SetBrush(ref Pressed, new Renvaren.Drawing.GradientColor(gc.EndColor, gc.StartColor, Renvaren.Drawing.FillDirection.TopToBottom), Color.Transparent, -1);
			}
			else
				UIAppearance.SetBrush(ref Pressed, colors.PressedBkgnd, colors.PressedBorder, -1);
		}

		/// <summary>
		/// The old border color is saved so the change notice is sent only when the normal border
		/// color really changed.
		/// </summary>
		public void SetChecBoxApparence(UIThemeStyle colors)
		{
			Color bkgnd = Background.BorderColor;

			UIAppearance.SetBrush(ref Normal, Color.Transparent, colors.Border, 0);
			UIAppearance.SetForeColor(ref Normal, colors.WindowText);

			UIAppearance.SetBrush(ref Disabled, Color.Transparent, colors.DisabledBorder, 0);
			UIAppearance.SetForeColor(ref Disabled, colors.DisabledText);

			UIAppearance.SetBrush(ref Focused, Color.Transparent, colors.FocusedBorder, 2);

			if (bkgnd != Background.BorderColor)
				Background.OnPropertyChanged(BrushProperty.BorderColor);
		}

		public void SetWindowApparence(UIThemeStyle colors, int border, bool bFocusable)
		{
			int oldBorder = Background.BorderThickness;

			UIAppearance.SetBrush(ref Normal, colors.Window, colors.Border, border);
			UIAppearance.SetForeColor(ref Normal, colors.WindowText);

			// Unlike SetControlApparence, the disabled state here gets a transparent fill.
			UIAppearance.SetBrush(ref Disabled, Color.Transparent, colors.DisabledBorder, -1);
			UIAppearance.SetForeColor(ref Disabled, colors.DisabledText);

			if (bFocusable)
				UIAppearance.SetBrush(ref Focused, Color.Transparent, colors.FocusedBorder, 2 * border);

			Background.OnPropertyChanged(BrushProperty.Color | (border != oldBorder ? BrushProperty.BorderThickness : 0));
		}

		/// <summary>
		/// Each present state is written against the matching state of the style's base appearance,
		/// so Style must be set; Normal is always written.
		/// </summary>
		internal void Write(UIWriter writer)
		{
			UIElementAppearance baseApp = Style.UIBaseAppearance;

			Normal.Write(writer, baseApp.Normal, ElementState.Normal);
			if (Disabled != null)
				Disabled.Write(writer, baseApp.Disabled, ElementState.Disabled);

			if (Focused != null)
				Focused.Write(writer, baseApp.Focused, ElementState.Focused);

			if (Pressed != null)
				Pressed.Write(writer, baseApp.Pressed, ElementState.Pressed);
		}

		/// <summary>
		/// Writes every present state in full, without comparing to a style.
		/// </summary>
		internal void WriteAll(UIWriter writer)
		{
			Normal.Write(writer, ElementState.Normal);
			if (Disabled != null)
				Disabled.Write(writer, ElementState.Disabled);

			if (Focused != null)
				Focused.Write(writer, ElementState.Focused);

			if (Pressed != null)
				Pressed.Write(writer, ElementState.Pressed);
		}
	}
}

namespace Renvaren.UIElements.Binding
{
	/// <summary>
	/// Reads binding-manager members by name, including non-public ones, through reflection.
	/// </summary>
	internal static class BindingHelper
	{
		/// <summary>
		/// Maps a manager's runtime type to a table of member name to MemberInfo; failed lookups
		/// are not cached, so a missing member is looked up again on every call.
		/// </summary>
		static Hashtable m_membersInfo = new Hashtable();

		private static MemberInfo GetMemberInfo(BindingManagerBase bmb, string memberName, bool bProperty)
		{
			Type t = bmb.GetType();
			Hashtable managerMembersInfo = m_membersInfo[t] as Hashtable;
			if (managerMembersInfo == null)
			{
				managerMembersInfo = new Hashtable();
				m_membersInfo[t] = managerMembersInfo;
			}

			MemberInfo mi = null;
			if (managerMembersInfo != null)
			{
				mi = managerMembersInfo[memberName] as MemberInfo;
				if (mi == null)
				{
					if (bProperty)
						mi = t.GetProperty(memberName, BindingFlags.NonPublic | BindingFlags.Public | BindingFlags.Instance);
					else
						mi = t.GetMethod(memberName, BindingFlags.NonPublic | BindingFlags.Public | BindingFlags.Instance);
					if (mi != null)
						managerMembersInfo[memberName] = mi;
				}
			}

			return mi;
		}

		/// <summary>
		/// Returns null when the manager is null or its type has no property with that name.
		/// </summary>
		public static object DataSource(BindingManagerBase bmb)
		{
			if (bmb != null)
			{
				PropertyInfo pi = GetMemberInfo(bmb, "DataSource", true) as PropertyInfo;
				if (pi != null)
					return pi.GetValue(bmb, null);
			}
			return null;
		}

		public static Type BindType(BindingManagerBase bmb)
		{
			if (bmb != null)
			{
				PropertyInfo pi = GetMemberInfo(bmb, "BindType", true) as PropertyInfo;
				if (pi != null)
					return (Type)pi.GetValue(bmb, null);
			}
			return null;
		}

		/// <summary>
		/// A dotted member is split into steps, e.g. "Customer.Address.City" gives three property
		/// names read in turn.
		/// </summary>
		public static object GetPropertyValue(BindingManagerBase bindingManager, string dataMember, object o)
		{
			if (o == null || String.IsNullOrEmpty(dataMember))
				return null;
			string[] propPath = dataMember.Split('.');
			return GetPropertyValue(bindingManager, propPath, o);
		}

		public static object GetPropertyValue(BindingManagerBase bindingManager, string[] propertyPath, object o)
		{
			// A single name is tried first against the manager's item properties; if not found
			// there, the generic walk below runs.
			if (propertyPath.Length == 1 && bindingManager != null)
			{
				PropertyDescriptor pd = bindingManager.GetItemProperties().Find(propertyPath[0], true);
				if (pd != null)
					return pd.GetValue(o);
			}

			PropertyDescriptor propDescriptor;
			// The update step applies each found descriptor to the current object before moving
			// on. For ["Address","City"], Address is read from o, then City from that result,
			// which is returned.
			for (int i = 0; i < propertyPath.Length; o = propDescriptor.GetValue(o), ++i)
			{
				// A null value partway along the path, or a name that isn't found, ends the walk
				// with null.
				if (o == null)
					return null;
				propDescriptor = TypeDescriptor.GetProperties(o).Find(propertyPath[i], true);
				if (propDescriptor == null)
					return null;
			}
			return o;
		}

		/// <summary>
		/// Returns the index of the first list item that equals value, or whose property equals it,
		/// using value.Equals; -1 when value or the manager is null or nothing matches.
		/// </summary>
		public static int FindPropertyValue(CurrencyManager bindingManager, string propName, object value)
		{
			object propertyValue;
			if (value != null && bindingManager != null)
			{
				if (String.IsNullOrEmpty(propName))
				{
					IList list = bindingManager.List;
					if (list != null)
					{
						int ic = 0;
						foreach (object o in list)
						{
							if (value.Equals(o))
								return ic;
							ic++;
						}
					}
					return -1;
				}
				else
				{
					PropertyDescriptor pd = bindingManager.GetItemProperties().Find(propName, true);
					if (pd != null)
					{
						// A list that supports searching does the lookup itself; otherwise every
						// item is checked in order.
						if (bindingManager.List is IBindingList && ((IBindingList)(bindingManager.List)).SupportsSearching)
						{
							return ((IBindingList)(bindingManager.List)).Find(pd, value);
						}
						else 
						{
							for (int i = 0; i < bindingManager.List.Count; i++)
							{
								propertyValue = pd.GetValue(bindingManager.List[i]);
								if (value.Equals(propertyValue))
									return i;
							}
						}
					}
					else
					{
						// A name not among the item properties is treated as a dotted path and
						// read from each item in turn.
						string[] propPath = propName.Split('.');
						IList list = bindingManager.List;
						for (int i = 0; i < list.Count; i++)
						{
							propertyValue = BindingHelper.GetPropertyValue(bindingManager, propPath, list[i]);
							if (value.Equals(propertyValue))
								return i;
						}
					}
				}
			}
			return -1;
		}
	}
}
