using System.Windows.Forms;
using Dravarel.Adk;

namespace Dravarel.Adk.UI
{
	/// <summary>
	/// Specifies the contract with an object capable of providing the
	/// command settings stored by another object
	/// </summary>
	public interface ICommandSettingsProvider : ISnapperSettingsProvider
	{
		/// <summary>
		/// Returns the hover feedback setting stored for a command, or the default
		/// </summary>
		/// <param name="defaults">Default settings for the command</param>
		/// <returns>Hover feedback setting</returns>
		HoverFeedback GetHoverFeedback(ICommandSettings defaults);
		/// <summary>
		/// Returns the standard double click setting stored for a command,
		/// or the default
		/// </summary>
		/// <param name="defaults">Default settings for the command</param>
		/// <returns>Standard double click setting</returns>
		bool GetStandardDoubleClick(ICommandSettings defaults);
		/// <summary>
		/// Returns the trace from setting stored for a command, or the default
		/// </summary>
		/// <param name="defaults">Default settings for the command</param>
		/// <returns>Trace from setting</returns>
		Point? GetTraceFrom(ICommandSettings defaults);
		/// <summary>
		/// Returns the tracing setting stored for a command, or the default
		/// </summary>
		/// <param name="defaults">Default settings for the command</param>
		/// <returns>Tracing setting</returns>
		Tracing GetTracing(ICommandSettings defaults);
	}
	
	/// <summary>
	/// Specifies the contract with an object capable of providing the
	/// modeless Snapper settings stored by another object
	/// </summary>
	public interface ISnapperSettingsProvider
	{
		/// <summary>
		/// Returns the value of
		/// the AllowAxesSnap setting stored for a command, or the default
		/// </summary>
		/// <param name="defaults">Default settings for the command</param>
		/// <returns>Setting value</returns>
		bool GetAllowAxesSnap(ISnapperSettings defaults);
		/// <summary>
		/// Returns the value of
		/// the AllowNormalSnap setting stored for a command, or the default
		/// </summary>
		/// <param name="defaults">Default settings for the command</param>
		/// <returns>Setting value</returns>
		TNSnap GetAllowNormalSnap(ISnapperSettings defaults);
		/// <summary>
		/// Returns the value of
		/// the AllowTangentSnap setting stored for a command, or the default
		/// </summary>
		/// <param name="defaults">Default settings for the command</param>
		/// <returns>Setting value</returns>
		TNSnap GetAllowTangentSnap(ISnapperSettings defaults);
		/// <summary>
		/// Returns the value of
		/// the Cursor setting stored for a command, or the default
		/// </summary>
		/// <param name="defaults">Default settings for the command</param>
		/// <returns>Setting value</returns>
		Cursor GetCursor(ISnapperSettings defaults);
		/// <summary>
		/// Returns the value of
		/// the GridOn setting stored for a command, or the default
		/// </summary>
		/// <param name="defaults">Default settings for the command</param>
		/// <returns>Setting value</returns>
		bool GetGridOn(ISnapperSettings defaults);
		/// <summary>
		/// Returns the value of
		/// the GridSpacing setting stored for a command, or the default
		/// </summary>
		/// <param name="defaults">Default settings for the command</param>
		/// <returns>Setting value</returns>
		Vector GetGridSpacing(ISnapperSettings defaults);
		/// <summary>
		/// Returns the value of
		/// the HitGeometry setting stored for a command,
		/// or the default
		/// </summary>
		/// <param name="defaults">Default settings for the command</param>
		/// <returns>
		/// Setting value
		/// </returns>
		HitGeometry GetHitGeometry(ISnapperSettings defaults);
		/// <summary>
		/// Returns the value of
		/// the HitInclusionList setting stored for a command, or the default
		/// </summary>
		/// <param name="defaults">Default settings for the command</param>
		/// <returns>Setting value</returns>
		string GetHitInclusionList(ISnapperSettings defaults);
		/// <summary>
		/// Returns the value of
		/// the HitOnlyEditable setting stored for a command, or the default
		/// </summary>
		/// <param name="defaults">Default settings for the command</param>
		/// <returns>Setting value</returns>
		SnapEditable GetHitOnlyEditable(ISnapperSettings defaults);
		/// <summary>
		/// Returns the value of
		/// the ObserveHiddenLine setting stored for a command, or the default
		/// </summary>
		/// <param name="defaults">Default settings for the command</param>
		/// <returns>Setting value</returns>
		bool GetObserveHiddenLine(ISnapperSettings defaults);
		/// <summary>
		/// Returns the value of
		/// the Prompt setting stored for a command, or the default
		/// </summary>
		/// <param name="defaults">Default settings for the command</param>
		/// <returns>Setting value</returns>
		string GetPrompt(ISnapperSettings defaults);
		/// <summary>
		/// Returns the value of
		/// the ReferenceAxes setting stored for a command, or the default
		/// </summary>
		/// <param name="defaults">Default settings for the command</param>
		/// <returns>Setting value</returns>
		Axes GetReferenceAxes(ISnapperSettings defaults);
		/// <summary>
		/// Returns the value of
		/// the ReferencePoint setting stored for a command, or the default
		/// </summary>
		/// <param name="defaults">Default settings for the command</param>
		/// <returns>Setting value</returns>
		Point GetReferencePoint(ISnapperSettings defaults);
		/// <summary>
		/// Returns the value of
		/// the SnapRadius setting stored for a command, or the default
		/// </summary>
		/// <param name="defaults">Default settings for the command</param>
		/// <returns>Setting value</returns>
		double GetSnapRadius(ISnapperSettings defaults);
		/// <summary>
		/// Returns the default cycle keydata
		/// </summary>
		/// <param name="defaults">Default settings for the command</param>
		/// <returns>Default cycle keydata</returns>
		Keys GetCycleKeyData(ISnapperSettings defaults);
	}
}
