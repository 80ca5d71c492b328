using System;
using System.Collections.Generic;

namespace Dravarel.Adk {
	/// <summary>
	/// Centralized authority for how curves are facetted, used throughout the code.
	/// </summary>
	public class FacetBy {
		/// <summary>
		/// Either a fixed count per full circle or a chord deviation is used; the unused field
		/// holds -1.
		/// </summary>
		private bool m_byNumber;
		private int m_number;
		private double m_chordDev;

		/// <summary>
		/// Create a new FacetBy object where arcs are facetted according to chord deviation
		/// </summary>
		/// <param name="chordDev">Maximum deviation from faceted edge to true arc. You will get exponentially more facets as this number gets smaller</param>
		public static FacetBy Deviation(double chordDev) {
			// Zero is rejected as well.
			if (chordDev<=0) throw new ArgumentOutOfRangeException("chordDev", chordDev, "Chord deviation must be >0");
			return new FacetBy(false, -1, chordDev);
		}

		/// <summary>
		/// Create a new FacetBy object where arcs are facetted by a specific number
		/// </summary>
		/// <param name="nFacetCircle">The number of facets to use for a complete circle. You will get proportionally fewer facets for arcs smaller than circles</param>
		public static FacetBy Number(int nFacetCircle) {
			// A circle needs at least three facets to enclose any area.
			if (nFacetCircle<3) throw new ArgumentOutOfRangeException("nFacetCircle", nFacetCircle, "Facet count must be >=3");
			return new FacetBy(true, nFacetCircle, -1);
		}

		/// <summary>
		/// Return the number of interpolation segments required within an arc - The facetted arc will have Nsegs+1 parts
		/// <para>The return from this function can be used <see cref="M:Dravarel.Adk.Arc.Split(System.Double)">Arc.Split</see> to create the facetted segmentes</para></summary>
		public int ExtraSegs(Arc seg) {
			if (m_byNumber) return SMath.ExtraSegs(seg, m_number);
			// With a zero deviation, straight segments get no extra points.
			if ( m_chordDev==0 && seg.Bulge==0) return 0;
			// Fewer segments are produced for small bulges and for larger allowed deviations
			// relative to the radius. The result is truncated toward zero.
			return (int)(Math.Abs(Math.Atan(seg.Bulge)) / Math.Sqrt(Math.Abs(m_chordDev/(2*seg.Radius))));
		}

		/// <summary>
		/// Return an collection of parameters along an arc at which splits should occur to facet the arc based on this object's facetting preferences
		/// </summary>
		public IEnumerable<double> Params(Arc seg) {
			// nSegs equal parts give nSegs-1 interior parameters in (0,1). For example, 2 extra
			// segments give 1/3 and 2/3, and a straight segment gives none.
			int nSegs = ExtraSegs(seg)+1;
			for (int j = 1; j<nSegs; j++) yield return (double)j / nSegs;
		}

		private FacetBy(bool byNumber, int number, double chordDev) { m_byNumber = byNumber; m_number = number; m_chordDev= chordDev; }
	}
}
