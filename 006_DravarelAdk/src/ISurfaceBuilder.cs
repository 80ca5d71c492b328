/*
 * Describes a surface as a grid of stages along and vertices around, queried per stage and vertex
 * for a point, smoothing flags, a surface tag and a material name.
 */
using System.Drawing;
using System.Windows.Forms;
using Dravarel.Adk;

namespace Dravarel.Adk
{
	public interface ISurfaceBuilder
	{

		// 1.
		int Along { get; }

		// 2.
		int Around { get; }

		// 3.
		bool IsClosedAround { get; }

		// 4.
		Point Point( int iStage, int iVertex, Point[] ws );

		// 5.
		bool SmoothAlong( int iStage, int iVertex );

		// 6.
		bool SmoothAround( int iStage, int iVertex );

		// 7.
		int SurfaceTag( int iStage, int iVertex );

		// 8.
		string MaterialName( int iStage, int iVertex );

	}
}
