/*
 * Declares the callbacks a snapping object receives, covering hover, snap, their failures, pause
 * and key-down. It also declares GetSettings, which is handed the defaults and returns the
 * settings to snap with.
 */
using System.ComponentModel;
using System.Windows.Forms;
using Dravarel.Adk.UI.Advanced;


namespace Dravarel.Adk.UI {
    /// <summary>
    /// Represents an object that can snap.
    /// </summary>
    public interface ISnapHandler : INotifyPropertyChanged {
        /// <summary>
        /// Hover and snap each come as a success and a failure pair, taking SnapEventArgs or
        /// SnapFailedEventArgs respectively.
        /// </summary>
        void OnHoverSnap(SnapEventArgs e);
        void OnHoverSnapFailed(SnapFailedEventArgs e);
        void OnPause();
        void OnHover(SnapEventArgs e);
        void OnSnap(SnapEventArgs e);
        void OnSnapFailed(SnapFailedEventArgs e);
        void OnKeyDown(KeyEventArgs e);
        ISnapperSettings GetSettings(ISnapperSettings defaults);
    }
}
