/*
 * Serves as a designer component that turns each ISnapHandler call into an event and holds
 * optional snap settings. Each On method raises its event only when a handler is attached, so with
 * none it does nothing. GetSettings wraps this provider and the caller's defaults in a
 * MergedSnapperSettings object. The provider methods return this component's own cursor, hit
 * filters or prompt when they are set and the defaults' value otherwise; for the remaining
 * settings they return the defaults' value. The property setters raise PropertyChanged only when
 * the value really changes.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;

using Dravarel.Adk.UI.Advanced;

namespace Dravarel.Adk.UI
{
	/// <summary>
	/// A component that handles snaps: it raises an event for each ISnapHandler call and supplies
	/// its own cursor, prompt and hit filters, falling back to the defaults for what it leaves unset.
	/// </summary>
	[Description( "Handles snaps through events" )]
	[DefaultEvent( "Snap" )]
	public class SnapHandler : Component, ISnapHandler, ISnapperSettingsProvider
	{
		/// <summary>
		/// Adding itself to the container makes it disposed along with the container, as Windows
		/// Forms designers expect.
		/// </summary>
		public SnapHandler( IContainer container )
		{
			container.Add( this );
		}

		public SnapHandler()
		{
		}

		/// <summary>
		/// A null field means unset, so the default applies. The two enum settings are nullable for
		/// the same reason, but their getters report an unset value as the enum's default rather
		/// than the defaults object's value.
		/// </summary>
		Cursor cursor;
		HitGeometry? hitGeometry;
		SnapEditable? hitOnlyEditable;
		string hitInclusionList;
		string prompt;
		/// <summary>
		/// The merged settings are cached together with the defaults object they were built from.
		/// </summary>
		ISnapperSettings mergedSettings;
		ISnapperSettings cacheDefaultSettings;

		[Category( "Mouse" )]
		[DefaultValue( null )]
		public Cursor Cursor
		{
			get { return cursor; }
			set { if( value != cursor ) { cursor = value; RaisePropertyChanged( "Cursor" ); } }
		}

		[Category( "Behavior" )]
		public HitGeometry HitGeometry
		{
			get { return hitGeometry.GetValueOrDefault(); }
			// The lifted comparison treats unset as different from every value, so the first
			// assignment, even of the default, raises PropertyChanged. No assignment can return
			// the field to unset.
			set { if( value != hitGeometry ) { hitGeometry = value; RaisePropertyChanged( "HitGeometry" ); } }
		}

		[Category( "Behavior" )]
		public SnapEditable HitOnlyEditable
		{
			get { return hitOnlyEditable.GetValueOrDefault(); }
			set { if( value != hitOnlyEditable ) { hitOnlyEditable = value; RaisePropertyChanged( "HitOnlyEditable" ); } }
		}

		[Category( "Behavior" )]
		[DefaultValue( null )]
		public string HitInclusionList
		{
			get { return hitInclusionList; }
			set { if( value != hitInclusionList ) { hitInclusionList = value; RaisePropertyChanged( "HitInclusionList" ); } }
		}

		[Category( "Behavior" )]
		[DefaultValue( null )]
		[Localizable( true )]
		public string Prompt
		{
			get { return prompt; }
			set { if( value != prompt ) { prompt = value; RaisePropertyChanged( "Prompt" ); } }
		}

		public event PropertyChangedEventHandler PropertyChanged;

		protected void RaisePropertyChanged( string name )
		{
			if( PropertyChanged != null )
			{
				PropertyChanged( this, new PropertyChangedEventArgs( name ) );
			}
		}

		/// <summary>
		/// Categories group the events in the designer's property grid.
		/// </summary>
		[Category( "Mouse" )] public event SnapEventHandler HoverSnap;
		[Category( "Mouse" )] public event SnapFailedEventHandler HoverSnapFailed;
		[Category( "Mouse" )] public event EventHandler Pause;
		[Category( "Mouse" )] public event SnapEventHandler Hover;
		[Category( "Mouse" )] public event SnapEventHandler Snap;
		[Category( "Mouse" )] public event SnapFailedEventHandler SnapFailed;
		[Category( "Key" )] public event KeyEventHandler KeyDown;

		/// <summary>
		/// Public so the snapper can call them.
		/// </summary>
		public void OnHoverSnap( SnapEventArgs e ) { if( HoverSnap != null ) HoverSnap( this, e ); }
		public void OnHoverSnapFailed( SnapFailedEventArgs e ) { if( HoverSnapFailed != null ) HoverSnapFailed( this, e ); }
		public void OnPause() { if( Pause != null ) Pause( this, EventArgs.Empty ); }
		public void OnHover( SnapEventArgs e ) { if( Hover != null ) Hover( this, e ); }
		public void OnSnap( SnapEventArgs e ) { if( Snap != null ) Snap( this, e ); }
		public void OnSnapFailed( SnapFailedEventArgs e ) { if( SnapFailed != null ) SnapFailed( this, e ); }
		public void OnKeyDown( KeyEventArgs e ) { if( KeyDown != null ) KeyDown( this, e ); }

		/// <summary>
		/// Cached like CommandStep's: rebuilt only when a different defaults object is passed in.
		/// </summary>
		public ISnapperSettings GetSettings( ISnapperSettings defaults )
		{
			// The object is rebuilt on the first call or when a different defaults object is
			// passed (compared by reference); the same defaults get back the same merged instance.
			if( mergedSettings == null || defaults != cacheDefaultSettings )
			{
				mergedSettings = new MergedSnapperSettings( this, defaults );
				cacheDefaultSettings = defaults;
			}
			return mergedSettings;
		}

		#region ISnapperSettingsProvider Members
		/// <summary>
		/// Only null falls back to the default; an empty string for the inclusion list or prompt is
		/// kept as set.
		/// </summary>
		public Cursor GetCursor( ISnapperSettings defaults ) { return cursor ?? defaults.Cursor; }
		public HitGeometry GetHitGeometry( ISnapperSettings defaults ) { return hitGeometry ?? defaults.HitGeometry; }
		public SnapEditable GetHitOnlyEditable( ISnapperSettings defaults ) { return hitOnlyEditable ?? defaults.HitOnlyEditable; }
		public string GetHitInclusionList( ISnapperSettings defaults ) { return hitInclusionList ?? defaults.HitInclusionList; }
		public string GetPrompt( ISnapperSettings defaults ) { return prompt ?? defaults.Prompt; }
		/// <summary>
		/// The component has no setting of its own for these, so each passes the defaults' value
		/// through.
		/// </summary>
		public bool GetAllowAxesSnap( ISnapperSettings defaults ) { return defaults.AllowAxesSnap; }
		public TNSnap GetAllowNormalSnap( ISnapperSettings defaults ) { return defaults.AllowNormalSnap; }
		public TNSnap GetAllowTangentSnap( ISnapperSettings defaults ) { return defaults.AllowTangentSnap; }
		public bool GetGridOn( ISnapperSettings defaults ) { return defaults.GridOn; }
		public Vector GetGridSpacing( ISnapperSettings defaults ) { return defaults.GridSpacing; }
		public bool GetObserveHiddenLine( ISnapperSettings defaults ) { return defaults.ObserveHiddenLine; }
		public Axes GetReferenceAxes( ISnapperSettings defaults ) { return defaults.ReferenceAxes; }
		public Point GetReferencePoint( ISnapperSettings defaults ) { return defaults.ReferencePoint; }
		public double GetSnapRadius( ISnapperSettings defaults ) { return defaults.SnapRadius; }
		public Keys GetCycleKeyData( ISnapperSettings defaults ) { return defaults.CycleKeyData; }
		#endregion
	}
}
