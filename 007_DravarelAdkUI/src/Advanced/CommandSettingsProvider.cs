using System.Windows.Forms;
using Dravarel.Adk;

namespace Dravarel.Adk.UI.Advanced {
	/// <summary>
	/// Base class for &quot;add-ins&quot; which modify the behavior of &quot;plugins&quot; (commands) which implement
	/// <see cref="ISinglePointSnapper"/> and/or <see cref="IRubberBander"/>.  You don't have to write all the
	/// members of this class --- only override the ones you need to change.  If you're supplying a ready-to-plug-in
	/// object to a client, you may find it convenient to base it on this class, so the client can select and apply
	/// only the settings they want changed.
	/// </summary>
	/// <seealso cref="ISnapperSettingsProvider"/>
	/// <seealso cref="ICommandSettingsProvider"/>
	/// <seealso cref="MergedCommandSettings"/>
	/// <seealso cref="MergedSnapperSettings"/>
	/// <seealso cref="Dravarel.Adk.UI.Grips.GripCountProvider"/>
	/// <seealso cref="Dravarel.Adk.UI.Grips.GripDataProvider"/>
	public abstract class CommandSettingsProvider
		: ICommandSettingsProvider, ISnapperSettingsProvider {
		#region ISnapperSettingsProvider Members

		/// <summary>
		/// Called when the corresponding property of the MergedSnapperSettings class is requested.
		/// See <see cref="MergedSnapperSettings.AllowAxesSnap"/>
		/// </summary>
		/// <param name="defaults">The default settings object for the current command</param>
		/// <returns>The property value for the current command with the current add-ins applied</returns>
		public virtual bool GetAllowAxesSnap(ISnapperSettings defaults) {
			// Each default passes the command's own value straight through. An add-in that
			// overrides nothing therefore yields merged settings equal to the defaults, and an
			// override only needs to handle the one value it changes.
			return defaults.AllowAxesSnap;
		}
		/// <summary>
		/// Called when the corresponding property of the MergedSnapperSettings class is requested.
		/// See <see cref="MergedSnapperSettings.AllowNormalSnap"/>
		/// </summary>
		/// <param name="defaults">The default settings object for the current command</param>
		/// <returns>The property value for the current command with the current add-ins applied</returns>
		public virtual TNSnap GetAllowNormalSnap(ISnapperSettings defaults) {
			return defaults.AllowNormalSnap;
		}
		/// <summary>
		/// Called when the corresponding property of the MergedSnapperSettings class is requested.
		/// See <see cref="MergedSnapperSettings.AllowTangentSnap"/>
		/// </summary>
		/// <param name="defaults">The default settings object for the current command</param>
		/// <returns>The property value for the current command with the current add-ins applied</returns>
		public virtual TNSnap GetAllowTangentSnap(ISnapperSettings defaults) {
			return defaults.AllowTangentSnap;
		}
		/// <summary>
		/// Called when the corresponding property of the MergedSnapperSettings class is requested.
		/// See <see cref="MergedSnapperSettings.Cursor"/>
		/// </summary>
		/// <param name="defaults">The default settings object for the current command</param>
		/// <returns>The property value for the current command with the current add-ins applied</returns>
		public virtual Cursor GetCursor(ISnapperSettings defaults) {
			// Every getter dereferences defaults, so callers must pass a non-null settings object
			// or get a NullReferenceException.
			return defaults.Cursor;
		}
		/// <summary>
		/// Called when the corresponding property of the MergedSnapperSettings class is requested.
		/// See <see cref="MergedSnapperSettings.GridOn"/>
		/// </summary>
		/// <param name="defaults">The default settings object for the current command</param>
		/// <returns>The property value for the current command with the current add-ins applied</returns>
		public virtual bool GetGridOn(ISnapperSettings defaults) {
			return defaults.GridOn;
		}
		/// <summary>
		/// Called when the corresponding property of the MergedSnapperSettings class is requested.
		/// See <see cref="MergedSnapperSettings.GridSpacing"/>
		/// </summary>
		/// <param name="defaults">The default settings object for the current command</param>
		/// <returns>The property value for the current command with the current add-ins applied</returns>
		public virtual Vector GetGridSpacing(ISnapperSettings defaults) {
			// Holds the X and Y spacing of the snap grid. An override replaces both components
			// together, so to change only one, copy the other from defaults.
			return defaults.GridSpacing;
		}
		/// <summary>
		/// Called when the corresponding property of the MergedSnapperSettings class is requested.
		/// See <see cref="MergedSnapperSettings.HitGeometry"/>
		/// </summary>
		/// <param name="defaults">The default settings object for the current command</param>
		/// <returns>The property value for the current command with the current add-ins applied</returns>
		public virtual HitGeometry GetHitGeometry(ISnapperSettings defaults) {
			return defaults.HitGeometry;
		}
		/// <summary>
		/// Called when the corresponding property of the MergedSnapperSettings class is requested.
		/// See <see cref="MergedSnapperSettings.HitInclusionList"/>
		/// </summary>
		/// <param name="defaults">The default settings object for the current command</param>
		/// <returns>The property value for the current command with the current add-ins applied</returns>
		public virtual string GetHitInclusionList(ISnapperSettings defaults) {
			// Whatever the defaults hold, including null or an empty string, comes back unchanged
			// unless this is overridden.
			return defaults.HitInclusionList;
		}
		/// <summary>
		/// Called when the corresponding property of the MergedSnapperSettings class is requested.
		/// See <see cref="MergedSnapperSettings.HitOnlyEditable"/>
		/// </summary>
		/// <param name="defaults">The default settings object for the current command</param>
		/// <returns>The property value for the current command with the current add-ins applied</returns>
		public virtual SnapEditable GetHitOnlyEditable(ISnapperSettings defaults) {
			return defaults.HitOnlyEditable;
		}
		/// <summary>
		/// Called when the corresponding property of the MergedCommandSettings class is requested.
		/// See <see cref="MergedCommandSettings.HoverFeedback"/>
		/// </summary>
		/// <param name="defaults">The default settings object for the current command</param>
		/// <returns>The property value for the current command with the current add-ins applied</returns>
		public virtual HoverFeedback GetHoverFeedback(ICommandSettings defaults) {
			// Unlike its neighbours, this takes ICommandSettings, so an override must use that
			// parameter type. MergedCommandSettings supplies it.
			return defaults.HoverFeedback;
		}
		/// <summary>
		/// Called when the corresponding property of the MergedSnapperSettings class is requested.
		/// See <see cref="MergedSnapperSettings.ObserveHiddenLine"/>
		/// </summary>
		/// <param name="defaults">The default settings object for the current command</param>
		/// <returns>The property value for the current command with the current add-ins applied</returns>
		public virtual bool GetObserveHiddenLine(ISnapperSettings defaults) {
			return defaults.ObserveHiddenLine;
		}
		/// <summary>
		/// Called when the corresponding property of the MergedSnapperSettings class is requested.
		/// See <see cref="MergedSnapperSettings.Prompt"/>
		/// </summary>
		/// <param name="defaults">The default settings object for the current command</param>
		/// <returns>The property value for the current command with the current add-ins applied</returns>
		public virtual string GetPrompt(ISnapperSettings defaults) {
			return defaults.Prompt;
		}
		/// <summary>
		/// Called when the corresponding property of the MergedSnapperSettings class is requested.
		/// See <see cref="MergedSnapperSettings.ReferenceAxes"/>
		/// </summary>
		/// <param name="defaults">The default settings object for the current command</param>
		/// <returns>The property value for the current command with the current add-ins applied</returns>
		public virtual Axes GetReferenceAxes(ISnapperSettings defaults) {
			return defaults.ReferenceAxes;
		}
		/// <summary>
		/// Called when the corresponding property of the MergedSnapperSettings class is requested.
		/// See <see cref="MergedSnapperSettings.ReferencePoint"/>
		/// </summary>
		/// <param name="defaults">The default settings object for the current command</param>
		/// <returns>The property value for the current command with the current add-ins applied</returns>
		public virtual Point GetReferencePoint(ISnapperSettings defaults) {
			return defaults.ReferencePoint;
		}
		/// <summary>
		/// Called when the corresponding property of the MergedSnapperSettings class is requested.
		/// See <see cref="MergedSnapperSettings.SnapRadius"/>
		/// </summary>
		/// <param name="defaults">The default settings object for the current command</param>
		/// <returns>The property value for the current command with the current add-ins applied</returns>
		public virtual double GetSnapRadius(ISnapperSettings defaults) {
			// The merged SnapRadius is documented in pixels, so an override should return pixels
			// too.
			return defaults.SnapRadius;
		}
		#endregion

		#region ICommandSettingsProvider Members

		/// <summary>
		/// Called when the corresponding property of the MergedCommandSettings class is requested.
		/// See <see cref="MergedCommandSettings.StandardDoubleClick"/>
		/// </summary>
		/// <param name="defaults">The default settings object for the current command</param>
		/// <returns>The property value for the current command with the current add-ins applied</returns>
		public virtual bool GetStandardDoubleClick(ICommandSettings defaults) {
			// Like the members above, these return the command's own value unless overridden.
			return defaults.StandardDoubleClick;
		}
		/// <summary>
		/// Called when the corresponding property of the MergedSnapperSettings class is requested.
		/// See <see cref="MergedSnapperSettings.CycleKeyData"/>
		/// </summary>
		/// <param name="defaults">The default settings object for the current command</param>
		/// <returns>The property value for the current command with the current add-ins applied</returns>
		public virtual Keys GetCycleKeyData(ISnapperSettings defaults) {
			// Takes ISnapperSettings even though it sits with the command members, matching how
			// MergedSnapperSettings calls it.
			return defaults.CycleKeyData;
		}
		/// <summary>
		/// Called when the corresponding property of the MergedCommandSettings class is requested.
		/// See <see cref="MergedCommandSettings.TraceFrom"/>
		/// </summary>
		/// <param name="defaults">The default settings object for the current command</param>
		/// <returns>The property value for the current command with the current add-ins applied</returns>
		public virtual Point? GetTraceFrom(ICommandSettings defaults) {
			// Nullable. A null TraceFrom in the defaults is returned as null.
			return defaults.TraceFrom;
		}
		/// <summary>
		/// Called when the corresponding property of the MergedCommandSettings class is requested.
		/// See <see cref="MergedCommandSettings.Tracing"/>
		/// </summary>
		/// <param name="defaults">The default settings object for the current command</param>
		/// <returns>The property value for the current command with the current add-ins applied</returns>
		public virtual Tracing GetTracing(ICommandSettings defaults) {
			return defaults.Tracing;
		}
		#endregion
	}
}
