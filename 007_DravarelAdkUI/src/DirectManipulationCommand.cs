using System;
using System.ComponentModel;

using Dravarel.Adk;
using Dravarel.Adk.Advanced;
using Dravarel.Adk.UI.Advanced;

namespace Dravarel.Adk.UI
{
	/// <summary>
	/// Interaction with a Structure: Hover, Select, Drag, Cut, Copy, Paste, Delete, Activate.
	/// </summary>
	public class DirectManipulationCommand : Command
	{
		/// <summary>
		/// The start of a Shift range selection; only a plain or Ctrl snap sets it.
		/// </summary>
		Hit m_anchor;
		/// <summary>
		/// Set by each start snap and read by the later Click and Drag of the same gesture.
		/// </summary>
		SnapWhat m_snapWhat;
		Hit m_dragFrom;
		private System.ComponentModel.IContainer components;
		private CommandStep startStep;
		private SnapHandler transferStep;
		private SnapHandler marqueeStep;
		bool m_AltMeansCreateLink = true;

		public DirectManipulationCommand()
			: base()
		{
			InitializeComponent();
		}

		public DirectManipulationCommand( System.ComponentModel.IContainer container )
		{
			container.Add( this );
			InitializeComponent();
		}

		/// <summary>
		/// Sets or returns the allowable hit geometry.
		/// </summary>
		public HitGeometry HitGeometry
		{
			set
			{
				// Empty and Whole are always added to startStep so a press on white space still
				// snaps and can start a marquee; the getter hides them again.
				startStep.HitGeometry = value | HitGeometry.Empty | HitGeometry.Whole;
			}
			get
			{
				return startStep.HitGeometry & ~(HitGeometry.Empty | HitGeometry.Whole);
			}
		}

		/// <summary>
		/// Sets or returns whether to hit editable objects only.
		/// </summary>
		public SnapEditable HitOnlyEditable
		{
			set
			{
				startStep.HitOnlyEditable = value;
			}
			get
			{
				return startStep.HitOnlyEditable;
			}
		}

		/// <summary>
		/// Sets or returns an optional list of ids to hit in the form “1,2,3”.
		/// </summary>
		public string HitInclusionList
		{
			set
			{
				startStep.HitInclusionList = value;
			}
			get
			{
				return startStep.HitInclusionList;
			}
		}
																	
		/// <summary>
		/// Sets or returns the allowable hit geometry.
		/// </summary>
		public HitGeometry DropHitGeometry
		{
			set
			{
				transferStep.HitGeometry = value;
			}
			get
			{
				return transferStep.HitGeometry;
			}
		}

		/// <summary>
		/// Sets or returns whether to hit editable objects only.
		/// </summary>
		public SnapEditable DropHitOnlyEditable
		{
			set
			{
				transferStep.HitOnlyEditable = value;
			}
			get
			{
				return transferStep.HitOnlyEditable;
			}
		}

		/// <summary>
		/// Sets or returns an optional list of ids to hit in the form “1,2,3”.
		/// </summary>
		public string DropHitInclusionList
		{
			set
			{
				transferStep.HitInclusionList = value;
			}
			get
			{
				return transferStep.HitInclusionList;
			}
		}

		[DefaultValue(true)]
		public bool AltMeansCreateLink
		{
			get
			{
				return m_AltMeansCreateLink;
			}
			set
			{
				m_AltMeansCreateLink = value;
			}
		}

		/// <summary>
		/// Sets or returns the hit prompt.
		/// </summary>
		[Localizable(true)]
		[DefaultValue("Select")]
		public string SelectPrompt
		{
			get
			{
				return startStep.Prompt;
			}
			set
			{
				startStep.Prompt = value;
			}
		}

		/// <summary>
		/// Sets or returns the hit prompt.
		/// </summary>
		[Localizable(true)]
		[DefaultValue("New location (Ctrl to copy)")]
		public string TransferPrompt
		{
			get
			{
				return transferStep.Prompt;
			}
			set
			{
				transferStep.Prompt = value;
			}
		}

		/// <summary>
		/// Sets or returns the hit prompt.
		/// </summary>
		[Localizable(true)]
		[DefaultValue("Marquee corner")]
		public string MarqueePrompt
		{
			get
			{
				return marqueeStep.Prompt;
			}
			set
			{
				marqueeStep.Prompt = value;
			}
		}

		/// <summary>
		/// Return true if something is selected.
		/// 
		/// There is no base implementation.
		/// </summary>
		public virtual bool IsSelected( Hit what )
		{
			return false;
		}
		
		/// <summary>
		/// Select everything.
		/// 
		/// There is no base implementation.
		/// </summary>
		public virtual void SelectAll()
		{
		}
		
		/// <summary>
		/// Deselect everything.
		/// 
		/// There is no base implementation.
		/// </summary>
		public virtual void DeselectAll()
		{
		}

		/// <summary>
		/// Hover tophighlight something.
		/// 
		/// There is no base implementation.
		/// </summary>
		public virtual void Hover( Hit what, IOverlay overlay )
		{
		}

		/// <summary>
		/// Select or deslect something.
		/// 
		/// There is no base implementation.
		/// </summary>
		public virtual void Select( Hit what )
		{
		}

		/// <summary>
		/// Select or deslect something.
		/// 
		/// There is no base implementation.
		/// </summary>
		public virtual void Deselect( Hit what )
		{
		}

		/// <summary>
		/// Preview a marquee selection or deselection.
		/// 
		/// There is no base implementation.
		/// </summary>
		public virtual void PreviewSelect( Hit from, Hit to, IOverlay overlay )
		{
		}

		/// <summary>
		/// Select or deslect a marquee.
		/// 
		/// There is no base implementation.
		/// </summary>
		public virtual void Select( Hit from, Hit to )
		{
		}

		/// <summary>
		/// Preview a marquee selection or deselection.
		/// 
		/// There is no base implementation.
		/// </summary>
		public virtual void PreviewToggleSelect( Hit from, Hit to, IOverlay overlay )
		{
		}

		/// <summary>
		/// Select or deslect a marquee.
		/// 
		/// There is no base implementation.
		/// </summary>
		public virtual void ToggleSelect( Hit from, Hit to )
		{
		}

		/// <summary>
		/// Activate an object, e.g. open it for editing.
		/// 
		/// There is no base implementation.
		/// </summary>
		public virtual void Activate()
		{
		}

		/// <summary>
		/// Pop up a context menu.
		/// 
		/// There is no base implementation.
		/// </summary>
		public virtual void ShowContextMenu()
		{
		}
		
		public virtual void DragBegin( Hit from )
		{
		}

		public virtual void PreviewDragDrop( Hit from, Dravarel.Adk.UI.Hit to, System.Windows.Forms.DragDropEffects effect, System.Windows.Forms.Keys modifierKeys, IOverlay overlay )
		{
		}

		/// <summary>
		/// Move or metric something to a new position or structure.
		/// 
		/// There is no base implementation.
		/// </summary>
		public virtual void DragDrop( Hit from, Dravarel.Adk.UI.Hit to, System.Windows.Forms.DragDropEffects effect, System.Windows.Forms.Keys modifierKeys )
		{
		}

		/// <summary>
		/// Delete something.
		/// 
		/// There is no base implementation.
		/// </summary>
		public virtual void Delete()
		{
		}

		/// <summary>
		/// Cut something to the clipboard.
		/// 
		/// There is no base implementation.
		/// </summary>
		public virtual void Cut()
		{
		}

		/// <summary>
		/// Copy something to the clipboard.
		/// 
		/// There is no base implementation.
		/// </summary>
		public virtual void Copy()
		{
		}
		
		private System.Windows.Forms.DragDropEffects snapEffect( SnapEventArgs e )
		{
			// When AltMeansCreateLink is false, Alt is removed before the match, so Alt alone acts
			// like no modifier (Move) and Alt+Ctrl acts like Ctrl (Copy).
			switch( m_AltMeansCreateLink ? e.ModifierKeys : e.ModifierKeys & ~System.Windows.Forms.Keys.Alt )
			{
			case System.Windows.Forms.Keys.None:
				return System.Windows.Forms.DragDropEffects.Move;
			case System.Windows.Forms.Keys.Shift:
				return System.Windows.Forms.DragDropEffects.Move;
			case System.Windows.Forms.Keys.Control:
				return System.Windows.Forms.DragDropEffects.Copy;
			case System.Windows.Forms.Keys.Alt:
				return System.Windows.Forms.DragDropEffects.Link;
			case System.Windows.Forms.Keys.Shift | System.Windows.Forms.Keys.Control:
				return System.Windows.Forms.DragDropEffects.Link;
			// Other combinations, such as Ctrl+Alt with linking on, give None.
			default:
				return System.Windows.Forms.DragDropEffects.None;
			}
		}

		enum SnapWhat
		{
			Object,
			SelectedObject,
			WhiteSpace
		}

		enum SnapHow
		{
			Normal,
			Shift,
			Control,
			Other
		}

		private SnapHow snapHow( SnapEventArgs e )
		{
			switch( e.ModifierKeys )
			{
			case System.Windows.Forms.Keys.None:
				return SnapHow.Normal;
			case System.Windows.Forms.Keys.Shift:
				return SnapHow.Shift;
			case System.Windows.Forms.Keys.Control:
				return SnapHow.Control;
			default:
				return SnapHow.Other;
			}
		}

		private SnapWhat snapWhat( SnapEventArgs e )
		{
			Hit hit = e.Hit;
			// A Whole hit geometry stands for a press on empty space, not on any object.
			if(HitGeometry.Whole==hit.HitGeometry)
			{
				return( SnapWhat.WhiteSpace );
			}
			else
			{
				if( IsSelected( hit ) )
				{
					return( SnapWhat.SelectedObject );
				}
				else
				{
					return( SnapWhat.Object );
				}
			}
		}

		private bool ifSecondary( SnapEventArgs e )
		{
			return System.Windows.Forms.MouseButtons.Right == e.MouseButtons;
		}

		private bool ifPrimary( SnapEventArgs e )
		{
			return System.Windows.Forms.MouseButtons.Left == e.MouseButtons;
		}

		private void startStep_HoverSnap( object sender, SnapEventArgs e )
		{
			// don't horizon prehighlight
			Hit hit = e.Hit;
			// Whole hits are not passed to Hover, so empty space is never highlighted.
			if(HitGeometry.Whole!=hit.HitGeometry)
			{
				Hover( hit, e.OverlaySet );
			}
		}

		private void startStep_Snap( object sender, SnapEventArgs e )
		{
			Hit hit = e.Hit;

			m_snapWhat = snapWhat( e );
			
			switch( snapHow( e ) )
			{
			// A plain press on an already selected object changes nothing here, so dragging keeps
			// the whole selection; the later Click narrows the selection to that object.
			case SnapHow.Normal:
                {
                    switch( m_snapWhat )
				    {
				    case SnapWhat.Object:
					    DeselectAll();
					    m_anchor = hit;
					    Select( hit );
					    break;

				    case SnapWhat.WhiteSpace:
					    DeselectAll();
					    m_anchor = hit;
					    break;
				    }
				    break;
                }
			// Shift selects the range from the last anchor to this hit and does not move the
			// anchor, so several Shift presses all measure from the same start.
			case SnapHow.Shift:
				DeselectAll();
                Select(m_anchor, hit);
				break;
			case SnapHow.Control:
                {
                    // Ctrl moves the anchor even on white space, so a later Shift range starts
                    // from here.
                    m_anchor = hit;
                    switch( m_snapWhat )
                    { 
				    case SnapWhat.Object:
					    Select( hit );
					    break;
				    }
				    break;
                }
			}
		}
		
		private void startStep_Click( object sender, SnapEventArgs e )
		{
			Hit hit = e.Hit;

			switch( snapHow( e ) )
			{
			case SnapHow.Normal:
				switch( m_snapWhat )
				{
				case SnapWhat.Object:
					break;
				case SnapWhat.WhiteSpace:
					break;
				case SnapWhat.SelectedObject:
					// A right click keeps the current selection so the context menu acts on all of
					// it.
					if( !ifSecondary( e ) )
					{
						DeselectAll();
						Select( hit );
					}
					break;
				}
				break;

			case SnapHow.Control:
				switch( m_snapWhat )
				{
				case SnapWhat.Object:
					// horizon selected nothing
					break;
				case SnapWhat.SelectedObject:
					Deselect( hit );
					break;
				case SnapWhat.WhiteSpace:
					// horizon selected nothing
					break;
				}
				break;
			}

			if( ifSecondary( e ) )
			{
				ShowContextMenu();
			}
		}

		private void startStep_DoubleClick( object sender, SnapEventArgs e )
		{
			if( ifPrimary( e ) )
			{
				Activate();
			}
		}

		private void startStep_KeyDown( object sender, System.Windows.Forms.KeyEventArgs e )
		{
			if( System.Windows.Forms.Keys.None == e.Modifiers && e.KeyCode == System.Windows.Forms.Keys.Delete )
			{
				// delete
				this.Delete();
				e.Handled = true;
			}
			else if( System.Windows.Forms.Keys.Control == e.Modifiers && e.KeyCode == System.Windows.Forms.Keys.C )
			{
				// copy
				Copy();
				e.Handled = true;
			}
			else if( System.Windows.Forms.Keys.Control == e.Modifiers && e.KeyCode == System.Windows.Forms.Keys.X )
			{
				// cut
				Cut();
				e.Handled = true;
			}
			else if( System.Windows.Forms.Keys.Control == e.Modifiers && e.KeyCode == System.Windows.Forms.Keys.A )
			{
				// select all
				SelectAll();
				e.Handled = true;
			}
		}

		private void startStep_Drag( object sender, SnapEventArgs e )
		{
			/* sets up whatever has happened */

			Hit hit = e.Hit;
			m_dragFrom = hit;
			// The start snap decides the drag: from an object it moves the objects, and from white
			// space it draws a marquee.
			switch( m_snapWhat )
			{
			case SnapWhat.Object:
			case SnapWhat.SelectedObject:
				CurrentDragHandler = transferStep;
				DragBegin(m_dragFrom);
				break;
			case SnapWhat.WhiteSpace:
				CurrentDragHandler = marqueeStep;
				break;
			}
		}
		
		private void startStep_SnapFailed(object sender, SnapFailedEventArgs e)
		{
			/* stops a communications breakdown getting reported */
			e.Handled=true;
		}

		private void transferStep_HoverSnap( object sender, SnapEventArgs e )
		{
			/* responds to drag hover snaps */
			PreviewDragDrop(m_dragFrom, e.Hit, snapEffect(e), e.ModifierKeys, e.OverlaySet );
		}
	
		private void transferStep_Snap( object sender, SnapEventArgs e )
		{
			/* responds to snaps after the drag has issued */
			DragDrop(m_dragFrom, e.Hit, snapEffect(e), e.ModifierKeys );
		}

		private void transferStep_SnapFailed( object sender, SnapFailedEventArgs e )
		{
			/* responds to throw-aways */
			e.Handled = true;
			// A drop that does not land anywhere calls DragDrop with null hits and None, so an
			// override can tidy up whatever DragBegin set up.
			DragDrop(null, null, System.Windows.Forms.DragDropEffects.None, e.ModifierKeys );
		}

		
		private void marqueeStep_HoverSnap( object sender, SnapEventArgs e )
		{
			/* responds to hovers while marqueeing */
			PreviewSelect( m_dragFrom, e.Hit, e.OverlaySet );
		}

		private void marqueeStep_Snap( object sender, SnapEventArgs e )
		{
			/* selects */
			Select( m_dragFrom, e.Hit );
		}
		
		private void marqueeStep_SnapFailed( object sender, SnapFailedEventArgs e )
		{
			/* stops a communications breakdown getting reported */
			e.Handled = true;
		}

		protected override void Dispose( bool disposing )
		{
			if( disposing && (components != null) )
			{
				components.Dispose();
			}
			base.Dispose( disposing );
		}

		#region Component Designer generated code
		/// <summary> 
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			startStep = new Dravarel.Adk.UI.CommandStep( this.components );
			transferStep = new Dravarel.Adk.UI.SnapHandler( this.components );
			marqueeStep = new Dravarel.Adk.UI.SnapHandler( this.components );
			// 
			// startStep
			// 
			this.startStep.Cursor = System.Windows.Forms.Cursors.Arrow;
			this.startStep.HitGeometry = ((Dravarel.Adk.UI.HitGeometry)(1073741855));
			this.startStep.Prompt = "Select";
			this.startStep.HoverSnap += new SnapEventHandler( this.startStep_HoverSnap );
			this.startStep.DoubleClick += new Dravarel.Adk.UI.SnapEventHandler( this.startStep_DoubleClick );
			this.startStep.SnapFailed += new Dravarel.Adk.UI.SnapFailedEventHandler( this.startStep_SnapFailed );
			this.startStep.Snap += new Dravarel.Adk.UI.SnapEventHandler( this.startStep_Snap );
			this.startStep.KeyDown += new System.Windows.Forms.KeyEventHandler( this.startStep_KeyDown );
			this.startStep.Click += new SnapEventHandler( this.startStep_Click );
			this.startStep.Drag += new Dravarel.Adk.UI.SnapEventHandler( this.startStep_Drag );
			// 
			// transferStep
			// 
			this.transferStep.Prompt = "New location (Ctrl to copy)";
			this.transferStep.Hover += new Dravarel.Adk.UI.SnapEventHandler( this.transferStep_HoverSnap );
			this.transferStep.HoverSnap += new SnapEventHandler( this.transferStep_HoverSnap );
			this.transferStep.Snap += new SnapEventHandler( this.transferStep_Snap );
			this.transferStep.SnapFailed += new Dravarel.Adk.UI.SnapFailedEventHandler( this.transferStep_SnapFailed );
			// 
			// marqueeStep
			// 
			this.marqueeStep.Prompt = "Marquee corner";
			this.marqueeStep.Hover += new Dravarel.Adk.UI.SnapEventHandler( this.marqueeStep_HoverSnap );
			this.marqueeStep.HoverSnap += new Dravarel.Adk.UI.SnapEventHandler( this.marqueeStep_HoverSnap );
			this.marqueeStep.Snap += new Dravarel.Adk.UI.SnapEventHandler( this.marqueeStep_Snap );
			this.marqueeStep.SnapFailed += new Dravarel.Adk.UI.SnapFailedEventHandler( this.marqueeStep_SnapFailed );
			
			// 
			// DirectManipulationCommand
			// 
			this.CurrentDragHandler = this.transferStep;
			this.CurrentStep = this.startStep;
			this.Cursor = System.Windows.Forms.Cursors.Arrow;
			this.Prompt = "Select";
		}
		#endregion
	}
}
