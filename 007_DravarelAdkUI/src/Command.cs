using System;
using System.Windows.Forms;
using System.ComponentModel;

using Dravarel.Adk;
using Dravarel.Adk.UI.Advanced;

namespace Dravarel.Adk.UI
{
    /// <summary>
    /// The base class for interactive commands whose behavior is defined by one or more <see cref="CommandStep"/> objects.
    /// </summary>
    [Description("Base class for multi-step interactive commands.")]
    [DefaultEvent("Finished")]
    [DefaultProperty("CurrentStep")]
    public class Command : Component, ICommand, ISnapHandler, INotifyPropertyChanged, ICommandSettingsProvider, ISnapperSettingsProvider
    {
        private CommandStep currentStep;

        private SnapHandler currentDragHandler;

        private Axes referenceAxes;
        private Point referencePoint;
        private bool useReferencePoint;

        private Cursor cursor;
        private string hitInclusionList;
        private string prompt;

        /// <summary>
        /// Cached merged wrappers. They are rebuilt when the defaults reference changes.
        /// </summary>
        private ICommandSettings mergedCommandSettings = null;
        private ICommandSettings cacheDefaultCommandSettings = null;
        private ISnapperSettings mergedSnapperSettings = null;
        private ISnapperSettings cacheDefaultSnapperSettings = null;

        /// <summary>
        /// True between OnStarted and the next OnFinished, and guards against raising Finished
        /// twice.
        /// </summary>
        private bool startedAndNotFinished = false;

        /// <summary>
        /// Initializes a new instance of the <see cref="Command"/> class with the specified container.
        /// </summary>
        [Description("Initializes a new instance of the Command class with the specified container.")]
        public Command(System.ComponentModel.IContainer container)
        {
            ///
            /// Required for Windows.Forms Class Composition Designer support
            ///
            container.Add(this);
            // Adding to the container sites the component, which the container fallback in
            // ResetCurrentStep relies on.
            InitializeComponent();
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="Command"/> class.
        /// </summary>
        [Description("Initializes a new instance of the Command class.")]
        public Command()
        {
            InitializeComponent();
        }


        /// <summary>
        /// Overridden. Discard any components associated with this component.
        /// </summary>
        protected override void Dispose( bool disposing )
        {
            // Only managed resources are held, so nothing is released on the finalizer path.
            if( disposing )
            {
                if (components != null) 
                {
                    components.Dispose();
                }
            }
            base.Dispose( disposing );
        }
		
        // Required designer variable.
        private System.ComponentModel.Container components = null;
		
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            components = new System.ComponentModel.Container();
        }

        #region Properties settable through Constructor
        /// <summary>
        /// The active command step for this command.
        /// </summary>
        [Description("The active command step for this command.")]
        [Category("Behavior")]
        [RefreshProperties(RefreshProperties.All)]
        [TypeConverter(typeof(CommandStepConverter))]
        public CommandStep CurrentStep
        {
            get
            {
                return currentStep;
            }
            set
            {
                // The check uses reference identity, so assigning the same step again does nothing
                // and raises no event.
                if (!Object.ReferenceEquals(currentStep, value))
                {
                    if (currentStep != null)
                    {
                        // Unsubscribe before swapping so the old step's changes are no longer
                        // forwarded as this command's changes.
                        currentStep.PropertyChanged -= currentStep_PropertyChanged;
                    }

                    currentStep = value;
                    // An empty property name signals that all properties may have changed, which
                    // suits a new step that can alter every merged setting. This is raised before
                    // the new step is subscribed.
                    raisePropertyChanged("");

                    if (currentStep != null)
                    {
                        currentStep.PropertyChanged += currentStep_PropertyChanged;
                    }
                }
            }
        }


        /// <summary>
        /// The local drag handler for this command.
        /// </summary>
        [Description("The local drag handler for this command.")]
        [Category("Behavior")]
        [DefaultValue(null)]		
        public SnapHandler CurrentDragHandler
        {
            get
            {
                return currentDragHandler;
            }
            set
            {
                // The drag handler raises no PropertyChanged, so listeners are not told when it is
                // replaced.
                if (!Object.ReferenceEquals(currentDragHandler, value))
                {
                    currentDragHandler = value;
                }
            }
        }

        /// <summary>
        /// Flipped to true by the first ShouldSerializeCurrentStep call and never reset.
        /// </summary>
        private bool workroundInitInheritedDefaultValueBug = false;

        /// <summary>
        /// Designer reset hook for CurrentStep. It first picks a non-public instance field on the
        /// runtime type whose type is a CommandStep, skipping the backing field itself. If no such
        /// field is found, it picks the first other CommandStep component in the same site
        /// container. If neither exists, CurrentStep keeps its value.
        /// </summary>
        private void ResetCurrentStep()
        {
            // GetType() makes this search the derived command's own fields. Private fields of base
            // classes are not returned, so the name check only matters when the runtime type is
            // Command itself.
            System.Reflection.FieldInfo[] shadowFields = this.GetType().GetFields(System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic);
            foreach (System.Reflection.FieldInfo fieldInfo in shadowFields)
            {
                if (typeof(CommandStep).IsAssignableFrom(fieldInfo.FieldType) && (fieldInfo.Name != "currentStep"))
                {
                    CurrentStep = (CommandStep)fieldInfo.GetValue(this);
                    return;
                }
            }

            // legacy hack
            System.ComponentModel.ISite site = Site;

            // The container is only reachable once the component is sited, for example through the
            // constructor that calls container.Add.
            if (site != null)
            {
                System.ComponentModel.IContainer container = site.Container;
                if (container != null)
                {
                    foreach (System.ComponentModel.IComponent component in container.Components)
                    {
                        if (!Object.ReferenceEquals(component, this) && typeof(CommandStep).IsAssignableFrom(component.GetType()))
                        {
                            CurrentStep = (CommandStep)component;
                            return;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Designer serialization hook. The first call returns false and every later call returns
        /// true, so CurrentStep is only written out from the second query onward.
        /// </summary>
        private bool ShouldSerializeCurrentStep()
        {
            bool doSerialize = workroundInitInheritedDefaultValueBug;
            workroundInitInheritedDefaultValueBug = true;
            return doSerialize;
        }

        /// <summary>
        /// Lists candidate steps without the null entry, so the property grid offers no way to
        /// clear CurrentStep.
        /// </summary>
        private class CommandStepConverter : ReferenceConverter
        {
            public CommandStepConverter(Type type) : base(type)
            {
            }

            protected override bool IsValueAllowed(ITypeDescriptorContext context, object value)
            {
                if (value == null)
                {
                    return false;
                }

                return base.IsValueAllowed(context, value);
            }

            public override StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
            {
                StandardValuesCollection values = base.GetStandardValues (context);
                // Only a null in the first slot is handled. For example, [null, stepA, stepB]
                // becomes [stepA, stepB], sized Count - 1.
                if ((values.Count > 0) && (values[0] == null))
                {
                    object[] list = new object[values.Count - 1];
                    int newIdx = 0;
                    foreach (object value in values)
                    {
                        if (value != null)
                        {
                            list[newIdx++] = value;
                        }
                    }

                    values = new StandardValuesCollection(list);
                }

                return values;
            }
        }

        /// <summary>
        /// Gets and sets the cursor a Viewer will use while this command is active.
        /// </summary>
        [Description("Gets and sets the cursor a Viewer will use while this command is active.")]
        [Category("Mouse")]
        [DefaultValue(null)]
        public Cursor Cursor
        {
            get
            {
                return cursor;
            }
            set
            {
                // Setters raise PropertyChanged only when the value actually changes.
                if (value != cursor)
                {
                    cursor = value;
                    raisePropertyChanged("Cursor");
                }
            }
        }


        /// <summary>
        /// The inclusion list filter
        /// </summary>
        [Description("The inclusion list filter")]
        [Category("Behavior")]
        [DefaultValue(null)]
        public string HitInclusionList
        {
            get
            {
                return hitInclusionList;
            }
            set
            {
                if (value != hitInclusionList)
                {
                    hitInclusionList = value;
                    raisePropertyChanged("HitInclusionList");
                }
            }
        }
        
        /// <summary>
        /// Gets and sets the prompt text to display.
        /// </summary>
        [Description("Gets and sets the prompt text to display.")]
        [Category("Behavior")]
        [DefaultValue(null)]
        [Localizable(true)]
        public string Prompt
        {
            get
            {
                return prompt;
            }
            set
            {
                if (value != prompt)
                {
                    prompt = value;
                    raisePropertyChanged("Prompt");
                }
            }
        }

        /// <summary>
        /// The snapping reference axes
        /// </summary>
        [Description("The snapping reference axes")]
        [Category("Behavior")]
        [DefaultValue(null)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [ReadOnly(true)]
        public Axes ReferenceAxes
        {
            get
            {
                return referenceAxes;
            }
            set
            {
                // Object.Equals compares by value and tolerates null on either side, so an equal
                // axes object raises no change.
                if (!Object.Equals(value, referenceAxes))
                {
                    referenceAxes = value;
                    raisePropertyChanged("ReferenceAxes");
                }
            }
        }

        /// <summary>
        /// The reference point for Tangent, Normal and Axes snaps
        /// </summary>
        [Description("The reference point for Tangent, Normal and Axes snaps")]
        [Category("Behavior")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [ReadOnly(true)]
        public Point ReferencePoint
        {
            get
            {
                return referencePoint;
            }
            set
            {
                // Raised only when the point actually differs.
                if (value != referencePoint)
                {
                    referencePoint = value;
                    raisePropertyChanged("ReferencePoint");
                }
            }
        }


        /// <summary>
        /// Whether the reference point is to be used.
        /// </summary>
        [Description("Whether the reference point is to be used.")]
        [Category("Behavior")]
        [DefaultValue(false)]
        public bool AllowAxesSnap
        {
            get 
            { 
                return useReferencePoint; 
            }
            set 
            { 
                // AllowAxesSnap also decides whether ReferencePoint is used in GetReferencePoint.
                if (value != useReferencePoint)
                {
                    useReferencePoint = value; 
                    raisePropertyChanged("AllowAxesSnap");
                }
            }
        }
        #endregion

        #region Public Methods

        /// <summary>
        /// Returns a settings object with the combined settings for this command and its current step.
        /// </summary>
        public virtual ICommandSettings GetSettings(ICommandSettings defaults)
        {
            // The merged wrapper is cached per defaults instance by reference. Passing a different
            // defaults object, even an equal one, rebuilds it.
            if (mergedCommandSettings == null || !Object.ReferenceEquals(defaults, cacheDefaultCommandSettings))
            {
                mergedCommandSettings = new MergedCommandSettings(this, defaults);
                cacheDefaultCommandSettings = defaults;
            }

            // The step overlay is applied on every call rather than cached, so a change of
            // CurrentStep takes effect on the next call.
            return (currentStep != null) ? currentStep.GetSettings(mergedCommandSettings) : mergedCommandSettings;
        }

        /// <summary>
        /// One or more property values have changed.
        /// </summary>
        [Description("One or more property values have changed.")]
        [Category("Behavior")]
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
		


        #endregion


        #region Implementation of ISnapHandler
        /// <summary>
        /// Called when a onscreen automatic snap has been completed.
        /// </summary>
        [Description("A hover snap has completed.")]
        public void OnHoverSnap(SnapEventArgs e)
        {
            if (currentStep != null)
            {
                currentStep.OnHoverSnap(e);
            }
        }

        /// <summary>
        /// Called when a automatic snap in the scene graph has failed, but where the
        /// hover snap was in a position to complete (i.e. it didn't fail at start).
        /// </summary>
        public void OnHoverSnapFailed(SnapFailedEventArgs e)
        {
            if (currentStep != null)
            {
                currentStep.OnHoverSnapFailed(e);
            }
        }

        /// <summary>
        /// Any feedback graphics should be removed.
        /// </summary>
        [Description("Any feedback graphics should be removed.")]
        public void OnPause()
        {
            if (currentStep != null)
            {
                currentStep.OnPause();
            }
        }
        
		/// <summary>
		/// A new hover snap has been started using this command's parameters.
		/// </summary>
		[Description("A new hover snap has been started using this command's parameters.")]
		public void OnHover(SnapEventArgs e)
		{
			if (currentStep != null)
            {
				currentStep.OnHover(e);
            }
		}

        /// <summary>
        /// Called when a mouse button is released.
        /// </summary>
        public void OnSnap(SnapEventArgs e)
        {
            if (currentStep != null)
            {
                currentStep.OnSnap(e);
            }
        }

        /// <summary>
        /// Called when any onscreen automatic snap has failed.
        /// </summary>
        public void OnSnapFailed(SnapFailedEventArgs e)
        {
            if (currentStep != null)
            {
                currentStep.OnSnapFailed(e);
            }
        }

        /// <summary>
        /// Passes key presses to the current command step and processes the Escape key.
        /// </summary>
        [Description("Passes key presses to the current command step and processes the Escape key.")]
        public virtual void OnKeyDown(KeyEventArgs e)
        {
            // The step sees the key first. If it marks the key handled, Escape does not finish the
            // command.
            if (currentStep != null)
            {
                currentStep.OnKeyDown(e);
            }

            if (!e.Handled && (e.KeyCode == Keys.Escape))
            {
                e.Handled = true;
                Finish();
            }
        }

        /// <summary>
        /// Notifies the command that it is finished with.
        /// </summary>
        [Description("Notifies the command that it is finished with.")]
        public void Finish()
        {
            OnFinished();
        }

        /// <summary>
        /// Raised in response to the Finish method.
        /// </summary>
        [Description("Raised in response to the Finish method.")]
        [Category("Action")]
        public event EventHandler Finished;
        #endregion

        #region Implementation of ICommand
        /// <summary>
        /// The command has just been loaded into a command processor
        /// </summary>
        [Description("The command has just been loaded into a command processor")]
        [Category("Action")]
        public event StartedEventHandler Started;

        /// <summary>
        /// Called when a command has just been loaded into a Command Processor
        /// </summary>
		public virtual void OnStarted(OverlaySet temporaryGraphics)
        {
            // The flag is set before Started is raised, so a Finish from a Started handler still
            // raises Finished.
            startedAndNotFinished = true;
            if (Started != null)
            {
                Started(this, new StartedEventArgs(temporaryGraphics));
            }
        }
        #endregion
		
		#region Implementation of ISnapHandler
	
		/// <summary>
		/// Called when a single click onscreen automatic snap has been completed.
        /// </summary>
		public void OnClick(SnapEventArgs e)
        {
            if (currentStep != null)
            {
				currentStep.OnClick(e);
            }
		}
		#endregion
		
		#region Implementation of ISnapHandler
	
		/// <summary>
		/// Called when a click-drag snap has been restarted by redefining the snap type.
		/// </summary>
        /// <returns>Returns the new object to handle following mouse-moves.</returns>
		public ISnapHandler OnDrag(SnapEventArgs e)
		{
            // A handler returned by the step wins. Otherwise the command's own drag handler is
            // used, which may also be null.
            ISnapHandler newHandler = null;

            if (currentStep != null)
            {
                newHandler = currentStep.OnDrag(e);
            }

            if (newHandler == null)
            {
                newHandler = currentDragHandler;
            }

            return newHandler;
		}
        #endregion

		#region Implementation of ISnapHandler
	
		/// <summary>
		/// Called when a double-click onscreen automatic snap has been completed.
        /// </summary>
		public void OnDoubleClick(SnapEventArgs e)
		{
			if (currentStep != null)
            {
				currentStep.OnDoubleClick(e);
			}
		}
		#endregion
		
        /// <summary>
        /// Raises the Finished event and disposes the command.
        /// </summary>
        protected virtual void OnFinished()
        {
            // The flag is cleared before raising, so Finished fires at most once per OnStarted,
            // even if a handler calls Finish again. A command that was never started raises
            // nothing.
            bool raise = startedAndNotFinished;
            startedAndNotFinished = false;
            if (raise && (Finished != null))
            {
                Finished(this, System.EventArgs.Empty);
            }

            // Calling dispose at this time supresses any further property changes to be invoked
            Dispose();
        }

        /// <summary>
        /// Raises the PropertyChanged event.
        /// </summary>
        protected void OnPropertyChanged(System.ComponentModel.PropertyChangedEventArgs e)
        {
            if (PropertyChanged != null)
            {
                PropertyChanged(this, e);
            }
        }

        private void raisePropertyChanged(string p)
        {
            OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs(p));
        }

        /// <summary>
        /// Step events are re-raised with the command as sender and the step's property name
        /// unchanged.
        /// </summary>
        private void currentStep_PropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e)
        {
            OnPropertyChanged(e);
        }

        #region Implementation of ISnapperSettingsProvider
		
        /// <summary>
        /// Returns a value that specifies whether axes snaps are allowed when this command is used.
        /// </summary>
        public virtual bool GetAllowAxesSnap(ISnapperSettings defaults)
        {
            // An OR lets the command only turn axes snap on. It can never disable it when the
            // defaults allow it.
            return (useReferencePoint || defaults.AllowAxesSnap);
        }

        /// <summary>
        /// Returns a value that specifies whether normal snaps are allowed when this command is used.
        /// </summary>
        public virtual TNSnap GetAllowNormalSnap(ISnapperSettings defaults)
        {
            return defaults.AllowNormalSnap;
        }

        /// <summary>
        /// Returns a value that specifies whether tangent snaps are allowed when this command is used.
        /// </summary>
        public virtual TNSnap GetAllowTangentSnap(ISnapperSettings defaults)
        {
            return defaults.AllowTangentSnap;
        }

        /// <summary>
        /// Returns a value that specifies the settings for the cursor to use when this command is used.
        /// </summary>
        public virtual Cursor GetCursor(ISnapperSettings defaults)
        {
            // A null cursor defers to the defaults, and any non-null cursor overrides them.
            Cursor cursor = this.cursor;
            return (cursor != null) ? cursor : defaults.Cursor;
        }

        /// <summary>
        /// Returns a value that specifies whether automatic grid snaps are to be used when this command is used.
        /// </summary>
        public virtual bool GetGridOn(ISnapperSettings defaults)
        {
            return defaults.GridOn;
        }

        /// <summary>
        /// Returns a value that specifies the grid spacing to use when this command is used.
        /// </summary>
        public virtual Vector GetGridSpacing(ISnapperSettings defaults)
        {
            return defaults.GridSpacing;
        }

        /// <summary>
        /// Returns a value that specifies the hit geometry to use when this command is used.
        /// </summary>
        public virtual HitGeometry GetHitGeometry(ISnapperSettings defaults)
        {
            return defaults.HitGeometry;
        }

        /// <summary>
        /// Returns a value that specifies the hit inclusion list to use when this command is used.
        /// </summary>
        public virtual string GetHitInclusionList(ISnapperSettings defaults)
        {
            // Any non-null list overrides the defaults, including an empty one.
            string includeList = HitInclusionList;
            return (includeList != null) ? includeList : defaults.HitInclusionList;
        }

        /// <summary>
        /// Returns a value that specifies any limitation on a snap to be used when this command is used.
        /// </summary>
        public virtual SnapEditable GetHitOnlyEditable(ISnapperSettings defaults)
        {
            return defaults.HitOnlyEditable;
        }

        /// <summary>
        /// Returns a value that specifies the type of automatic hover snap to be used when this command is used.
        /// </summary>
        public virtual HoverFeedback GetHoverFeedback(ICommandSettings defaults)
        {
            return defaults.HoverFeedback;
        }

        /// <summary>
        /// Returns a value that specifies whether hidden-line culling is to be used when this command is used.
        /// </summary>
        public virtual bool GetObserveHiddenLine(ISnapperSettings defaults)
        {
            return defaults.ObserveHiddenLine;
        }

        /// <summary>
        /// Returns a value that specifies the prompt text to use when this command is used.
        /// </summary>
        public virtual string GetPrompt(ISnapperSettings defaults)
        {
            // Any non-null prompt overrides the defaults, including an empty one.
            string prompt = Prompt;
            return (prompt != null) ? prompt : defaults.Prompt;
        }

        /// <summary>
        /// Returns a value that specifies the reference axes to use when this command is used.
        /// </summary>
        public virtual Axes GetReferenceAxes(ISnapperSettings defaults)
        {
            // Null axes defer to the defaults.
            return (ReferenceAxes != null) ? ReferenceAxes : defaults.ReferenceAxes;
        }

        /// <summary>
        /// Returns a value that specifies the reference point to use when this command is used.
        /// </summary>
        public virtual Point GetReferencePoint(ISnapperSettings defaults)
        {
            // ReferencePoint is only used while AllowAxesSnap is true. Otherwise the stored point
            // is ignored and the default point is returned.
            return (useReferencePoint ? referencePoint : defaults.ReferencePoint);
        }

        /// <summary>
        /// Returns a value that specifies the snap radius to use when this command is used.
        /// </summary>
        public virtual double GetSnapRadius(ISnapperSettings defaults)
        {
            return defaults.SnapRadius;
        }

        /// <summary>
        /// Returns a value that specifies whether standard double-click processing is to be used when this command is used.
        /// </summary>
        public bool GetStandardDoubleClick(ICommandSettings defaults)
        {
            return defaults.StandardDoubleClick;
        }

        /// <summary>
        /// Returns a value that specifies the cycle key to use when this command is used.
        /// </summary>
        public System.Windows.Forms.Keys GetCycleKeyData(ISnapperSettings defaults)
        {
            return defaults.CycleKeyData;
        }

        /// <summary>
        /// Returns a value that specifies whether a trace snap should be started at a specific point when this command is used.
        /// </summary>
        public System.Nullable<Point> GetTraceFrom(ICommandSettings defaults)
        {
            return defaults.TraceFrom;
        }

        /// <summary>
        /// Returns a value that specifies the type of trace snap to be used when this command is used.
        /// </summary>
        public Tracing GetTracing(ICommandSettings defaults)
        {
            return defaults.Tracing;
        }

        /// <summary>
        /// Returns a settings object with the combined settings for this command and its current step.
        /// </summary>
        public ISnapperSettings GetSettings(ISnapperSettings defaults)
        {
            // Same per-reference cache as the command-settings overload, but kept separately.
            if (mergedSnapperSettings == null || !Object.ReferenceEquals(defaults, cacheDefaultSnapperSettings))
            {
                mergedSnapperSettings = new MergedSnapperSettings(this, defaults);
                cacheDefaultSnapperSettings = defaults;
            }

            // The cast selects the snapper-settings overload on the step.
            return (currentStep != null) ? ((SnapHandler)currentStep).GetSettings(mergedSnapperSettings) : mergedSnapperSettings;
        }
        #endregion
    }
}
