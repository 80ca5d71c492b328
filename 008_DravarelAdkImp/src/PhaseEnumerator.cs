/*
 * Enumerator over a window's phases; Phase returns the current phase held in m_phase.
 */
using Dravarel.Adk;

namespace Dravarel.AdkImp
{
    internal sealed partial class PhaseEnumerator : Dravarel.Adk.Internal.PhaseEnumerator
    {
		AdkWindow m_window;							// the Window
		Phase m_phase;							// the Current Phase
		public override Phase Phase {get {return m_phase;}}
    }
}
