using System;

using Dravarel.Adk.Internal;

namespace Dravarel.Adk.MicroGDS {
    /// <summary>
    /// Document helper interface.
    /// </summary>
    /// <remarks>
    /// Internal API.
    /// </remarks>
    /// <version>
    /// Changed in version 11.2.1
    /// </version>
    interface IDocumentHelper: global::Dravarel.Adk.Internal.IDocumentHelper, global::Dravarel.Adk.Internal.IDocument, IDisposable {
        /// <summary>
        /// The selection of the document's structure; library documents are expected to reject
        /// access.
        /// </summary>
        Selection Selection {
            get;
        }


        /// Gets / sets the current working external reference.
        Obj SetObj {
            // Each Set* member holds the document's current drawing setting, used for new content.
            get;
            set;
        }


        /// Gets / sets the current layer.
        ILayerLike SetLayerLike {
            get;
            set;
        }


        /// Gets / sets the current line style.
        string SetLinestyleName {
            get;
            set;
        }


        /// Gets / sets the current text style.
        string SetCharstyleName {
            get;
            set;
        }


        /// Gets / sets the current light style.
        string SetLightstyleName {
            get;
            set;
        }


        /// Gets / sets the current material.
        string SetMaterialName {
            get;
            set;
        }
    }
}
