using System;

namespace Dravarel.Adk.MicroGDS {
    // Version information should be added to object summaries only, not individual elements' summaries.
    /// <summary>
    ///   Represents a conversation between an ADK application and MicroGDS.
    /// </summary>
    ///
    /// <version>
    ///   Changed in version 11.2.1
    /// </version>
    ///
    /// <seealso cref="ConversationController"/>
    /// <seealso cref="ConversationController.StartConversation"/>
    /// <seealso cref="ConversationController.CloseConversation"/>
    /// <seealso cref="ConversationController.ReleaseMutex"/>
    /// <seealso cref="Document.Create"/>
    /// <seealso cref="Document.Open"/>
    public class Conversation: IDisposable {
        ConversationController session;


        /// <summary>
        /// Constructs a new instance of the class.
        /// </summary>
        /// <param name="microGDSsession">
        /// The session to which the conversation belongs.
        /// </param>
        ///
        /// <exception cref="T:System.ArgumentException">
        /// <para>
        /// Occurs when the session is being shut down.
        /// </para>
        /// </exception>
        ///
        /// <version>
        /// Changed in version 11.2.1
        /// </version>
        public Conversation (Session microGDSsession) {
            // The null check comes before the property read so the caller gets an
            // ArgumentNullException rather than a NullReferenceException.
            if (microGDSsession == null) {
                throw new ArgumentNullException ("microGDSsession");
            }

            this.session = microGDSsession.ConversationController;
            if (this.session == null) {
                // Thrown before StartConversation, so no mutex is held when construction fails.
                throw new ArgumentException ("Session being shut down", "microGDSsession");
            }

            // Blocks until the global mutex is free; the object exists only once the conversation
            // is open, so Dispose or the finalizer must close it.
            this.session.StartConversation ();
        }


        /// <summary>
        /// Constructs a new instance of the class.
        /// </summary>
        /// <param name="controller">
        /// The MicroGDS session for this conversation.
        /// </param>
        ///
        /// <version>
        ///   Introduced in version 11.2.1
        /// </version>
        public Conversation (ConversationController controller) {
            if (controller == null) {
                throw new ArgumentNullException ("controller");
            }

            this.session = controller;
            // Same blocking acquire as the Session constructor, without the shutdown check.
            this.session.StartConversation ();
        }

        /// <summary>
        /// Gracefully closes a conversation with MicroGDS at garbage collection.
        /// </summary>
        ///
        /// <version>
        ///   Introduced in version 11.2.1
        /// </version>
        ~Conversation () {
            // Runs on the finalizer thread, not the thread that acquired the mutex.
            if (this.session != null) {
                this.session.CloseConversation ();
            }
        }

        // Version information should be added to object summaries only, not individual elements' summaries.
        /// <summary>
        ///   Releases the MicroGDS session <see cref="T:System.Threading.Mutex"/>.
        /// </summary>
        /// <seealso cref="ConversationController.ReleaseMutex"/>
        ///
        /// <version>
        ///   Changed in version 11.2.1
        /// </version>
        public void Dispose () {
            // This suppresses the next finalize.
            GC.SuppressFinalize (this);

            if (this.session != null) {
                // Closes on the caller's thread, which should be the thread that started the
                // conversation.
                this.session.CloseConversation ();
            }
            // Clearing the field makes a second Dispose a no-op, so the conversation is never
            // closed twice.
            this.session = null;
        }
    }
}
