/*
 * Enumerator over a layer's Ocds; Ocd returns the current AdkOcd held in m_ocd.
 */
using Dravarel.Adk;

namespace Dravarel.AdkImp
{
    internal sealed partial class OcdEnumerator : Dravarel.Adk.Internal.OcdEnumerator
    {
        private AdkLayer m_layer;		// the Layer
        private AdkOcd m_ocd;           // the Ocd
		public override Ocd Ocd {get {return m_ocd;}}
    }
}
