/*
 * Enumerator over a document's windows; Window returns the current window wrapper held in
 * m_window.
 */
using Dravarel.Adk;

namespace Dravarel.AdkImp
{
    internal sealed partial class WindowEnumerator : Dravarel.Adk.Internal.WindowEnumerator
    {
        private AdkDocument m_document;				// the Document
        private AdkWindow m_window;					// the Current Window
		public override Window Window {get {return m_window;}}
    }
}
