using System;
using System.ComponentModel;

using System.Drawing.Design;
using System.Windows.Forms.Design;

namespace Dravarel.Adk.MicroGDS {
    /// <summary>
    ///   Represents a MicroGDS session, providing access to session-global features.
    /// </summary>
    /// <version>
    ///   Introduced in version 10.0
    /// </version>
    [
    Description ("Provides access to the session-global features of MicroGDS."), // When browsing, we want the description
    DefaultProperty ("FontFolder") // When showing properties, we want to show this one first
    ]
    public abstract class Session: ISession {
        /// <summary>
        /// One host session per process, shared by every caller of Host; it is null until the
        /// integration layer assigns it.
        /// </summary>
        static Session hostSession;

        /// <summary>
        /// Returns (or sets) the folder (directory) containing font files.
        /// </summary>
        ///
        /// <value>
        /// The name of the font folder.
        /// </value>
        ///
        /// <version>
        ///   Changed in version 11.2/2
        /// </version>
        [
        DescriptionAttribute ("The vector-font directory."),
        CategoryAttribute ("Behavior"),
        EditorAttribute (typeof (FolderNameEditor), typeof (UITypeEditor))
        ]
        public abstract string FontFolder {
            // Implementations decide how the value is persisted and validated; the attributes
            // above only drive property-grid display and editing.
            get;
            set;
        }


        /// <summary>
        /// Renderer file folder
        /// </summary>
        /// <value>
        /// The name of the renderer file folder.
        /// </value>
        ///
        /// <version>
        ///   Changed in version 11.1/25
        /// </version>
        [
        DescriptionAttribute ("The renderer file directory."),
        CategoryAttribute ("Behavior"),
        EditorAttribute (typeof (FolderNameEditor), typeof (UITypeEditor))
        ]
        public abstract string RendererFileFolder {
            get;
            set;
        }


        /// <summary>
        /// Gets or sets the  current internal state of the diagnostic trace mechanism.
        /// </summary>
        /// <value>
        /// The current state of diagnostics trace.
        /// </value>
        ///
        /// <version>
        /// Introduced in version 11.2.2
        /// </version>
        ///
        /// <remarks>
        /// Normally, the diagnostic trace should be disabled when the ADK application is properly debugged. It is made available only for cases in which the application is acting erratically and company support wants additional information (in the form of diagnostic messages) to diagnose the problem.
        /// </remarks>
        [
        DescriptionAttribute ("Controls the generation of diagnostic trace messages, mainly for support purposes."),
        CategoryAttribute ("Behavior"),
        DefaultValueAttribute (false)
        ]
        public abstract bool ShowDiagnostics {
            get;
            set;
        }


        /// <summary>
        /// Gets or sets a value controlling the checking of documents for validity when opened.
        /// </summary>
        /// <value>
        /// If <c>true</c>, old-version documents are converted to the "canonical" format and integrity
        /// is checked to ensure predictable resource use.
        /// </value>
        ///
        /// <version>
        ///   Introduced in version 11.1.25
        /// </version>
        ///
        /// <remarks>
        ///  <para>
        ///    Ordinarily, MicroGDS checks data-format version as well as consistency of documents when opening
        ///    them. It is possible to ask MicroGDS not to do so, provided you are fairly certain the opened
        ///    documents are valid current-version and have consistent contents.
        ///  </para>
        ///
        ///  <para>
        ///    Checking every file before processing incurs about 1 to 2 milliseconds of overhead. This overhead
        ///    is O(n) in the number of elements in the opened document so if you open huge files, the time taken
        ///    by checking will eventually exceed the actual processing time. It is safe to call the
        ///    <see cref="Document.Integrity"/> function when considered necessary before processing a document,
        ///    provided custom modifications have left it with a coherent internal state.
        ///  </para>
        /// </remarks>
        [
        DefaultValueAttribute (true),
        CategoryAttribute ("Behavior"),
        DescriptionAttribute ("Controls whether documents are checked for validity when opened.")
        ]
        public abstract bool CheckFilesOnOpen {
            get;
            set;
        }


        /// <summary>
        /// Gets a collection of the open documents.
        /// </summary>
        /// <value>
        /// A collection containing the currently open documents.
        /// </value>
        ///
        /// <version>
        /// Changed in version 11.2.1
        /// </version>
        [
        DescriptionAttribute ("A collection of the open documents."),
        CategoryAttribute ("Behavior")
        ]
        public abstract DocumentCollection Documents {
            get;
        }


        /// <summary>
        /// Gets or sets a value specifying the maximum amount of memory that should be allocated to the cache of raster tiles.
        /// </summary>
        /// <value>
        /// The tile-cache size.
        /// </value>
        ///
        /// <version>
        /// Changed in version 11.2.1
        /// </version>
        [
        DescriptionAttribute ("Represents the size of the raster tile cache, as a fraction of the size of the computer's memory."),
        CategoryAttribute ("Behavior"),
        DefaultValueAttribute (0.25)
        ]
        public abstract double RasterCache {
            // Read as a fraction of physical memory, so the default 0.25 on an 8 GB machine allows
            // about 2 GB of tiles.
            get;
            set;
        }


        /// <summary>
        /// Returns the <see cref="ConversationController"/> for the session.
        /// </summary>
        /// <value>
        ///  The conversation controller for the session.
        /// </value>
        ///
        /// <version>
        /// Changed in version 11.2.1
        /// </version>
        ///
        /// <seealso cref="T:Dravarel.Adk.MicroGDS.ConversationController"/>
        public abstract ConversationController ConversationController {
            // Conversation treats null here as the session shutting down, so implementations
            // should return null once the session is closing.
            get;
        }


        /// <summary>
        /// Returns the current active document.
        /// </summary>
        /// <value>
        /// The current active document
        /// </value>
        ///
        /// <version>
        /// Introduced in version 11.2.1
        /// </version>
        public abstract Document CurrentDocument {
            // Abstract so each host supplies its own notion of which document is active.
            get;
        }


        /// <summary>
        /// A lazy iterator: each helper is cast only as enumeration reaches it, so a helper that is
        /// not also an Internal.IDocument, or whose Document is not a MicroGDS Document, throws
        /// InvalidCastException partway through the loop.
        /// </summary>
        internal static System.Collections.Generic.IEnumerator<Document> EnumerateDocuments (System.Collections.IEnumerable docHelpers) {
            foreach (global::Dravarel.Adk.Internal.IDocumentHelper helper in docHelpers) {
                // The cast to Document assumes every helper in the sequence wraps a MicroGDS
                // document.
                yield return (Document) ((global::Dravarel.Adk.Internal.IDocument) helper).Document;
            }
        }


        /// <summary>
        /// Opens a conversation.
        /// </summary>
        ///
        /// <version>
        /// Introduced in version 11.2.1
        /// </version>
        protected internal abstract void StartConversation ();


        /// <summary>
        /// Closes a conversation.
        /// </summary>
        ///
        /// <version>
        /// Introduced in version 11.2.1
        /// </version>
        protected internal abstract void CloseConversation ();


        /// <summary>
        /// Releases the global session mutex.
        /// </summary>
        ///
        /// <version>
        /// Introduced in version 11.2.1
        /// </version>
        protected internal abstract void ReleaseMutex ();


        /// <summary>
        /// Returns the MicroGDS <see cref="Session"/> associated with the running integrated ADK application.
        /// </summary>
        /// <value>
        /// The MicroGDS <see cref="Session"/> of the current ADK application.
        /// </value>
        /// <version>
        ///  Introduced in version 10.0
        /// </version>
        [
        DescriptionAttribute ("The MicroGDS session hosting the integrated ADK application."),
        CategoryAttribute ("Behavior")
        ]
        public static Session Host {
            // Can return null before the integration layer sets the host, so callers should check
            // for it.
            get {
                return hostSession;
            }
            // Only code in this assembly may replace the host session; add-ins can only read it.
            internal set {
                hostSession = value;
            }
        }
    }


    /// <summary>
    /// Thrown when attempting to the access the MicroGDS user interface from an inappropriate thread.
    /// </summary>
    ///
    /// <version>
    /// Introduced in version 11.2.1
    /// </version>
    public class SessionInaccessibleException: InvalidOperationException {
        /// <summary>
        /// Constructs a new instance of the class.
        /// </summary>
        public SessionInaccessibleException () {
        }
    }
}
