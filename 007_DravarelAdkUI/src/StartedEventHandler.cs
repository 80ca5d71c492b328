namespace Dravarel.Adk.UI
{
	/// <summary>
	/// Defines handler for <see cref="ICommand.Started"/> event
	/// </summary>
	public delegate void StartedEventHandler(object sender, StartedEventArgs e);
}
