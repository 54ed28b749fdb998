/*
 * Holds an optional brush and an optional text style, and either one may be null. Most helpers are
 * static and take the appearance by ref. This lets them create the object and its parts only when
 * there is something visible or non-empty to store; otherwise a null appearance stays null. Copy
 * and Move fill a destination from a source. Where the source lacks a part, they reset the
 * destination's part in place rather than setting it to null. The two Write overloads serialize
 * the parts under per-state element names taken from UIStyle. One writes only parts that differ
 * from a base appearance; the other writes every non-empty part.
 */
using System;
using System.Drawing;

namespace Renvaren.UIElements
{
	#region class UIAppearance
	internal class UIAppearance
	{
		#region Fields
		/// <summary>
		/// Several checks use UIBrush.IsNull rather than a plain null test, so a brush that has
		/// been allocated can still count as empty.
		/// </summary>
		internal UIBrush m_brush;
		internal UIText  m_text;
		#endregion
		#region Ctor
		public UIAppearance()
		{
		}
		public UIAppearance(UIBrush brsh, UIText txt)
		{
			m_text = txt;
			m_brush = brsh;
		}
		/// <summary>
		/// Makes a deep copy: the brush is copied into a new UIBrush and the text is cloned. With
		/// bCreateObj true, parts the source lacks become new empty objects instead of null. obj
		/// must not be null.
		/// </summary>
		public UIAppearance(UIAppearance obj, bool bCreateObj)
		{
			if (UIBrush.IsNull(obj.m_brush) == false)
			{
				m_brush = new UIBrush();
				m_brush.Copy(obj.m_brush);
			}
			else if (bCreateObj)
				m_brush = new UIBrush();
			if (obj.m_text != null)
				m_text = obj.m_text.Clone();
			else if (bCreateObj)
				m_text = new UIText();
		}
		#endregion

		#region Utilities Methods
		/// <summary>
		/// Disposes the brush, drops the text, and also nulls the caller's variable through the
		/// ref.
		/// </summary>
		internal static void Dispose(ref UIAppearance a)
		{
			if (a == null)
				return;
			if (a.m_brush != null)
			{
				a.m_brush.Dispose();
				a.m_brush = null;
			}
			a.m_text = null;
			a = null;
		}
		
		public static UIText GetText(UIAppearance a)
		{
			return a != null ? a.m_text : null;
		}
		/// <summary>
		/// Unlike the non-ref overload, this one creates the appearance and its text when they are
		/// missing, so the result is never null.
		/// </summary>
		public static UIText GetText(ref UIAppearance a)
		{
			if (a == null)
				a = new UIAppearance();
			if (a.m_text == null)
				return a.m_text = new UIText();
			return a.m_text;
		}
		/// <summary>
		/// Replaces any existing text with a fresh UIText, which discards its previous settings.
		/// </summary>
		public static void SetText(ref UIAppearance a)
		{
			if (a == null)
				a = new UIAppearance();
			a.m_text = new UIText();
		}
		public static void Set(ref UIAppearance a, UIText txt)
		{
			if (a == null)
				a = new UIAppearance();
			a.m_text = txt;
		}
		/// <summary>
		/// A null txt leaves a untouched, even when a is null. Set, by contrast, stores null.
		/// </summary>
		public static void SetNotNull(ref UIAppearance a, UIText txt)
		{
			if (txt == null)
				return;
			if (a == null)
				a = new UIAppearance();
			a.m_text = txt;
		}
		public static void ResetText(UIAppearance a)
		{
			if (a != null && a.m_text != null)
				a.m_text.Reset();
		}
		public static void SetNotNull(ref UIAppearance a, UIBrush txt)
		{
			if (txt == null)
				return;
			if (a == null)
				a = new UIAppearance();
			a.m_brush = txt;
		}
		/// <summary>
		/// A colour with alpha 0 only updates text that already exists. For example,
		/// Color.Transparent with a null a leaves a null.
		/// </summary>
		public static void SetForeColor(ref UIAppearance a, Color col)
		{
			if (col.A > 0)
				UIAppearance.GetText(ref a).ForeColor = col;
			else if (a != null && a.m_text != null)
				a.m_text.ForeColor = col;
		}
		public static void SetText(ref UIAppearance a, Font fnt, Color col)
		{
			// A visible colour or a font forces the text to be created, and then both are
			// assigned, so a null font clears an existing one. In the else branch only the colour
			// changes.
			if (col.A > 0 || fnt != null)
			{
				UIText txt = UIAppearance.GetText(ref a);
				txt.ForeColor = col;
				txt.Font = fnt;
			}
			else if (a != null && a.m_text != null)
				a.m_text.ForeColor = col;
		}

		public static void CopyText(ref UIAppearance dst, UIAppearance src)
		{
			// An empty source resets the destination text in place and keeps the object.
			if (src == null || src.m_text == null || src.m_text.IsEmpty)
			{
				if (dst != null && dst.m_text != null)
					dst.m_text.Reset();
			}
			else
			{
				if (dst == null)
					dst = new UIAppearance();
				if (dst.m_text == null)
					dst.m_text = new UIText();
				dst.m_text.Copy(src.m_text);
			}
		}
		/// <summary>
		/// Returns true for "differs". The same reference gives false. A null src, or a missing
		/// text on either side, counts as changed. Otherwise the result rests on UIText.Equals.
		/// </summary>
		public bool TextChanged(UIAppearance src)
		{
			if (this == src)
				return false;
			if (src != null)
			{
				UIText text = src.m_text;
				if (this.m_text != null && text != null && this.m_text.Equals(text) == true)
					return false;
			}
			return true;
		}
		#endregion
		#region Utilities Brush Methods
		public static bool HasBrush(UIAppearance a)
		{
			return (a != null && UIBrush.IsNull(a.m_brush) == false);
		}
		public static UIBrush GetBrush(UIAppearance a)
		{
			return a != null ? a.m_brush : null;
		}
		/// <summary>
		/// Creates a missing brush with UIBrush(-1), whereas the copy paths use the parameterless
		/// constructor.
		/// </summary>
		public static UIBrush GetBrush(ref UIAppearance a)
		{
			if (a == null)
				a = new UIAppearance();
			if (a.m_brush == null)
				a.m_brush = new UIBrush(-1);
			return a.m_brush;
		}
		public static void SetBrush(ref UIAppearance a, Color col, Color border, int thickness)
		{
			// Works like SetForeColor: fully transparent colours only update an existing brush,
			// and in that case -1 is passed instead of thickness.
			if (col.A > 0 || border.A > 0)
				UIAppearance.GetBrush(ref a).SetBrush(col, border, thickness, false);
			else if (a != null)
			{
				UIBrush brsh;
				if ((brsh = a.m_brush) != null)
					brsh.SetBrush(col, border, -1, false);
			}
		}
		/// <summary>
		/// Gradient colours always allocate the appearance and brush; there is no alpha test here.
		/// </summary>
		public static void SetBrush(ref UIAppearance a, Renvaren.Drawing.GradientColor col, Color border, int thickness)
		{
			if (a == null)
				a = new UIAppearance();
			if (a.m_brush == null)
				a.m_brush = new UIBrush(-1);
			a.m_brush.SetBrush(col, border, thickness, false);
		}
		public static void ResetBrush(UIAppearance a)
		{
			if (a != null && a.m_brush != null)
				a.m_brush.MakeNULL();
		}
		public static void CopyBrush(ref UIAppearance dst, UIAppearance src)
		{
			if (src == null || UIBrush.IsNull(src.m_brush))
			{
				if (dst != null && dst.m_brush != null)
					dst.m_brush.MakeNULL();
			}
			else
			{
				if (dst == null)
					dst = new UIAppearance();
				if (dst.m_brush == null)
					dst.m_brush = new UIBrush();
				dst.m_brush.Copy(src.m_brush);
			}
		}
		internal static void Scale(ref UIAppearance b, float dx, float dy, bool bForce)
		{
			if (b != null && b.m_brush != null)
				b.m_brush.Scale(dx, dy, bForce);
			
		}
		public bool BrushChanged(UIAppearance src)
		{
			if (this == src)
				return false;
			if (src != null)
			{
				UIBrush brsh = src.m_brush;
				if (this.m_brush != null && brsh != null && this.m_brush.Equals(brsh) == true)
					return false;
			}
			return true;
		}
		#endregion
		#region Operations
		/// <summary>
		/// A null source resets dst in place. When both are null, dst stays null.
		/// </summary>
		internal static void Move(ref UIAppearance dst, UIAppearance src)
		{
			if (src == null && dst == null)
				return;
			if (src == null)
			{
				dst.Reset();
				return;
			}
			if (dst == null)
				dst = new UIAppearance();
			dst.Move(src);
		}
		internal static void Copy(ref UIAppearance dst, UIAppearance src)
		{
			if (src == null)
			{
				if (dst != null)
					dst.Reset();
			}
			else
			{
				if (dst == null)
					dst = new UIAppearance();
				dst.Copy(src);
			}
		}
		#endregion

		#region Operations
		private void Reset()
		{
			if (m_brush != null)
				m_brush.MakeNULL();
			if (m_text != null)
				m_text.Reset();
		}
		/// <summary>
		/// For each part present on either side: if the source lacks it, the existing own part is
		/// reset; otherwise the part is created if needed and then moved. obj must not be null.
		/// </summary>
		private void Move(UIAppearance obj)
		{
			if (m_brush != null || obj.m_brush != null)
			{
				if (obj.m_brush == null)
					m_brush.MakeNULL(); 
				else
				{
					if (m_brush == null) 
						m_brush = new UIBrush(); 
					m_brush.Move(obj.m_brush);
				}
			}
			if (m_text != null || obj.m_text != null)
			{
				if (obj.m_text == null)
					m_text.Reset();
				else
				{
					if (m_text == null)
						m_text = new UIText();
					m_text.Move(obj.m_text);
				}
			}
		}
		private void Copy(UIAppearance obj)
		{
			if (m_brush != null || obj.m_brush != null)
			{
				if (obj.m_brush == null)
					m_brush.MakeNULL(); 
				else
				{
					if (m_brush == null) 
						m_brush = new UIBrush(); 
					m_brush.Copy(obj.m_brush);
				}
			}
			if (m_text != null || obj.m_text != null)
			{
				if (obj.m_text == null)
					m_text.Reset();
				else
				{
					if (m_text == null)
						m_text = new UIText();
					m_text.Copy(obj.m_text);
				}
			}
		}
		#endregion

		#region Serialize
		/// <summary>
		/// Writes only the parts that differ from src. state indexes the UIStyle name arrays, so
		/// its value must lie within them.
		/// </summary>
		internal void Write(UIWriter writer, UIAppearance src, ElementState state)
		{
			if (m_brush != null && BrushChanged(src) == true)
				m_brush.WriteXml(writer, Renvaren.UIElements.Themes.UIStyle.bkgndNames[(int) state]);
			if (m_text != null && TextChanged(src) == true)
				m_text.WriteXml(writer, Renvaren.UIElements.Themes.UIStyle.txtNames[(int) state]);
		}
		/// <summary>
		/// Skips a brush that IsNull reports as empty and text that reports IsEmpty.
		/// </summary>
		internal void Write(UIWriter writer, ElementState state)
		{
			if (UIBrush.IsNull(m_brush) == false)
				m_brush.WriteXml(writer, Renvaren.UIElements.Themes.UIStyle.bkgndNames[(int) state]);
			if (m_text != null && m_text.IsEmpty == false)
				m_text.WriteXml(writer, Renvaren.UIElements.Themes.UIStyle.txtNames[(int) state]);
		}
		#endregion
	}
	#endregion
}
