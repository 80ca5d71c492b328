/*
 * A snap-handling step that also acts as a command. It raises Click, DoubleClick and Drag events
 * when its On methods are called, and raises Finished once for each start. It keeps its own
 * double-click switch, trace start point and tracing mode. The settings queries combine these
 * values with defaults passed in by the caller. GetSettings caches one merged settings object and
 * rebuilds it whenever a different defaults object is passed.
 */
using System;

using Dravarel.Adk;
using Dravarel.Adk.Advanced;

using Dravarel.Adk.UI.Advanced;

namespace Dravarel.Adk.UI
{
	[System.ComponentModel.Description( "Defines a single step in a command" )]
	[System.ComponentModel.DefaultEvent( "Snap" )]
	[System.ComponentModel.DefaultProperty( "HitGeometry" )]
	public class CommandStep : SnapHandler, ICommand, ICommandSettingsProvider, ISnapperSettingsProvider
	{
		private System.ComponentModel.Container components;

		public CommandStep( System.ComponentModel.IContainer container )
			: base( container )
		{
		}

		public CommandStep()
		{
		}

		protected override void Dispose( bool disposing )
		{
			// components is only created by InitializeComponent, so it can be null here. The check
			// lets disposal still reach the base class.
			if( disposing && ( components != null ) )
			{
				components.Dispose();
			}
			base.Dispose( disposing );
		}

		private void InitializeComponent()
		{
			components = new System.ComponentModel.Container();
		}

		/// <summary>
		/// Cache for GetSettings. It is reused while the same defaults object keeps being passed.
		/// </summary>
		ICommandSettings mergedSettings;
		/// <summary>
		/// The defaults object that mergedSettings was built from, compared by reference.
		/// </summary>
		ICommandSettings cacheDefaultSettings;

		/// <summary>
		/// Boolean options packed into one byte. The field starts with StandardDoubleClick set,
		/// matching the property's DefaultValue(true).
		/// </summary>
		[Flags]
		enum Switches : byte
		{
			StandardDoubleClick = 0x01
		}

		Switches switches = Switches.StandardDoubleClick;

		[System.ComponentModel.Description( "Whether the DoubleClick snap event should be raised" )]
		[System.ComponentModel.Category( "Behavior" )]
        [System.ComponentModel.DefaultValue( true )]
		public bool StandardDoubleClick
		{
			get
			{
				return( switches & Switches.StandardDoubleClick ) != 0;
			}
			set
			{
				if( value )
				{
					switches |= Switches.StandardDoubleClick;
				}
				else
				{
					// Clears only this bit and leaves any other flag bits as they were.
					switches &= ~Switches.StandardDoubleClick;
				}
			}
		}
		
		Nullable<Dravarel.Adk.Point> traceFrom;

		[System.ComponentModel.Description( "A start point for any traced line" )]
		[System.ComponentModel.Category( "Behavior" )]
        [System.ComponentModel.DefaultValue((string)null)]
		public Nullable <Dravarel.Adk.Point> TraceFrom
		{
			get
			{
				return( traceFrom );
			}
			set
			{
				// Nullable comparison, so null to null counts as unchanged and null to a point
				// counts as changed. Listeners hear only real changes.
				if(value!=traceFrom)
				{
					traceFrom = value;
					RaisePropertyChanged( "TraceFrom" );
				}
			}
		}
		
		Tracing tracing;

		[System.ComponentModel.Description( "Whether snap events should be limited to those tracing along lines in the drawing" )]
		[System.ComponentModel.Category( "Behavior" )]
        [System.ComponentModel.DefaultValue(Tracing.Off)]
		public Tracing Tracing
		{
			get
			{
				return( tracing );
			}
			set
			{
				if(value!=tracing)
				{
					tracing = value;
					RaisePropertyChanged( "Tracing" );
				}
			}
		}

		[System.ComponentModel.Description("Notifies the command that it is finished with.")]
		void ICommand.Finish()
		{
			// A Finish before OnStarted, or a second Finish, does nothing. So Finished fires at
			// most once per OnStarted.
			if(startedAndNotFinished)
			{
				startedAndNotFinished = false;
				
				if( Finished != null )
				{
					Finished( this, EventArgs.Empty );
				}
			}
		}
		
		[System.ComponentModel.Description("Raised in response to the Finish method.")]
		[System.ComponentModel.Category("Behavior")]
		public event EventHandler Finished;

		bool startedAndNotFinished;

		/// <summary>
		/// The temporary graphics passed in are not kept.
		/// </summary>
		void ICommand.OnStarted( OverlaySet temporaryGraphics )
		{
			startedAndNotFinished = true;
		}
		
		public void OnClick( SnapEventArgs e )
		{
			if( Click != null )
			{
				Click( this, e );
			}
		}

		[System.ComponentModel.Description( "Occurs when a mouse button has been clicked (pressed and released)" )]
		[System.ComponentModel.Category("Mouse")]
		public event SnapEventHandler Click;

		public void OnDoubleClick( SnapEventArgs e )
		{
			if( DoubleClick != null )
			{
				DoubleClick( this, e );
			}
		}

		[System.ComponentModel.Description( "Occurs when a drag operation is starting" )]
		[System.ComponentModel.Category("Mouse")]
		public event SnapEventHandler Drag;		

		public ISnapHandler OnDrag( SnapEventArgs e )
		{
			if( Drag != null )
			{
				Drag( this, e );
			}
			// Always returns null after notifying listeners, so this step never hands a different
			// handler back for the drag.
			return( null );
		}

		[System.ComponentModel.Description( "Occurs when a mouse button has been double-clicked" )]
		[System.ComponentModel.Category("Mouse")]
		public event SnapEventHandler DoubleClick;

		#region ICommandSettingsProvider Members

		public virtual Dravarel.Adk.UI.ICommandSettings GetSettings( Dravarel.Adk.UI.ICommandSettings defaults )
		{
			// Example: passing defaults A twice returns the same merged object. Passing B next
			// builds a new one and remembers B.
			if(null==mergedSettings || defaults != cacheDefaultSettings)
			{
				mergedSettings = new Dravarel.Adk.UI.Advanced.MergedCommandSettings( this, defaults );
				cacheDefaultSettings = defaults;
			}
			
			return mergedSettings;
		}

		#endregion

		#region ISnapperSettingsProvider Members

		public virtual HoverFeedback GetHoverFeedback( Dravarel.Adk.UI.ICommandSettings defaults )
		{
			// Hover feedback has no per-step override and always comes from the defaults.
			return( defaults.HoverFeedback );
		}

		public bool GetStandardDoubleClick( Dravarel.Adk.UI.ICommandSettings defaults )
		{
			return( StandardDoubleClick );
		}

		public Dravarel.Adk.Point? GetTraceFrom( Dravarel.Adk.UI.ICommandSettings defaults )
		{
			// An unset TraceFrom falls back to the default start point. A set one wins even when
			// the defaults have their own.
			if( TraceFrom.HasValue )
			{
				return( TraceFrom );
			}
			else
			{
				return( defaults.TraceFrom );
			}
		}

		public Tracing GetTracing( Dravarel.Adk.UI.ICommandSettings defaults )
		{
			// The step's own mode is returned even when it is Off, so the defaults never supply
			// tracing.
			return( this.Tracing );
		}

		#endregion
	}
}
