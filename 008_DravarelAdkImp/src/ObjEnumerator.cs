/*
 * Holds the parent layer, the selection and instance modes and the current Obj for an object
 * enumeration, and skipProxy decides whether a given record is passed over.
 */
using Dravarel.Adk;
using Dravarel.Adk.Internal;

namespace Dravarel.AdkImp
{
	/// <summary>
	/// Summary description for ObjEnumerator.
	/// </summary>
	internal sealed partial class ObjEnumerator : ObjEnumHelper
	{
        private ILayerLike m_parent;

		private ObjSelectionMode m_selectionMode;

		private ObjInstanceMode m_instanceMode;

		private Obj m_obj;

		public override Dravarel.Adk.Obj Obj => m_obj;

		private unsafe bool skipProxy(EquationLayout* rec)
		{
            bool ret;
			// Only ExcludeProxy asks AdkNative.IsProxy; every other mode keeps the record.
			if (m_instanceMode == ObjInstanceMode.ExcludeProxy)
			{
				if (AdkNative.IsProxy(rec))
				{
                    ret = true;
				}
				else
				{
                    ret = false;
				}
			}
			else
			{
                ret = false;
			}
            return ret;
		}
	}
}
