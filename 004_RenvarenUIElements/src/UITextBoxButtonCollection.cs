/*
 * Keeps an ordered list of UITextBoxButton objects for one UITextBox owner and relays their events
 * as collection events carrying the button and its current index. Add and Insert prepare each
 * button (template registration, alignment, sizeable layout, stored scale factor), raise Inserted
 * and only then hook its events. RemoveAt and Clear unhook buttons before removing them and raise
 * Removed or Cleared, and a disposed button removes itself. Reads through the typed indexer or the
 * enumerator re-prepare a button whose registration no longer matches the owner.
 */
using System;
using System.Collections;
using System.Drawing;

namespace Renvaren.UIElements
{
	public class UITextBoxButtonCollection : IList
	{
		private UITextBox					m_owner;
		private SizeF						m_scaleFactor;
		private ArrayList					m_list;
		private UIInvalidateEventHandler	m_buttonInvalidated;
		private EventHandler				m_buttonChanged;
		private UIMouseEventHandler			m_buttonClick;
		private EventHandler				m_buttonDisposed;
		private bool						m_suspendChangeEvents;

		public UITextBoxButtonCollection( UITextBox owner )
		{
			m_owner = owner;
			// A factor of 1 by 1 means PrepareButton does no scaling until Scale stores another
			// factor.
			m_scaleFactor = new SizeF( 1f, 1f );
			m_list = new ArrayList();
			// The handlers are created once, so RemoveButtonEvents detaches exactly the delegates
			// that AddButtonEvents attached.
			m_buttonInvalidated = new UIInvalidateEventHandler( ButtonInvalidated );
			m_buttonChanged = new EventHandler( ButtonChanged );
			m_buttonClick = new UIMouseEventHandler( ButtonClick );
			m_buttonDisposed = new EventHandler( ButtonDisposed );
			m_suspendChangeEvents = false;
		}

		#region Public methods

		public int Add( UITextBoxButton button )
		{
			return List.Add( button );
		}

		public void Clear()
		{
			// List[i] goes through the explicit IList indexer, which reads the inner list
			// directly, so buttons are unhooked without being re-prepared. Cleared carries a null
			// button and index -1.
			for( int i = 0; i < Count; i++ )
			{
				RemoveButtonEvents( (UITextBoxButton)List[ i ] );
			}
			InnerList.Clear();
			OnCleared( new UITextBoxButtonEventArgs( null, -1 ) );
		}

		public bool Contains( UITextBoxButton button )
		{
			return List.Contains( button );
		}

		public int IndexOf( UITextBoxButton button )
		{
			return List.IndexOf( button );
		}

		public void Insert( int index, UITextBoxButton button )
		{
			List.Insert( index, button );
		}

		public void Remove( UITextBoxButton button )
		{
			List.Remove( button );
		}

		public void RemoveAt( int index )
		{
			// Unlike IList.Remove, an index outside 0..Count-1 throws. Events are detached before
			// removal, and Removed reports the index the button had.
			if( index < 0 || index >= Count )
			{
				throw new ArgumentOutOfRangeException();
			}
			UITextBoxButton button = (UITextBoxButton)List[ index ];
			RemoveButtonEvents( button );
			InnerList.RemoveAt( index );
			OnRemoved( new UITextBoxButtonEventArgs( button, index ) );
		}

		public virtual void Scale( SizeF factor )
		{
			// Buttons are rescaled only when the factor differs from the stored one, and each gets
			// the new factor itself. The factor is stored either way, so after Scale(2,2) a button
			// added later is scaled by 2 by 2 in PrepareButton.
			if( m_scaleFactor != factor )
			{
				foreach( UITextBoxButton button in this )
				{
					button.Scale( factor );
				}
			}
			m_scaleFactor = factor;
		}

		public void CopyTo( Array array, int index )
		{
			InnerList.CopyTo( array, index );
		}

		public IEnumerator GetEnumerator()
		{
			return new TextBoxButtonEnumerator( this );
		}

		#endregion

		#region Public properties

		public int Count
		{
			get
			{
				return InnerList.Count;
			}
		}

		public bool IsReadOnly
		{
			get
			{
				return false;
			}
		}

		public UITextBoxButton this[ int index ]
		{
			get
			{
				// A live button is re-prepared without scaling when it is no longer a template of
				// the owner or sits under another parent or element container.
				UITextBoxButton button = (UITextBoxButton)List[ index ];
				if( button != null && m_owner != null && !button.IsDisposed )
				{
					if( !button.IsTemplate || button.Parent != m_owner || button.ElementContainer != m_owner.ElementContainer )
					{
						PrepareButton( button, false );
					}
				}
				return button;
			}
			set
			{
				// The setter replaces the button in the inner list without Inserted/Removed events.
				// The replaced button is unhooked, and the new button is prepared and hooked.
				UITextBoxButton oldButton = (UITextBoxButton)List[ index ];
				List[ index ] = value;
				if( oldButton != value )
				{
					RemoveButtonEvents( oldButton );
					PrepareButton( value, true );
					AddButtonEvents( value );
				}
			}
		}

		public bool SuspendChangeEvents
		{
			get
			{
				return m_suspendChangeEvents;
			}
			set
			{
				m_suspendChangeEvents = value;
			}
		}

		#endregion

		#region Protected properties

		/// <summary>
		/// Returns this collection typed as IList, so the public methods run through the explicit
		/// IList members, where preparing, hooking and events happen.
		/// </summary>
		protected IList List
		{
			get
			{
				return this;
			}
		}

		protected ArrayList InnerList
		{
			get
			{
				return m_list;
			}
		}

		#endregion

		#region Button handling

		private void PrepareButton( UITextBoxButton button, bool scale )
		{
			// Null entries are skipped, and scaling happens only when requested and the stored
			// factor is not 1 by 1. Vertical alignment is forced to Center, and a horizontal
			// alignment that is neither 0 nor Right becomes Left.
			if( button != null )
			{
				if( scale && ( m_scaleFactor.Width != 1f || m_scaleFactor.Height != 1f ) )
				{
					button.Scale( m_scaleFactor );
				}
				button.RegisterAsTemplate( m_owner );
				button.VerticalAlignment = VAlignment.Center;
				if( button.HorizontalAlignment != 0 && button.HorizontalAlignment != HAlignment.Right )
				{
					button.HorizontalAlignment = HAlignment.Left;
				}
				button.SetLayoutBehavior( LayoutBehaviorRules.Sizeable );
			}
		}

		private void AddButtonEvents( UITextBoxButton button )
		{
			if( button != null )
			{
				button.Invalidated += m_buttonInvalidated;
				// Layout and visibility changes share one handler and both surface as Changed.
				button.LayoutChanged += m_buttonChanged;
				button.VisibleChanged += m_buttonChanged;
				button.Click += m_buttonClick;
				button.Disposed += m_buttonDisposed;
			}
		}

		private void RemoveButtonEvents( UITextBoxButton button )
		{
			if( button != null )
			{
				button.Invalidated -= m_buttonInvalidated;
				button.LayoutChanged -= m_buttonChanged;
				button.VisibleChanged -= m_buttonChanged;
				button.Click -= m_buttonClick;
				button.Disposed -= m_buttonDisposed;
			}
		}

		private void ButtonInvalidated( object sender, UIInvalidateEventArgs e )
		{
			// While SuspendChangeEvents is true, invalidations and changes are dropped rather than
			// queued; clicks are still forwarded.
			if( m_suspendChangeEvents )
			{
				return;
			}
			UITextBoxButton button = sender as UITextBoxButton;
			if( button != null )
			{
				// The index is looked up on each event, so it reflects the button's position at
				// that moment.
				int index = IndexOf( button );
				OnInvalidated( new UITextBoxButtonEventArgs( button, index ) );
			}
		}

		private void ButtonChanged( object sender, EventArgs e )
		{
			if( m_suspendChangeEvents )
			{
				return;
			}
			UITextBoxButton button = sender as UITextBoxButton;
			if( button != null )
			{
				int index = IndexOf( button );
				OnChanged( new UITextBoxButtonEventArgs( button, index ) );
			}
		}

		private void ButtonClick( object sender, UIMouseEventArgs e )
		{
			UITextBoxButton button = sender as UITextBoxButton;
			if( button != null )
			{
				int index = IndexOf( button );
				OnClick( new UITextBoxButtonEventArgs( button, index ) );
			}
		}

		private void ButtonDisposed( object sender, EventArgs e )
		{
			UITextBoxButton button = sender as UITextBoxButton;
			if( button != null )
			{
				// Remove unhooks the disposed button, drops it from the list and raises Removed.
				Remove( button );
			}
		}

		#endregion

		#region Events

		public event UITextBoxButtonEventHandler Inserted;
		public event UITextBoxButtonEventHandler Removed;
		public event UITextBoxButtonEventHandler Cleared;
		public event UITextBoxButtonEventHandler Invalidated;
		public event UITextBoxButtonEventHandler Changed;
		public event UITextBoxButtonEventHandler Click;

		protected virtual void OnInserted( UITextBoxButtonEventArgs e )
		{
			if( Inserted != null )
			{
				Inserted( this, e );
			}
		}

		protected virtual void OnRemoved( UITextBoxButtonEventArgs e )
		{
			if( Removed != null )
			{
				Removed( this, e );
			}
		}

		protected virtual void OnCleared( UITextBoxButtonEventArgs e )
		{
			if( Cleared != null )
			{
				Cleared( this, e );
			}
		}

		protected virtual void OnInvalidated( UITextBoxButtonEventArgs e )
		{
			if( Invalidated != null )
			{
				Invalidated( this, e );
			}
		}

		protected virtual void OnChanged( UITextBoxButtonEventArgs e )
		{
			if( Changed != null )
			{
				Changed( this, e );
			}
		}

		protected virtual void OnClick( UITextBoxButtonEventArgs e )
		{
			if( Click != null )
			{
				Click( this, e );
			}
		}

		#endregion

		#region IList Members

		int IList.Add( object value )
		{
			// The button is hooked only after Inserted is raised, so whatever it raises inside
			// Inserted handlers is not relayed. A non-button value is still stored, but preparing
			// and hooking skip it and Inserted carries a null button.
			int index = InnerList.Add( value );
			UITextBoxButton button = value as UITextBoxButton;
			PrepareButton( button, true );
			OnInserted( new UITextBoxButtonEventArgs( button, index ) );
			AddButtonEvents( button );
			return index;
		}

		bool IList.Contains( object value )
		{
			return InnerList.Contains( value );
		}

		int IList.IndexOf( object value )
		{
			return InnerList.IndexOf( value );
		}

		void IList.Insert( int index, object value )
		{
			// Follows the same order as Add and reports the requested index.
			InnerList.Insert( index, value );
			UITextBoxButton button = value as UITextBoxButton;
			PrepareButton( button, true );
			OnInserted( new UITextBoxButtonEventArgs( button, index ) );
			AddButtonEvents( button );
		}

		bool IList.IsFixedSize
		{
			get
			{
				return false;
			}
		}

		void IList.Remove( object value )
		{
			int index = List.IndexOf( value );
			// A value not in the list is ignored rather than throwing.
			if( index >= 0 )
			{
				RemoveAt( index );
			}
		}

		object IList.this[ int index ]
		{
			get
			{
				// Reads and writes the inner list directly, with no preparing or hooking.
				return m_list[ index ];
			}
			set
			{
				m_list[ index ] = value;
			}
		}

		#endregion

		#region ICollection Members

		bool ICollection.IsSynchronized
		{
			get
			{
				return InnerList.IsSynchronized;
			}
		}

		object ICollection.SyncRoot
		{
			get
			{
				return InnerList.SyncRoot;
			}
		}

		#endregion

		private class TextBoxButtonEnumerator : IEnumerator
		{
			private UITextBoxButtonCollection	m_list;
			private int							m_index;
			private UITextBoxButton				m_currentElement;

			public TextBoxButtonEnumerator( UITextBoxButtonCollection list ) 
			{
				m_list = list;
				m_index = -1;
				m_currentElement = null;
			}

			public UITextBoxButton Current
			{
				get
				{
					// Throws before the first MoveNext and whenever the index lies past the end,
					// including after the collection shrinks below it; otherwise it returns the
					// button cached by MoveNext.
					if( m_index < 0  )
					{
						throw new InvalidOperationException();
					}
					// test whether element is still in collection
					if( m_index > m_list.Count - 1 )
					{
						throw new InvalidOperationException();
					}
					return m_currentElement;
				}
			}

			public bool MoveNext()
			{
				if( m_index < ( m_list.Count - 1 ) )
				{
					// Reads go through the typed indexer, which may re-prepare the button.
					m_currentElement = m_list[ ++m_index ];
					return true;
				}
				else
				{
					// Parking the index at Count makes Current throw until Reset.
					m_index = m_list.Count;
					return false;
				}
			}

			public void Reset()
			{
				m_index = -1;
				m_currentElement = null;
			}

			object IEnumerator.Current
			{
				get
				{
					return Current;
				}
			}
		}
	}
}
