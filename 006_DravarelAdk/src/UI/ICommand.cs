using System;
using System.ComponentModel;
using System.Windows.Forms;
using Dravarel.Adk.UI.Advanced;


namespace Dravarel.Adk.UI {
    /// <summary>
    /// A snap handler for an interactive command. In addition to the interface <see cref="ISnapHandler"/>,
    /// it is notified of clicks, drags and double clicks.
    /// </summary>
    public interface ICommand : ISnapHandler, INotifyPropertyChanged {
        /// <summary>
        /// Receives defaults and returns the settings for this command, including the command-only
        /// tracing and double-click options.
        /// </summary>
        ICommandSettings GetSettings(ICommandSettings defaults);

        /// <summary>
        /// Can be called by the client to finish the command.
        /// </summary>
        void Finish();

        /// <summary>
        /// Is signaled when the command finishes.
        /// </summary>
        event EventHandler Finished;

        void OnClick(SnapEventArgs e);
        /// <summary>
        /// Returns the snap handler that takes over for the drag.
        /// </summary>
        ISnapHandler OnDrag(SnapEventArgs e);
        void OnDoubleClick(SnapEventArgs e);
        /// <summary>
        /// Receives the overlay set the command should use for its temporary graphics.
        /// </summary>
        void OnStarted(OverlaySet temporaryGraphics);
    }
}
