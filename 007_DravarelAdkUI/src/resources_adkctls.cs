/*
 * Looks up the viewer's localized strings by key through one ResourceManager, made on first use
 * over the resources named Dravarel.Adk.resources_adkctls in this class's own assembly. Every
 * string property asks the manager afresh with the current Culture, so setting Culture changes
 * what the next read of any property returns.
 */
namespace Dravarel.Adk
{
	/// <summary>
	/// The strongly typed strings of resources_adkctls.resx: guide labels, snap failure messages
	/// and the viewer buttons' tool tips.
	/// </summary>
	internal static class resources_adkctls
	{
		/// <summary>
		/// Null until ResourceManager is first read; from then on every lookup shares this one
		/// instance.
		/// </summary>
		private static System.Resources.ResourceManager resourceManager;

		internal static System.Resources.ResourceManager ResourceManager
		{
			get
			{
				if( resourceManager == null )
					resourceManager = new System.Resources.ResourceManager( "Dravarel.Adk.resources_adkctls", typeof( resources_adkctls ).Assembly );
				return resourceManager;
			}
		}

		/// <summary>
		/// Left null, ResourceManager.GetString falls back to the thread's current UI culture.
		/// </summary>
		internal static System.Globalization.CultureInfo Culture { get; set; }

		/// <summary>
		/// Each key must match a name in the resource file; GetString gives null for a name that
		/// none of the culture's resources hold.
		/// </summary>
		internal static string GuideLabelParallel { get { return ResourceManager.GetString( "GuideLabelParallel", Culture ); } }
		internal static string GuideLabelExtension { get { return ResourceManager.GetString( "GuideLabelExtension", Culture ); } }
		internal static string SnapFailedNoCenterOfStraightLine { get { return ResourceManager.GetString( "SnapFailedNoCenterOfStraightLine", Culture ); } }
		internal static string SnapFailedNoSuitableLineEnd { get { return ResourceManager.GetString( "SnapFailedNoSuitableLineEnd", Culture ); } }
		internal static string SnapFailedNoClosedPrimitive { get { return ResourceManager.GetString( "SnapFailedNoClosedPrimitive", Culture ); } }
		internal static string SnapFailedCannotConstructNormal { get { return ResourceManager.GetString( "SnapFailedCannotConstructNormal", Culture ); } }
		internal static string SnapFailedCannotConstructTangent { get { return ResourceManager.GetString( "SnapFailedCannotConstructTangent", Culture ); } }
		internal static string SnapFailedNothingFound { get { return ResourceManager.GetString( "SnapFailedNothingFound", Culture ); } }
		internal static string SnapFailedTitle { get { return ResourceManager.GetString( "SnapFailedTitle", Culture ); } }
		/// <summary>
		/// The tool tip texts are read the same way as the messages above, each time the property
		/// is read.
		/// </summary>
		internal static string LollipopToolTipText { get { return ResourceManager.GetString( "LollipopToolTipText", Culture ); } }
		internal static string ShreddieToolTipText { get { return ResourceManager.GetString( "ShreddieToolTipText", Culture ); } }
		internal static string ExpandToolTipText { get { return ResourceManager.GetString( "ExpandToolTipText", Culture ); } }
		internal static string PreviousToolTipText { get { return ResourceManager.GetString( "PreviousToolTipText", Culture ); } }
		internal static string NextToolTipText { get { return ResourceManager.GetString( "NextToolTipText", Culture ); } }
	}
}
