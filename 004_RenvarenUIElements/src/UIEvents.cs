using System;
using System.Drawing;
using System.Windows.Forms;
using Renvaren.Drawing;
using Renvaren.UIElements.Internals;


namespace Renvaren.UIElements
{
    /// <summary>
	/// para of UIScrollPositionChanged event
	/// </summary>
	public class UIScrollPositionChangedEvent : EventArgs
	{

		/// <summary>
		/// Immutable arguments for a change of scroll position along a single axis.
		/// </summary>
		private Orientation m_orientation;
		private ScrollType m_type;
		private int m_newPos;


		/// <summary>
		/// Create UIScrollBarEvent instance
		/// </summary>
		/// <param name="orientation">scroll bar orientation</param>
        /// <param name="type">does scrolling confirm with quick stop</param>
        /// <param name="newPos">new position</param>
		public UIScrollPositionChangedEvent(ScrollType type, Orientation orientation, int newPos)
		{
			m_orientation = orientation;
            m_newPos = newPos;
		    m_type = type;
		}

        /// <summary>
        ///  Gets does scrolling confirm with quick stop
        /// </summary>
        public ScrollType ScrollType
        {
            get { return m_type; }
        }

        /// <summary>
        /// Specifies scrollbar orientation
        /// </summary>
		public Orientation Orientation
		{
			get { return m_orientation; }
		}

        /// <summary>
        /// Specifies the current scroll box position
        /// </summary>
        public int CurrentPosition
        {
            get { return m_newPos; }
        }
	}

	/// <summary>
	/// Para of UIScrollView events
	/// </summary>
	public class UIScrollEventArgs:EventArgs
	{
		/// <summary>
		/// Unlike UIScrollPositionChangedEvent, this carries both axes as points, holding the old
		/// and new scroll positions.
		/// </summary>
		ScrollType m_type;
		Point m_oldPos;
		Point m_newPos;

		/// <summary>
		/// Create instance of para with type, old and new scroll position as para.
		/// </summary>
		/// <param name="type">type of scroll</param>
		/// <param name="oldPos">old scroll position</param>
		/// <param name="newPos">new scroll position</param>
		public UIScrollEventArgs(ScrollType type,Point oldPos,Point newPos)
		{
			m_type = type;
			m_oldPos = oldPos;
			m_newPos = newPos;
		}

        /// <summary>
        /// Lets the library refill one instance instead of allocating a new one for every scroll
        /// event.
        /// </summary>
        internal void Set(ScrollType type,Point oldPos,Point newPos)
        {
            m_type = type;
            m_oldPos = oldPos;
            m_newPos = newPos;
        }

		/// <summary>
		/// Gets type of scroll
		/// </summary>
		public ScrollType Type
		{
			get{return m_type;}
		}

		/// <summary>
		/// Gets old scroll position
		/// </summary>
		public Point OldScrollPosition
		{
			get{return m_oldPos;}
		}

		/// <summary>
		/// Gets new scroll position
		/// </summary>
		public Point NewScrollPosition
		{
			get{return m_newPos;}
		}
	}
}
