using System;

namespace Dravarel.Adk.UI
{
    /// <summary>
    /// Event arguments for the ViewChanged event.
    /// </summary>
    public sealed class ViewChangedEventArgs : EventArgs
    {
        #region Public Member Functions

        /// <summary>
        /// The viewer's new view.
        /// </summary>
        public View View { get { return m_view; } }
		
		/// <summary>
        /// Whether the view was changed as a terminal action.
		/// </summary>
		public bool Permanent { get { return m_permanent; } }
		#endregion
        #region Private and Protected Members
        /// <summary>
        /// The originating gesture is visible only inside this assembly. Public handlers see only
        /// View and Permanent.
        /// </summary>
        internal Gesture Gesture { get { return m_gesture; } }

        /// <summary>
        /// Creates the event arguments for a view change.
        /// </summary>
        public ViewChangedEventArgs( Gesture gesture, View view, bool permanent )
			{
				// The gesture is stored as given, so it may be null when no gesture drove the
				// change.
				m_gesture = gesture;
				m_view    = view;
				m_permanent = permanent;
			}
		
		private Gesture     	m_gesture;
        private View            m_view;
		private bool			m_permanent;
        #endregion
    }
}
