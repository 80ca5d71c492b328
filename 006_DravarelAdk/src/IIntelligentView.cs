namespace Dravarel.Adk
{
	/// <summary>
	/// Receives notifications when a view is edited or its selection changes.
	/// </summary>
	public interface IIntelligentView
	{
		// 1.
		void OnEdit( Window w, View vOld, ref View v );

		// 2.
		void OnSelectionChanged( Dravarel.Adk.UI.IViewer viewer, Selection selection );
	}
}
