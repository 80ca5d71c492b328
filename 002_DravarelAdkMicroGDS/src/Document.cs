namespace Dravarel.Adk.MicroGDS {
    /// <summary>
    ///   Represents the opened MicroGDS document.
    /// </summary>
    /// <version>
    ///   Introduced in version 10.0
    /// </version>
    public class Document : Dravarel.Adk.Document {
        /// <summary>
        /// Kept alongside the base class's copy so this layer can reach the MicroGDS-specific
        /// members without casting back each time.
        /// </summary>
        IDocumentHelper implementation;

        /// <summary>
        /// The same helper goes to the base constructor and to the field, so both layers talk to
        /// one underlying document.
        /// </summary>
        internal Document (IDocumentHelper implementation): base (implementation) {
            this.implementation = implementation;
        }

        /// <summary>
        /// Internal so add-ins cannot reach the helper and bypass the public surface; other classes
        /// in this assembly use it to get back to the native side.
        /// </summary>
        internal IDocumentHelper Implementation {
            get { return this.implementation; }
        }

        /// <summary>
        ///   Access current layer or layer set.
        /// </summary>
        /// <value>
        ///   New or current layer or layer set.
        /// </value>
        /// <version>
        ///   Changed in version 10.0
        /// </version>
        public ILayerLike SetLayerLike {
            set {
                // Every setter and getter here forwards straight to the helper; nothing is cached,
                // so reads always reflect the application's current state.
                implementation.SetLayerLike = value;
            }
            get {
                return implementation.SetLayerLike;
            }
        }

        /// <summary>
        ///   Access external reference or library.
        /// </summary>
        /// <value>
        ///   New or current <see cref="Obj"/>.
        /// </value>
        /// <version>
        ///  Changed in version 10.0
        /// </version>
        public Obj SetObj {
            set {
                implementation.SetObj = value;
                }
            get {
                return implementation.SetObj;
            }
        }

        /// <summary>
        ///   Returns the selected elements. If called on a library document, an InvalidOperation exception is thrown.
        /// </summary>
        /// <value>
        ///   The selection of the current structure document.
        /// </value>
        /// <version>
        ///   Changed in version 10.0
        /// </version>
        public Selection Selection {
            get {
                // Validity checks, such as the library-document case, happen in the helper, not
                // here.
                return implementation.Selection; }
        }

        /// <summary>
        /// Returns  the name of the line style of a data document to be set.
        /// </summary>
        /// <value>
        /// The line style name.
        /// </value>
        /// <version>
        /// Introduced in version 10.0
        /// </version>
        public string SetLinestyleName {
           set {
                implementation.SetLinestyleName = value;
            }
            get {
                return implementation.SetLinestyleName;
            }
        }

        /// <summary>
        ///  Returns the name of the character style of a data document to be set.
        /// </summary>
        /// <value>
        /// The character style name.
        /// </value>
        /// <version>
        /// Introduced in version 10.0
        /// </version>
        public string SetCharstyleName {
            set {
                implementation.SetCharstyleName = value;
            }
            get {
                return implementation.SetCharstyleName;
            }
        }

        /// <summary>
        ///  Returns the name of the light style of a data document to be set.
        /// </summary>
        /// <value>
        ///  The light style name.
        /// </value>
        /// <version>
        ///  Introduced in version 10.0
        /// </version>
        public string SetLightstyleName {
            set {
                implementation.SetLightstyleName = value;
            }
            get {
                return implementation.SetLightstyleName;
            }
        }

        /// <summary>
        ///  Returns the name of the material of a data document to be set.
        /// </summary>
        /// <value>
        ///  The material name.
        /// </value>
        /// <version>
        ///  Introduced in version 10.0
        /// </version>
        public string SetMaterialName {
            set {
            implementation.SetMaterialName = value;
            }
            get {
                return implementation.SetMaterialName;
            }
        }
    }
}
