/*
 * Adds closure along, optional start and end caps, and a callback that receives each cap face with
 * its stage.
 */
using System.Windows.Forms;
using Dravarel.Adk;

namespace Dravarel.Adk
{
	public interface ISweep
		: ISurfaceBuilder
	{

		// 1.
		bool IsClosedAlong { get; }

		// 2.
		bool AddStartCap { get; }

		// 3.
		bool AddEndCap { get; }

		// 4.
		void NoteCap( int iStage, Face cap );

	}
}
