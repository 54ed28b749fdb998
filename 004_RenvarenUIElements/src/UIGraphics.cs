using System;
using System.Drawing;
using Renvaren.UIElements.Internals;


namespace Renvaren.UIElements
{
	/// <summary>
	/// Helps when you plan direct drawing to the screen instead of using paint event
	/// </summary>
	public class UIGraphics : IDisposable
	{
		private Graphics m_graphics;
		private IntPtr m_hDC = IntPtr.Zero;
		private IntPtr m_hWnd = IntPtr.Zero;


		/// <summary>
		/// Creates new <see cref="UIGraphics">UIGraphics</see> instance and sets its transformation origin to the upper left corner of the provided element.
		/// </summary>
		/// <param name="element">The UIElement from which we want to create UIGraphics</param>
		/// <returns>New instance of the <see cref="UIGraphics">UIGraphics</see> or null on failure.</returns>
		public static UIGraphics FromElement(UIElement element)
		{
			return new UIGraphics(element);
		}

		/// <summary>
		/// Constructor that sets transformation origin of new <see cref="UIGraphics">UIGraphics</see> instance to position of the provided element
		/// </summary>
		/// <param name="element">UIElement that provides transformation origin</param>
		private UIGraphics(UIElement element)
		{
			// Gets the container's window DC and moves the viewport origin to the element, so
			// drawing at 0,0 lands on the element's top-left corner.
			if (element == null)
				throw new ArgumentNullException("element");

			if(element.ElementContainer != null)
			{
				m_hWnd = element.ElementContainer.Handle;
				m_hDC = NativeMethods.GetDC(m_hWnd);
				if(m_hDC != IntPtr.Zero)
				{
					// A hidden element gets an empty rectangle, so the clip leaves nothing to draw
					// on.
					Rectangle rc = element.Visible ? element.ElementToContainer() : Rectangle.Empty;
                    NativeMethods.SetViewportOrgEx(m_hDC, rc.X, rc.Y, IntPtr.Zero);
		
					m_graphics = Graphics.FromHdc(m_hDC);
					// On Windows CE the clip is given in container coordinates; elsewhere it is
					// relative to the moved origin.
					if (NativeMethods.UnderCE)
						m_graphics.Clip = new Region(rc);
					else
						m_graphics.Clip = new Region(new Rectangle(0,0,rc.Width, rc.Height));
				}
				else 
				{
					// If no DC is available, falls back to the container's graphics with no offset
					// or clip.
					m_graphics = element.ElementContainer.CreateGraphics();
				}
			}
			else
			{
				// Without a container this is the screen DC, and m_graphics stays null if that DC
				// cannot be obtained.
				m_hWnd = IntPtr.Zero;
				m_hDC = NativeMethods.GetDC(m_hWnd);
				if(m_hDC != IntPtr.Zero)
					m_graphics = Graphics.FromHdc(m_hDC);
			}
		}


		/// <summary>
		/// A Destructor of <see cref="UIGraphics">UIGraphics</see>. The Destructor calls Dispose(false).
		/// </summary>
		~UIGraphics()
		{
			Dispose(false);
		}

		/// <summary>
		/// Releases all resources used by this <see cref="UIGraphics">UIGraphics</see> instance. The Dispose methods is inherited from IDisposable.
		/// </summary>
		public void Dispose()
		{
			Dispose(true);
			System.GC.SuppressFinalize(this);
		}


		/// <summary>
		/// Releases all resources used by this <see cref="UIGraphics">UIGraphics</see> instance. The Dispose method calls the virtual method Dispose(true).
		/// </summary>
		protected virtual void Dispose(bool disposing)
		{
			// The managed Graphics is disposed only on an explicit Dispose. The native DC is
			// released on both paths so it is not leaked.
			if(disposing)
			{
                if (m_graphics != null)
                    m_graphics.Dispose();
			}
			m_graphics = null;
            if (m_hDC != IntPtr.Zero)
                NativeMethods.ReleaseDC(m_hWnd, m_hDC);
			m_hWnd = IntPtr.Zero;
			m_hDC = IntPtr.Zero;
		}

		/// <summary>
		/// Gets <see cref="Graphics">Graphics</see> instance of this <see cref="UIGraphics">UIGraphics</see> instance.
		/// </summary>
		public Graphics Graphics
		{
			get
			{
				return m_graphics;
			}
		}
	}
}
