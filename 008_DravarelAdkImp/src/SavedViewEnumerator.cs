/*
 * Enumerator over a window's saved views; SavedView returns the current one held in m_savedView.
 */
using Dravarel.Adk;

namespace Dravarel.AdkImp
{
    internal sealed partial class SavedViewEnumerator : Dravarel.Adk.Internal.SavedViewEnumerator
    {
		AdkWindow m_window;							// the Window
		SavedView m_savedView;					// the Current SavedView
		public override SavedView SavedView {get {return m_savedView;}}
    }
}
