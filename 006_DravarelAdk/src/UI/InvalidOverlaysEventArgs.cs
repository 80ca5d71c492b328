using System;
using System.Collections.Generic;

namespace Dravarel.Adk.UI
{
    /// <summary>
    /// Event arguments for Viewer.InvalidOverlays event.
    /// </summary>
    public class InvalidOverlaysEventArgs : EventArgs, IEnumerable<Overlay>
    {
        /// <summary>
        /// Constructor which specified the collection being enumerated.
        /// </summary>
        /// <param name="invalidOverlays">A collection of Overlay objects.</param>
        public InvalidOverlaysEventArgs(IEnumerable<Overlay> invalidOverlays)
        {
            // The sequence is held by reference rather than copied, so it is read lazily each time
            // the arguments are enumerated.
            this.invalidOverlays = invalidOverlays;
        }

        #region IEnumerable<Overlay> Members

        /// <summary>
        /// Get an enumerator of invalid overlays.
        /// </summary>
        /// <returns>Sequence of Overlay objects.</returns>
        public IEnumerator<Overlay> GetEnumerator()
        {
            // A null sequence passed to the constructor makes this call throw
            // NullReferenceException.
            return invalidOverlays.GetEnumerator();
        }

        #endregion

        #region IEnumerable Members

        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator()
        {
            return invalidOverlays.GetEnumerator();
        }

        #endregion

        private IEnumerable<Overlay> invalidOverlays;
    }
}
