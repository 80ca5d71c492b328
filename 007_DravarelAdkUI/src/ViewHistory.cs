/*
 * A bounded, browser-style history of views for a viewer, with a cursor on the current entry.
 * Permanent view changes reported by the viewer are appended after the cursor, and any forward
 * entries are discarded. Previous and Next reapply stored views through navigateTo. A change of
 * window, or the viewer's disposal, empties the list. PreviousChanged and NextChanged fire only
 * when the availability of a previous or next view flips.
 */
using System;
using System.Collections;
using System.ComponentModel;

using Dravarel.Adk;

namespace Dravarel.Adk.UI
{
	[Description( "Stores and maintains a list of previously used Views for a Viewer" )]
	[DefaultProperty("Viewer")]
	[DefaultEvent( "PreviousChanged" )]
	public class ViewHistory : System.ComponentModel.Component
	{
		IViewer m_viewer;
		ArrayList m_viewList;
		/// <summary>
		/// Index of the current view. It is set to -1 whenever the list is emptied.
		/// </summary>
		int m_cursor;
		/// <summary>
		/// The gesture navigateTo is applying. viewerViewChanged compares against it so a replayed
		/// view is not recorded again.
		/// </summary>
		Gesture m_navigation;

		[Description( "Initialize a new instance of a ViewHistory component" )]
		public ViewHistory()
		{
			m_viewList = new ArrayList( 10 );
		}

		/// <summary>
		/// Sets or returns the viewer.
		/// </summary>
		[Category("Behavior")]
		[DefaultValue(null)]
		[Description( "A viewer which this view history both watches and can modify" )]
		public IViewer Viewer
		{
			set
			{
				if( m_viewer != value )
				{
					// The old viewer is detached first, so its events stop feeding this history.
					if( m_viewer != null )
					{
						m_viewer.WindowChanged -= new EventHandler( viewerWindowChanged );
						m_viewer.ViewChanged -= new ViewChangedEventHandler( viewerViewChanged );
						if( m_viewer is IComponent )
						{
							((IComponent) m_viewer).Disposed -= new EventHandler( viewerDisposed );
						}
					}
					m_viewer = value;
					if( m_viewer != null )
					{
						m_viewer.ViewChanged += new ViewChangedEventHandler( viewerViewChanged );
						m_viewer.WindowChanged += new EventHandler( viewerWindowChanged );
						if( m_viewer is IComponent )
						{
							((IComponent) m_viewer).Disposed += new EventHandler( viewerDisposed );
						}
					}
					// Clear reseeds the list with the new viewer's current view.
					Clear();
				}
			}
			get
			{
				return m_viewer;
			}
		}
	
		/// <summary>
		/// Sets or returns the number of views to save in the history list.
		/// </summary>
		[Category("Behavior")]
		[Description("")]
		[DefaultValue(10)]
		public int Capacity
		{
			set
			{
				// Example: with 8 views, cursor 5 and new capacity 5, three are removed and the
				// cursor becomes 2. With cursor 1 the current view is lost, so index 0 is applied
				// instead. A negative value makes RemoveRange throw.
				int ctRemove = m_viewList.Count - value;
				if( ctRemove > 0 )
				{
					bool previousExists = m_cursor > 0;
					bool nextExists = ( 1 + m_cursor ) < m_viewList.Count;
				
					m_viewList.RemoveRange( 0, ctRemove );
					if( m_cursor >= ctRemove )
					{
						m_cursor -= ctRemove;
					}
					else if( m_viewList.Count == 0 )
					{
						// This is reached only when the capacity is set to 0.
						m_cursor = -1;
					}
					else
					{
						navigateTo( 0 );
					}
				
					if( previousExists != ( m_cursor > 0 ) && PreviousChanged != null )
					{
						PreviousChanged( this, EventArgs.Empty );
					}
					if( nextExists != ( m_cursor < ( m_viewList.Count - 1 ) ) && NextChanged != null )
					{
						NextChanged( this, EventArgs.Empty );
					}
				}
				// Trimming has already brought Count down to the value, so lowering the capacity
				// here does not fail.
				m_viewList.Capacity = value;
			}
			get
			{
				return m_viewList.Capacity;
			}
		}

		/// <summary>
		/// Indicates if a previous view exists.
		/// </summary>
		[Category("Behavior")]
		[Description("Reveals whether any previous views are available")]
		public bool PreviousExists
		{
			get
			{
				return m_cursor > 0 && m_viewList.Capacity > 0;
			}
		}

		/// <summary>
		/// Indicates if the next view exists.
		/// </summary>
		[Category("Action")]
		[Description("Reveals whether any next views are available")]
		public bool NextExists
		{
			get
			{
				return ( 1 + m_cursor ) < m_viewList.Count;
			}
		}

		/// <summary>
		/// Resume the previous view
		/// </summary>
		[Category("Action")]
		[Description("Applies the previous view from the history list to the viewer")]
		public void Previous()
		{
			if( m_cursor > 0 && m_viewList.Capacity > 0 )
			{
				navigateTo( m_cursor - 1 );
			}
		}

		/// <summary>
		/// Resume the next view.
		/// </summary>
		[Category("Action")]
		[Description("Applies the next view from the history list to the viewer")]
		public void Next()
		{
			if( ( m_cursor + 1 ) < m_viewList.Count )
			{
				navigateTo( m_cursor + 1 );
			}
		}

		/// <summary>
		/// Clear saved views.
		/// </summary>
		[Category("Action")]
		[Description("Discards all previous and next views from the history list")]
		public void Clear()
		{
			bool previousExists = m_cursor > 0;
			bool nextExists = ( 1 + m_cursor ) < m_viewList.Count;

			m_cursor = -1;
			m_viewList.Clear();
				
			// The list is seeded only when there is a window to take the view from and room to
			// store it. The cursor then has neither a previous nor a next entry.
			if(m_viewer!=null && m_viewer.Window!=null && this.m_viewList.Capacity>0)
			{
				m_viewList.Add( m_viewer.View );
				m_cursor = 0;
			}
			
			// After reseeding, neither direction is available, so each event fires only if that
			// direction had been available before.
			if(true==previousExists && PreviousChanged != null)
			{
				PreviousChanged( this, EventArgs.Empty );
			}
			
			if(true==nextExists && NextChanged != null)
			{
				NextChanged( this, EventArgs.Empty );
			}
		}

		[Category("Action")]
		[Description( "The state of the PreviousExists property has changed" )]
		public event System.EventHandler PreviousChanged;

		[Category("Action")]
		[Description( "The state of the NextExists property has changed" )]
		public event System.EventHandler NextChanged;

		/// <summary>
		/// navigateTo sets the cursor, then applies that stored view through a fresh gesture with
		/// ForceRedraw. The finally restores m_navigation even if Complete throws. Callers keep the
		/// index within range.
		/// </summary>
		void navigateTo( int cursor )
		{
			bool previousExists = m_cursor > 0;
			bool nextExists = ( 1 + m_cursor ) < m_viewList.Count;

			m_cursor = cursor;
		
			// temporarily record the navigation
			Gesture original = m_navigation;
			try
			{
				m_navigation = m_viewer.CreateGesture();
				m_navigation.ForceRedraw = true;
				m_navigation.Complete( (View) m_viewList[m_cursor] );

				if( previousExists != ( m_cursor > 0 ) && PreviousChanged != null )
				{
					PreviousChanged( this, EventArgs.Empty );
				}
				if( nextExists != ( m_cursor < ( m_viewList.Count - 1 ) ) && NextChanged != null )
				{
					NextChanged( this, EventArgs.Empty );
				}
			}
			finally
			{
				m_navigation = original;
			}
		}

		/// <summary>
		/// The old window's views are discarded without reseeding. Recording resumes at index 0 on
		/// the next permanent change.
		/// </summary>
		void viewerWindowChanged( object sender, EventArgs e )
		{
			bool previousExists = m_cursor > 0;
			bool nextExists = ( 1 + m_cursor ) < m_viewList.Count;

			m_cursor = -1;
			m_viewList.Clear();
			
			if( previousExists && PreviousChanged != null )
			{
				PreviousChanged( this, EventArgs.Empty );
			}
			if( nextExists && NextChanged != null )
			{
				NextChanged( this, EventArgs.Empty );
			}
		}

		/// <summary>
		/// The viewer is going away, so the history is emptied quietly, without detaching or
		/// raising events.
		/// </summary>
		void viewerDisposed( object sender, EventArgs e )
		{
			m_viewer = null;
			m_cursor = -1;
			m_viewList.Clear();
		}

		void viewerViewChanged( object sender, ViewChangedEventArgs e )
		{
			if( e.Permanent && m_viewList.Capacity > 0 )
			{
				bool previousExists = m_cursor > 0;
				bool nextExists = ( 1 + m_cursor ) < m_viewList.Count;
				
				// Changes with no gesture, or caused by navigateTo's gesture, are not appended,
				// but availability is still re-checked below.
				if( e.Gesture != null && e.Gesture != m_navigation )
				{
					// remove all trailing views
					if( m_viewList.Count > ( m_cursor + 1 ) )
					{
						// Example: with A,B,C,D and the cursor on B, C and D are dropped. Then E
						// is added, giving A,B,E with the cursor at 2.
						m_viewList.RemoveRange( m_cursor + 1, m_viewList.Count - m_cursor - 1 );
					}

					// remove the leading view (if at capacity)
					if( m_viewList.Count == m_viewList.Capacity )
					{
						// When the list is full, the oldest entry is dropped and the cursor shifts
						// down. The increment below then restores the cursor to the last slot.
						m_viewList.RemoveAt( 0 );
						m_cursor--;
					}

					// record the change in view
					m_viewList.Add( e.View );
					m_cursor++;
				}

				if( previousExists != ( m_cursor > 0 ) && PreviousChanged != null )
				{
					PreviousChanged( this, EventArgs.Empty );
				}
				if( nextExists != ( m_cursor < ( m_viewList.Count - 1 ) ) && NextChanged != null )
				{
					NextChanged( this, EventArgs.Empty );
				}
			}
		}
	}
}
