/*
 * Declares shared geometry services: name validation, polyface area and volume, add, subtract and
 * intersect, slicing and sectioning by a plane, clash checks between two polyfaces or among
 * clumps, and wrapping a native selection handle as a Selection.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace Dravarel.Adk.Internal
{
	internal interface IGlobals
	{

		// 1.
		bool ValidName( string name );

		// 2.
		Polyface GetPolyface( IEnumerable<ClumpPrimitive> clumps );

		// 3.
		double Area( Polyface pf );

		// 4.
		double Volume( Polyface pf );

		// 5.
		Polyface Add( Polyface a, Polyface b );

		// 6.
		Polyface Subtract( Polyface a, Polyface b );

		// 7.
		Polyface Intersect( Polyface a, Polyface b );

        SlicedPair Slice( Polyface pf, Plane pl, string sectionMat );

		Section Section( Polyface pf, Plane pl );

		// 8.
		IEnumerable<Polyline> ClashCheck( Polyface a, Polyface b );

		// 9.
		IEnumerable<ClumpClash> ClashCheck( IEnumerable<ClumpPrimitive> clumps );

		// 10.
		Selection ReadonlyWrapperToSelection( IDocumentHelper doc, IntPtr krSelection );
	}
}
