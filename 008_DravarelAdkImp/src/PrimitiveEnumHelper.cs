/*
 * Enumerates a plain object's primitives; Primitive returns the current one held in m_primitive.
 */
using Dravarel.Adk;


namespace Dravarel.AdkImp
{
	internal sealed partial class PrimitiveEnumHelper : Dravarel.Adk.Internal.PrimitiveEnumHelper
	{
		AdkPlainObj m_plainObj;
		Primitive m_primitive;
		public override Primitive Primitive {get {return m_primitive;}}
	}
}
