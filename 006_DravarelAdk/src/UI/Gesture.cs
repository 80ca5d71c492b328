using System;
using Dravarel.Adk.UI.Advanced;

namespace Dravarel.Adk.UI
{
    /// <summary>
    /// A continuous series of changes to the View
    /// </summary>
    /// <remarks>
    /// An object of this type represents the ongoing procedure of altering the view.
    /// It does this by taking control of the mouse capture, including double click detection.
    /// 
    /// The user intercepts the messages being sent to the default handlers to draw continuous
    /// feedback and finally to commit the new View. 
    /// </remarks>
    public abstract class Gesture : IDisposable
    {
		#region Public Member Functions
		/////////////////////////////////////////
        /// <summary>
        /// The Viewer owning this gesture.
        /// </summary>
		public abstract IViewer Viewer { get; }

        /// <summary>
        /// Force a full redraw or not.
        /// </summary>
		public abstract bool ForceRedraw{get;set;}

        /// <summary>
        /// Apply the supplied View temporarily.
        /// </summary>
		public abstract void SetView(View view);
		
				
        /// <summary>
        /// Marks the end of a series of changes to the View
        /// </summary>
		public abstract void Complete(View view);
        
		/// <summary>
        /// Marks the end of a series of changes to the View. Finalise with the current view.
		/// </summary>
		public abstract void Complete();
		
		/// <summary>
        /// Marks the end of a series of changes to the View. Abandon the view changes.
		/// </summary>
		public abstract void Cancel();

		/// <summary>
        /// Release unmanaged graphic objects.
		/// </summary>
		public abstract void Dispose();

		#endregion
    }
}
