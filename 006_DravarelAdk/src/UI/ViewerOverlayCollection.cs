using System.Collections.Generic;
using System.ComponentModel;

namespace Dravarel.Adk.UI
{
    /// <summary>
    /// A collection of drawing surfaces.
    /// </summary>
    /// <remarks>
    /// The Viewer draws on these semi-transparent drawing surfaces in display space after drawing its
    /// graphics.
    /// 
    /// Use this class to manage additional drawing surfaces.
    /// </remarks>
    [Description("The overlays associated with a viewer")]
    public abstract class ViewerOverlayCollection : IEnumerable<Overlay>
    {
        #region Public Member Functions
        /// <summary>
        /// A copy of the Automation Api Viewer overlay object for drawing points.
        /// </summary>
        /// <value>A new overlay object or null if creation has failed.</value>
        public abstract Overlay Create();
        #endregion

        #region IEnumerable<Overlay> Members

        /// <summary>
        /// Enumeration order and contents are defined by the concrete collection.
        /// </summary>
        public abstract IEnumerator<Overlay> GetEnumerator();

        #endregion

        #region IEnumerable Members

        /// <summary>
        /// The non-generic enumerator forwards to the generic one, so both give the same sequence.
        /// </summary>
        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }

        #endregion
    }
}
