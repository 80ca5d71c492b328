/*
 * Enumerator over a document's layers whose Layer property returns the current layer wrapper held
 * in m_layer.
 */
using Dravarel.Adk;
using Dravarel.Adk.Internal;

namespace Dravarel.AdkImp
{
	internal sealed partial class LayerEnumerator : Dravarel.Adk.Internal.LayerEnumerator
	{
        private AdkDocument m_document;			// the Document
        private AdkLayer m_layer;           // the Layer
		public override Layer Layer {get {return m_layer;}}
    }
}
