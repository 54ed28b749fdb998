using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Renvaren.Drawing;
using Renvaren.UIElements.Internals;

namespace Renvaren.UIElements.Controls
{
	/// <summary>
	/// A Windows Forms control that hosts a tree of elements: it paints them through a back buffer,
	/// routes mouse and keyboard input to them, and owns focus, mouse capture, touch gestures and
	/// layout suspension.
	/// </summary>
	public class UIElementControl : Control
	{
		/// <summary>The root element, drawn over the whole client area.</summary>
		internal UIElement m_elementCtrl;
		/// <summary>Layout suspension count; elements run no layout while it is above zero.</summary>
		internal int m_bSuspendLayout;

		UIElement m_focused;
		UIElement m_capture;
		UIMouseEventArgs m_mouse;
		bool m_paintLocked;
		bool m_paintPending;
		bool m_painting;
		Graphics m_bbGraphics;
		VirtualBitmap m_bbImage;
		// The control whose pixels are now in the shared back buffer, and the part it painted.
		static UIElementControl s_bbOwner;
		Rectangle m_validRect;

		public UIElementControl()
		{
			SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.UserPaint | ControlStyles.Opaque
				| ControlStyles.SupportsTransparentBackColor | ControlStyles.Selectable, true);
		}

		/// <summary>Makes root the element drawn over the whole control.</summary>
		protected void SetRootElement(UIElement root)
		{
			if (m_elementCtrl != null)
				m_elementCtrl.SetContainer(null, null);
			m_elementCtrl = root;
			if (root != null)
			{
				root.SetContainer(this, null);
				root.OnContainerResized(ClientSize);
			}
			Invalidate();
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				if (m_elementCtrl != null)
					m_elementCtrl.Dispose();
				ReleaseBackBuffer();
			}
			m_elementCtrl = null;
			m_focused = m_capture = null;
			base.Dispose(disposing);
		}

		#region Layout and scaling
		public bool IsLayoutSuspended
		{
			get { return m_bSuspendLayout > 0; }
		}

		public void SuspendElementLayout()
		{
			m_bSuspendLayout++;
		}

		/// <summary>
		/// Ends one suspension. At zero, every panel lays out again and the control repaints;
		/// performLayout also brings scroll positions back inside their documents.
		/// </summary>
		public void ResumeElementLayout(bool performLayout)
		{
			if (m_bSuspendLayout > 0)
				m_bSuspendLayout--;
			if (m_bSuspendLayout == 0 && m_elementCtrl != null)
			{
				m_elementCtrl.OnContainerResized(ClientSize);
				Relayout(m_elementCtrl, performLayout);
				Invalidate();
			}
		}

		static void Relayout(UIElement e, bool validateScroll)
		{
			UIPanel p = e as UIPanel;
			if (p != null)
			{
				p.SetFlags(ElementInternalFlags.LayoutUpdated | ElementInternalFlags.RearrangePanel | ElementInternalFlags.RecalculateBounds, true);
				p.Rearrange(false);
				foreach (UIElement c in p.Children)
					Relayout(c, validateScroll);
			}
			else
				e.SetFlags(ElementInternalFlags.LayoutUpdated | ElementInternalFlags.RecalculateBounds, true);
			UIScrollView sv = e as UIScrollView;
			if (sv != null && validateScroll)
				sv.SetScrollPosition(sv.ScrollPosition, true);
		}

		internal bool IsScaled { get; set; }

		/// <summary>Scales every element by factor.</summary>
		public new void Scale(SizeF factor)
		{
			if (m_elementCtrl != null)
				m_elementCtrl.Scale(factor);
			IsScaled = true;
		}

		protected override void OnResize(EventArgs e)
		{
			base.OnResize(e);
			if (m_elementCtrl != null && !m_elementCtrl.HasFlags(ElementInternalFlags.LockOnResized))
				m_elementCtrl.OnContainerResized(ClientSize);
			Invalidate();
		}

		/// <summary>A new element joined the tree; it takes the control's scaling.</summary>
		internal void ElementAdded(UIElement e)
		{
			if (IsScaled)
				e.ScaleIfNotScaled();
			e.Invalidate();
		}

		/// <summary>An element left the tree: it loses focus and mouse capture.</summary>
		internal void ElementRemoved(UIPanel parent, UIElement e)
		{
			if (Contains(e, m_focused))
				SetFocusedElement(null);
			if (Contains(e, m_capture))
				m_capture = null;
			if (m_mouse != null && Contains(e, m_mouse.m_element))
				m_mouse = null;
			if (parent != null && !parent.IsDisposed)
				parent.Invalidate();
		}

		static bool Contains(UIElement root, UIElement e)
		{
			for (; e != null; e = e.Parent)
				if (e == root)
					return true;
			return false;
		}
		#endregion

		#region Painting
		/// <summary>While set, the control neither invalidates nor paints; unlocking repaints what was asked.</summary>
		internal bool PaintLocked
		{
			get { return m_paintLocked; }
			set
			{
				m_paintLocked = value;
				if (!value && m_paintPending)
				{
					m_paintPending = false;
					Invalidate();
				}
			}
		}

		/// <summary>False while the elements paint: what a paint pass changes on its templates needs no new paint.</summary>
		internal bool CanInvalidate
		{
			get { return !IsDisposed && !m_painting; }
		}

		internal bool CanScroll
		{
			get { return Visible && IsHandleCreated && !IsDisposed; }
		}

		/// <summary>The colour behind transparent elements.</summary>
		public Color ParentBackColor
		{
			get
			{
				Color c = BackColor;
				for (Control p = Parent; c.A == 0 && p != null; p = p.Parent)
					c = p.BackColor;
				return c.A == 0 ? SystemColors.Control : c;
			}
		}

		protected override void OnInvalidated(InvalidateEventArgs e)
		{
			if (s_bbOwner == this && e.InvalidRect.IntersectsWith(m_validRect))
				m_validRect = Rectangle.Empty;
			base.OnInvalidated(e);
		}

		protected override void OnPaintBackground(PaintEventArgs pevent)
		{
		}

		protected override void OnPaint(PaintEventArgs pe)
		{
			if (m_paintLocked)
			{
				m_paintPending = true;
				return;
			}
			Rectangle clip = pe.ClipRectangle;
			UpdateBackBuffer(VirtualBackBufferManager.GetBackBuffer("BackBuffer"), ref clip, pe.Graphics);
			base.OnPaint(pe);
		}

		/// <summary>A Graphics drawing into the shared back buffer, clipped to clip when it is not empty.</summary>
		internal Graphics GetBackBufferGraphics(VirtualBackBuffer bb, Rectangle clip)
		{
			VirtualBitmap img = bb.GetImage(this);
			if (img != m_bbImage || m_bbGraphics == null)
			{
				ReleaseBackBuffer();
				m_bbImage = img;
				m_bbGraphics = img.CreateGraphics();
				ScrollDCApi.Register(m_bbGraphics, img.Bitmap);
			}
			if (clip.IsEmpty)
				m_bbGraphics.ResetClip();
			else
				m_bbGraphics.SetClip(clip);
			return m_bbGraphics;
		}

		void ReleaseBackBuffer()
		{
			if (m_bbGraphics != null)
				m_bbGraphics.Dispose();
			m_bbGraphics = null;
			m_bbImage = null;
			if (s_bbOwner == this)
				s_bbOwner = null;
		}

		internal bool HasValidBackBuffer(Rectangle r)
		{
			return s_bbOwner == this && m_bbImage != null && m_validRect.Contains(r);
		}

		/// <summary>Paints the elements inside clip into the back buffer, then copies that part to g.</summary>
		internal void UpdateBackBuffer(VirtualBackBuffer bb, ref Rectangle clip, Graphics g)
		{
			clip.Intersect(ClientRectangle);
			if (clip.Width <= 0 || clip.Height <= 0)
				return;
			Graphics bg = GetBackBufferGraphics(bb, Rectangle.Empty);
			PaintElements(bg, clip);
			if (s_bbOwner != this)
				m_validRect = Rectangle.Empty;
			s_bbOwner = this;
			m_validRect = m_validRect.IsEmpty ? clip : Rectangle.Union(m_validRect, clip);
			if (g != null)
				GraphicsEx.DrawImageEx(g, m_bbImage, clip.X, clip.Y, clip);
		}

		internal Graphics UpdateBackBuffer(Rectangle r)
		{
			UpdateBackBuffer(VirtualBackBufferManager.GetBackBuffer("BackBuffer"), ref r, null);
			return GetBackBufferGraphics(VirtualBackBufferManager.GetBackBuffer("BackBuffer"), Rectangle.Empty);
		}

		/// <summary>The back buffer as it is on screen; parts not painted since the last change are painted first.</summary>
		internal Graphics UpdateInvalidBackBuffer(Rectangle r)
		{
			if (!HasValidBackBuffer(r))
				return UpdateBackBuffer(r);
			return GetBackBufferGraphics(VirtualBackBufferManager.GetBackBuffer("BackBuffer"), Rectangle.Empty);
		}

		void PaintElements(Graphics g, Rectangle clip)
		{
			g.ResetClip();
			using (SolidBrush b = new SolidBrush(ParentBackColor))
				g.FillRectangle(b, clip);
			if (m_elementCtrl == null || !m_elementCtrl.ElementIsVisible)
				return;
			m_painting = true;
			try
			{
				using (UIPaintEventArgs e = new UIPaintEventArgs(g, clip, null, m_bbImage))
					m_elementCtrl.DrawElement(e, m_elementCtrl.Bounds.Location);
			}
			finally
			{
				m_painting = false;
				g.ResetClip();
			}
		}

		/// <summary>Dims r by blending the background colour over it with the given alpha.</summary>
		internal void ApplyAlpha(Graphics g, Rectangle r, int alpha)
		{
			using (SolidBrush b = new SolidBrush(Color.FromArgb(alpha, ParentBackColor)))
				g.FillRectangle(b, r);
		}
		#endregion

		#region Focus and keyboard
		public UIElement FocusedElement
		{
			get { return m_focused; }
		}

		/// <summary>
		/// Moves the focus to e (null clears it). A disabled, hidden or non-focusable element, or a
		/// GettingFocus handler that cancels, keeps the focus where it was.
		/// </summary>
		public bool SetFocusedElement(UIElement e)
		{
			if (e == m_focused)
				return true;
			if (e != null)
			{
				if (!e.IsFocusable || !e.IsEnabledVisible || e.ElementContainer != this)
					return false;
				CancelEventArgs ce = new CancelEventArgs();
				e.OnGettingFocus(ce);
				if (ce.Cancel)
					return false;
			}
			UIElement old = m_focused;
			m_focused = e;
			if (old != null)
				old.OnLostFocus();
			if (m_focused != e)
				return m_focused != null;
			if (e != null)
			{
				if (CanFocus && !Focused)
					Focus();
				e.OnGotFocus();
			}
			return true;
		}

		/// <summary>Takes the focus away from e or from an element inside it.</summary>
		internal void ResetFocus(UIElement e)
		{
			if (Contains(e, m_focused))
				SetFocusedElement(null);
		}

		protected override bool IsInputKey(Keys keyData)
		{
			switch (keyData & Keys.KeyCode)
			{
				case Keys.Left:
				case Keys.Right:
				case Keys.Up:
				case Keys.Down:
				case Keys.Tab:
				case Keys.Return:
					return m_focused != null;
			}
			return base.IsInputKey(keyData);
		}

		protected override void OnKeyDown(KeyEventArgs e)
		{
			if (m_focused != null)
				m_focused.ProcessKeyDown(e);
			if (!e.Handled)
				base.OnKeyDown(e);
		}

		protected override void OnKeyUp(KeyEventArgs e)
		{
			if (m_focused != null)
				m_focused.ProcessKeyUp(e);
			if (!e.Handled)
				base.OnKeyUp(e);
		}

		protected override void OnKeyPress(KeyPressEventArgs e)
		{
			if (m_focused != null)
				m_focused.ProcessKeyPress(e);
			if (!e.Handled)
				base.OnKeyPress(e);
		}
		#endregion

		#region Mouse
		internal UIElement MouseCapture
		{
			get { return m_capture; }
		}

		internal void SetCapture(UIElement e)
		{
			m_capture = e;
			Capture = true;
		}

		internal void ReleaseCapture(UIElement e)
		{
			if (m_capture == e)
				m_capture = null;
		}

		/// <summary>
		/// The nearest scroll view from start up that takes a drag in dir. One that is already at its
		/// end in that direction hands the drag to an outer one, if there is one.
		/// </summary>
		internal static UIElement GetScrollableParent(UIElement start, UIMouseEventArgs e, GestureDirection dir, int level)
		{
			for (UIElement p = start; p != null; p = p.Parent)
			{
				UIScrollView sv = p as UIScrollView;
				if (sv != null && sv.GestureEnabled(e, dir))
				{
					if (sv.GesturePossible(e, dir))
						return sv;
					return GetScrollableParent(sv.Parent, e, dir, level + 1) ?? sv;
				}
			}
			return null;
		}

		protected override void OnMouseDown(MouseEventArgs me)
		{
			base.OnMouseDown(me);
			if (m_elementCtrl == null || !m_elementCtrl.IsEnabledVisible)
				return;
			if (CanFocus && !Focused)
				Focus();
			MouseGesture.Start(me.Location);
			m_mouse = new UIMouseEventArgs(m_elementCtrl, me);
			m_capture = null;
			m_elementCtrl.ProcessMouseDown(m_mouse);
			UIElement target = m_mouse != null ? m_mouse.m_element : null;
			for (UIElement t = target; t != null; t = t.Parent)
				if (t.IsFocusable && t.IsEnabledVisible && !t.IsContainersPanel)
				{
					SetFocusedElement(t);
					break;
				}
		}

		protected override void OnMouseMove(MouseEventArgs me)
		{
			base.OnMouseMove(me);
			UIMouseEventArgs e = m_mouse;
			if (e == null || me.Button == MouseButtons.None)
				return;
			e.Set(me);
			GestureDirection dir = MouseGesture.Move(me.Location);
			if (dir != GestureDirection.None && m_capture == null)
			{
				UIElement sv = GetScrollableParent(e.m_element, e, dir, 0);
				if (sv != null)
				{
					MouseGesture.HasTouchMove = dir;
					e.SetNewActiveElement(sv);
					sv.OnMouseGestureStarted(e, dir);
				}
			}
			UIElement target = m_capture ?? e.m_element;
			if (target != null)
			{
				if (target == m_capture)
					e.Set(target, true);
				target.OnMouseMove(e);
			}
		}

		protected override void OnMouseUp(MouseEventArgs me)
		{
			base.OnMouseUp(me);
			UIMouseEventArgs e = m_mouse;
			m_mouse = null;
			if (e == null)
				return;
			e.Set(me);
			UIElement target = m_capture ?? e.m_element;
			bool gesture = MouseGesture.HasTouchMove != GestureDirection.None;
			if (target != null)
			{
				e.Set(target, true);
				bool click = !gesture && e.MouseInElement(target);
				UIElement root = m_elementCtrl;
				// Panels pass the up event on to the child that took the down event.
				if (m_capture == null && root != null && root != target)
					root.OnMouseUp(e);
				else
					target.OnMouseUp(e);
				if (click && !target.IsDisposed && target.IsEnabledVisible)
					target.OnClick(e);
			}
			m_capture = null;
			Capture = false;
			MouseGesture.Reset();
		}

		/// <summary>The state of the drag that the mouse now makes.</summary>
		internal static class MouseGesture
		{
			/// <summary>Distance in pixels after which a press turns into a drag.</summary>
			internal static int MoveTreshold = 10;
			static Point s_start;
			static Point s_current;

			internal static GestureDirection HasTouchMove { get; set; }

			/// <summary>From the current point to the press: the way the content scrolls.</summary>
			internal static Point MoveVector
			{
				get { return new Point(s_start.X - s_current.X, s_start.Y - s_current.Y); }
			}

			internal static void Start(Point p)
			{
				s_start = s_current = p;
				HasTouchMove = GestureDirection.None;
			}

			/// <summary>The direction of a drag that has just passed the threshold, else None.</summary>
			internal static GestureDirection Move(Point p)
			{
				s_current = p;
				if (HasTouchMove != GestureDirection.None)
					return GestureDirection.None;
				int dx = Math.Abs(p.X - s_start.X), dy = Math.Abs(p.Y - s_start.Y);
				if (Math.Max(dx, dy) <= MoveTreshold)
					return GestureDirection.None;
				return dx > dy ? GestureDirection.HorizontalTouch : GestureDirection.VerticalTouch;
			}

			internal static void Reset()
			{
				HasTouchMove = GestureDirection.None;
			}
		}
		#endregion

		#region XML
		/// <summary>
		/// Reads the control from the current XML element: Name, Size, BackColor and the root element
		/// (the first Element child).
		/// </summary>
		public virtual void ReadXml(UIReader reader)
		{
			string v;
			if (!string.IsNullOrEmpty(v = reader.GetAttribute("Name")))
				Name = v;
			if (!string.IsNullOrEmpty(v = reader.GetAttribute("Size")))
				Size = System.ComponentModel.DVConversion.SizeFromString(v);
			if (!string.IsNullOrEmpty(v = reader.GetAttribute("BackColor")))
				BackColor = reader.ToColor(v);
			if (reader.IsEmptyElement)
				return;
			while (reader.Read())
			{
				if (reader.NodeType == System.Xml.XmlNodeType.Element)
				{
					if (reader.Name == "Element")
						ReadRootElement(reader);
					else
						reader.Skip();
				}
				else if (reader.NodeType == System.Xml.XmlNodeType.EndElement)
					break;
			}
		}

		internal virtual void ReadRootElement(UIReader reader)
		{
			UIElement root = reader.CreateObject(reader["Type"]) as UIElement;
			if (root != null)
			{
				root.ReadXml(reader);
				SetRootElement(root);
			}
		}
		#endregion
	}

	/// <summary>A host control whose root element is a panel; elements are added to Children.</summary>
	public class UIElementPanelControl : UIElementControl
	{
		public UIElementPanelControl()
		{
			SetRootElement(new UIPanel());
		}

		/// <summary>The elements of the root panel.</summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public UIElement.UIElementCollection Children
		{
			get { return ((UIPanel)m_elementCtrl).Children; }
		}

		/// <summary>An Element child of the XML is added to the root panel.</summary>
		internal override void ReadRootElement(UIReader reader)
		{
			UIElement e = reader.CreateObject(reader["Type"]) as UIElement;
			if (e != null)
			{
				e.ReadXml(reader);
				Children.Add(e);
			}
		}
	}
}
