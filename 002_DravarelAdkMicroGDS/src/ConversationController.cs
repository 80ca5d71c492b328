using System.Threading;

using Microsoft.Win32.SafeHandles;

namespace Dravarel.Adk.MicroGDS {
    /// <summary>
    ///   Represents a MicroGDS session and provides management functions for conversations with MicroGDS.
    /// </summary>
    ///
    /// <version>
    ///   Changed in version 11.2.1
    /// </version>
    ///
    /// <seealso cref="Conversation"/>
    /// <seealso cref="ConversationController.StartConversation"/>
    /// <seealso cref="ConversationController.CloseConversation"/>
    /// <seealso cref="ConversationController.ReleaseMutex"/>
    /// <seealso cref="Document.Create"/>
    /// <seealso cref="Document.Open"/>
    public class ConversationController: WaitHandle {
        Session session;


        /// <summary>
        /// Constructs a new instance of the class.
        /// </summary>
        /// <param name="h">
        /// The <see cref="T:Microsoft.Win32.SafeHandles.SafeWaitHandle"/> identifying the global mutex protecting
        /// the MicroGDS session.
        /// </param>
        /// <param name="s">
        /// The MicroGDS session to which this <see cref="ConversationController"/> belongs.
        /// </param>
        public ConversationController (SafeWaitHandle h, Session s) {
            // Setting SafeWaitHandle makes WaitOne on this object wait on the session's global
            // mutex.
            this.SafeWaitHandle = h;
            this.session = s;
        }


        /// <summary>
        /// Informs MicroGDS that an ADK application is beginning a conversation with MicroGDS.
        /// </summary>
        /// <version>
        ///  Introduced in version 11.2.1
        /// </version>
        /// <remarks>
        /// ADK applications request MicroGDS for services such as Open or Create a file etc.
        /// The ADK application can conduct a 'conversation' with MicroGDS.
        /// </remarks>
        /// <example>
        /// Use it this way<br/>
        /// <code>
        /// session.ConversationController.StartConversation();
        /// try
        /// {
        /// 	// handle exceptions here!
        /// }
        /// finally
        /// {
        /// 	session.ConversationController.CloseConversation();
        /// }
        /// </code>
        /// </example>
        /// <seealso cref="ConversationController.CloseConversation"/>
        public void StartConversation () {
            // AbandonedMutexExceptions, ArgumentExceptions and possibly others can be thrown in this method
            this.WaitOne ();
            // Runs only after WaitOne returns, so the session is told about the conversation only
            // while this thread owns the mutex; if the call throws, the mutex stays held.
            this.session.StartConversation ();
        }


        /// <summary>
        /// Signals MicroGDS that a conversation has ended.
        /// </summary>
        /// <version>
        ///  Introduced in version 11.2.1
        /// </version>
        /// <remarks>
        /// Should be called after <see cref="StartConversation"/> to end the conversation started by it.
        /// See example code in StartConversation.
        /// </remarks>
        /// <seealso cref="ConversationController.StartConversation"/>
        public void CloseConversation () {
            // Reverses the order of StartConversation: the session is notified while the mutex is
            // still owned, and only then is the mutex released, so no other process can start a
            // conversation in between.
            this.session.CloseConversation ();
            // This calls the controller's own ReleaseMutex, which forwards to the session, not
            // WaitHandle's method of the same name.
            this.ReleaseMutex ();
        }


        /// <summary>
        /// Releases the MicroGDS session <see cref="T:System.Threading.Mutex"/> for use by other MicroGDS sessions.
        /// </summary>
        /// <remarks>
        /// <para>
        /// Every application that has a MicroGDS session must reserve (by calling
        /// <see cref="ConversationController.StartConversation"/>) and release (by calling
        /// <see cref="ConversationController.ReleaseMutex"/>) the global mutex representing the session. Failure to do so will
        /// inhibit several kinds of cooperation between different applications that have MicroGDS sessions, and
        /// in certain situations may lead to deadlocks among these applications.
        /// </para>
        /// </remarks>
        ///
        /// <version>
        ///  Introduced in version 11.1.38
        /// </version>
        public void ReleaseMutex () {
            // The Session implementation does the actual release, from whichever thread closes the
            // conversation (a Conversation's finaliser's too), so it cannot be a Mutex's own release.
            this.session.ReleaseMutex ();
        }
    }
}
