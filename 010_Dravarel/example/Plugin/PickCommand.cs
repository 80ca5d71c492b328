/*
 * Implements ICommand as a command that ends at the first click. OnClick calls Finish, which
 * raises Finished, while the other handlers do nothing, both GetSettings overloads hand back the
 * defaults they are given, and OnDrag keeps this object as the snap handler.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;

using Dravarel.Adk.UI;

namespace ExampleCommands {
  /// <summary>
  /// A command that finishes at the first click.
  /// </summary>
  public class PickCommand : ICommand {
    public event PropertyChangedEventHandler PropertyChanged;
    public event EventHandler Finished;

    public ICommandSettings GetSettings(ICommandSettings defaults) => defaults;
    public ISnapperSettings GetSettings(ISnapperSettings defaults) => defaults;
    /// <summary>
    /// The null-conditional call makes Finish do nothing when nothing has subscribed to Finished.
    /// </summary>
    public void Finish() => Finished?.Invoke(this, EventArgs.Empty);
    public void OnClick(SnapEventArgs e) => Finish();
    public ISnapHandler OnDrag(SnapEventArgs e) => this;
    public void OnDoubleClick(SnapEventArgs e) { }
    public void OnStarted(OverlaySet temporaryGraphics) { }
    public void OnHoverSnap(SnapEventArgs e) { }
    public void OnHoverSnapFailed(SnapFailedEventArgs e) { }
    public void OnPause() { }
    public void OnHover(SnapEventArgs e) { }
    public void OnSnap(SnapEventArgs e) { }
    public void OnSnapFailed(SnapFailedEventArgs e) { }
    public void OnKeyDown(KeyEventArgs e) { }
  }
}
