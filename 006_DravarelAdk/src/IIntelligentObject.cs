using Dravarel.Adk.UI;

namespace Dravarel.Adk
{
	/// <summary>
	/// Receives notifications when an object is edited or placed.
	/// </summary>
	public interface IIntelligentObject
	{
		// 1.
		bool OnEdit( Obj oldObj, Obj newObj );

		// 2.
		HitGeometry OnPlacing( Hit what );

		// 3.
		void OnPlaced( Hit what, Hit where );

		// 4.
		void OnOtherPlaced( Hit where, Hit what );

		// 5.
		void OnLinkedPlaced( Obj obj, Hit what, Hit where );
	}
}
