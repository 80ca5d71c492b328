using System;
using System.Collections;       // needed for ICollection & IEnumerable
using System.ComponentModel;

namespace Dravarel.Adk
{
	/// <summary>
	/// An arbitrary-sequence of connected lines and arcs, idenfied by a start point and up direction.
	/// </summary>
	/// <example>
	/// <code>
	/// // Create square polyline:
	/// PlainObj square = Group.PlainObj(Path.Parse("/My Library/MyCells", "Squares", "CellLib", "Square"));
	/// Polyline pline = new Polyline(new Point(1, 1));
	/// pline.Append(new Point(1, 2));
	/// pline.Append(new Point(2, 2));
	/// pline.Append(new Point(2, 1));
	/// pline.Append(new Point(1, 1));
	/// 
	/// LinestylePrimitive stroke = new LinestylePrimitive(square, null, "M_4", pline);
	/// 
	/// // Create circular polyline:
	/// PlainObj circle = Group.PlainObj(Path.Parse("/My Library/MyCells", "Circles", "CellLib", "Circle"));
	/// pline = new Polyline(new Point(2, 1), 3.0, Vector.ZAxis, new Point(3, 0));
	/// pline.Append(3.1, Vector.ZAxis, new Point(2, -1));
	/// pline.Append(3.0, Vector.ZAxis, new Point(2, 1));
	/// 
	/// LinestylePrimitive prim = new LinestylePrimitive(circle, null, "M_4", pline);
	/// </code>
	/// </example>
	[Serializable]
	[TypeConverter(typeof(ExpandableObjectConverter))]
	public class Polyline
	{
		/// <summary>
		/// Strongly typed <see cref="Polyline.Points"/> collection for a <see cref="Polyline"/>.
		/// </summary>
		[TypeConverter(typeof(CollectionConverter))]
		public class PointCollection : ICollection
		{
			/// <summary>
			/// The collection keeps a reference to the polyline rather than a copy, so every read
			/// sees the polyline's current array and point count.
			/// </summary>
			private Polyline m_polyline;

			internal PointCollection(Polyline polyline)
			{
				m_polyline = polyline;
			}

			/// <summary>
			/// Gets a the Point at the specified position in the collection.
			/// </summary>
			/// <param name="index">Integer index starting from 0 where 0 = first point, etc.</param>
			public Point this[int index]
			{
				get {
					// Offset throws ArgumentOutOfRangeException for an index outside 0..Count-1,
					// so no separate bounds check is needed here.
					int offset = m_polyline.Offset(index);
					return new Point(m_polyline.m_pbp[offset],
						m_polyline.m_pbp[offset+1], m_polyline.m_pbp[offset+2]);
				}
			}

			/// <summary>
			/// Implements <see cref="ICollection.IsSynchronized"/>.
			/// </summary>
			public bool IsSynchronized { get { return true; } }

			/// <summary>
			/// Implements <see cref="ICollection.Count"/>.
			/// </summary>
			public int Count { get { return m_polyline.m_npts; } }

			/// <summary>
			/// Implements <see cref="ICollection.CopyTo(Array,int)"/>.
			/// </summary>
			/// <param name="array">Array to receive the copy</param>
			/// <param name="index">Index with which to start</param>
			public void CopyTo(Array array, int index)
			{
				// Each point is built fresh from the packed array, so the copies in the target
				// array do not track later changes to the polyline.
				for (int i = 0; i < m_polyline.m_npts; ++i) {
					array.SetValue(this[i], index + i);
				}
			}

			/// <summary>
			/// Implements <see cref="ICollection.SyncRoot"/>.
			/// </summary>
			public object SyncRoot { get { return m_polyline; } }

			/// <summary>
			/// Implements <see cref="System.Collections.IEnumerable.GetEnumerator"/>.
			/// </summary>
			public IEnumerator GetEnumerator()
			{
				return new PointEnumerator(this);
			}

			private class PointEnumerator : IEnumerator
			{
				private PointCollection m_thePoints;
				private int m_vertex = -1;

				public PointEnumerator(PointCollection thePoints)
				{
					m_thePoints = thePoints;
				}

				#region IEnumerator Members

				public bool MoveNext()
				{
					// The guard stops the index at int.MaxValue instead of wrapping negative, so
					// repeated MoveNext calls past the end keep returning false.
					if (m_vertex < int.MaxValue)
						++m_vertex;

					// The count is read on every call rather than cached, so it always reflects
					// the polyline the collection was made from.
					return m_vertex < m_thePoints.m_polyline.m_npts;
				}

				public object Current
				{
					get {
						if (m_vertex < 0 || m_vertex > m_thePoints.m_polyline.m_npts-1)
							throw new InvalidOperationException
								("The enumerator is positioned before the first point or after the last point");

						// Goes through a new Points collection for each read; the result matches
						// indexing the collection directly.
						return m_thePoints.m_polyline.Points[m_vertex];
					}
				}

				public void Reset()
				{
					m_vertex = -1;
				}

				#endregion
			}
		}

		/// <summary>
		/// Strongly typed <see cref="Polyline.Arcs"/> collection for a <see cref="Polyline"/>.
		/// </summary>
		[TypeConverter(typeof(CollectionConverter))]
		public class ArcCollection : ICollection
		{
			private Polyline m_polyline;
			
			internal ArcCollection(Polyline polyline)
			{
				m_polyline = polyline;
			}

			/// <summary>
			/// Gets a the Arc at the specified position in the collection; <see cref="Arc"/> structure is
			/// returned by value.
			/// </summary>
			/// <param name="index">Integer index starting from 0 where 0 = first arc, etc.</param>
			public Arc this[int index]
			{
				get {
					// Arc i runs from vertex i to vertex i+1; its bulge and up vector are the four
					// doubles stored straight after vertex i's coordinates.
					int offset = m_polyline.Offset(index);
					// Offset(index+1) throws when index is the last vertex, so valid arc indices
					// are 0..Count-2.
					int endOffset = m_polyline.Offset(index+1);
					return new Arc(
						new Point(m_polyline.m_pbp[offset], m_polyline.m_pbp[offset+1], m_polyline.m_pbp[offset+2]),
						m_polyline.m_pbp[offset+3],
						new Vector(m_polyline.m_pbp[offset+4], m_polyline.m_pbp[offset+5], m_polyline.m_pbp[offset+6]),
						new Point(m_polyline.m_pbp[endOffset], m_polyline.m_pbp[endOffset+1], m_polyline.m_pbp[endOffset+2])
					);
				}
			}

			/// <summary>
			/// Implements <see cref="ICollection.IsSynchronized"/>.
			/// </summary>
			public bool IsSynchronized { get { return true; } }

			/// <summary>
			/// Implements <see cref="ICollection.Count"/>.
			/// </summary>
			public int Count { get { return m_polyline.m_npts-1; } }

			/// <summary>
			/// Implements <see cref="ICollection.CopyTo(Array,int)"/>.
			/// </summary>
			/// <param name="array">Array to receive the copy</param>
			/// <param name="index">Index with which to start</param>
			public void CopyTo(Array array, int index)
			{
				for (int i = 0; i < m_polyline.m_npts-1; ++i) {
					array.SetValue(this[i], index + i);
				}
			}
			
			/// <summary>
			/// Implements <see cref="ICollection.SyncRoot"/>.
			/// </summary>
			public object SyncRoot { get { return m_polyline; } }

			/// <summary>
			/// Implements <see cref="System.Collections.IEnumerable.GetEnumerator"/>.
			/// </summary>
			public IEnumerator GetEnumerator()
			{
				return new ArcEnumerator(this);
			}

			private class ArcEnumerator : IEnumerator
			{
				private ArcCollection m_theArcs;
				private int m_arc = -1;
				
				public ArcEnumerator( ArcCollection theArcs ) {
					m_theArcs = theArcs;
				}

				#region IEnumerator Members

				public bool MoveNext()
				{
					if (m_arc < int.MaxValue)
						++m_arc;

					// Arcs run from 0 to npts-2, matching the arc count of npts-1.
					return m_arc <= m_theArcs.m_polyline.m_npts-2;
				}
				
				public object Current
				{
					get {
						if (m_arc < 0 || m_arc > m_theArcs.m_polyline.m_npts-2)
							throw new InvalidOperationException
								("The enumerator is positioned before the first arc or after the last arc");

						return m_theArcs.m_polyline.Arcs[m_arc];
					}
				}

				public void Reset()
				{
					m_arc = -1;
				}

				#endregion
			}
		}

		/// <summary>
		/// Packed layout: x,y,z of vertex 0, then for each later vertex bulge, up.x, up.y, up.z, x,
		/// y, z. Its length is always npts*7-4, so 3 points give 17 doubles.
		/// </summary>
		internal double[] m_pbp;
		/// <summary>
		/// Number of vertices; always at least 1, and the arc count is one less.
		/// </summary>
		internal int m_npts;

		/// <summary>
		/// Construct a one-point polyline.
		/// </summary>
		/// <param name="start">The point to be used as the 'start' of the polyline.</param>
		public Polyline(Point start)
		{
			m_pbp = new double[]{start.X, start.Y, start.Z};
			m_npts = 1;
		}

		/// <summary>
		/// Construct an two-vertex polyline from an existing arc.
		/// </summary>
		/// <param name="a">The arc to be used as the template.</param>
		public Polyline(Arc a)
		{
			m_pbp = new double[]{a.Start.X, a.Start.Y, a.Start.Z,
			                     a.Bulge, a.Up.X, a.Up.Y, a.Up.Z,
			                     a.End.X, a.End.Y, a.End.Z};
			m_npts = 2;
		}

		/// <summary>
		/// Construct a polyline from a polyline/polygon BPOINT array.
		/// </summary>
		/// <param name="pbp">An array of bpoints; length must be equal to <c>npts</c> x 7 - 4.</param>
		public Polyline(double[] pbp)
		{
			int len = pbp.Length;
			int rem;
			// Inverts length = 3 + (npts-1)*7; for example 17 doubles give (17-3)/7 + 1 = 3
			// points.
			int npts = Math.DivRem(len - 3, 7, out rem) + 1;
			// Rejects any length that is not 3 plus a whole number of 7-double steps, including an
			// empty array.
			if ( len < 3 || rem != 0 )
				throw new ArgumentOutOfRangeException("pbp", "Polyline array has " + len +
				  " doubles  which is not of the form 3 + n*7");
      
			// The array is cloned so later changes to the caller's array cannot corrupt this
			// polyline.
			m_pbp = (double[])pbp.Clone();
			m_npts = npts;
		}

		/// <summary>
		/// Construct a polyline from a sequence of points, bulges, and up directions.
		/// </summary>
		/// <remarks>
		/// 
		///   The argument sequence is as follows:
		/// 
		///   - the first point, then
		///   - an optional bulge-up pair, followed by a (second) point, repeated some number of times
		/// 
		/// If the first bulge-up pair is not specified, a default bulge of 0.0 and an up vector = (0, 0, 1)
		/// are assumed; subsequent bulge-up pairs are similarly defaulted. Thus, the arguments:
		/// </remarks>
		/// <example>
		///  Point(1, 2), 1.5, new Vector(0, 1, 0), Point(2, 2), Point(2, 1)
		/// </example>
		/// <para>* define a polyline consisting of three vertices (P1, P2, P3) and two arcs:</para>
		/// <list type="bullet">
		///   <item>Arc 1 goes from P1 to P2 with a bulge of 1.5 and up vector (0, 1, 0);</item>
		///   <item>Arc 2 goes from P2 to P3 with a bulge of 0.0 and up vector (0, 0, 1).</item>
		/// </list>
		/// <param name="p0">The first point in the sequence.</param>
		/// <param name="data">The remaining points or point-bulge-up combinations in the sequence.</param>
		public Polyline(Point p0, params object[] data)
		{
			// Only Point items add vertices; bulges and up vectors sit between them, so counting
			// Points first sizes the array.
			int npts = 1;	// start at 1 for p0
			foreach (object item in data) {
				if (item is Point)
					++npts;
			}
			m_pbp = new double[npts*7-4];
			m_npts = npts;
			
			int offset = 0;
			m_pbp[offset++] = p0.X; m_pbp[offset++] = p0.Y; m_pbp[offset++] = p0.Z;

			double bulge = 0.0;
			Vector up = new Vector(0, 0, 1);
			// State 0 expects a point or bulge, 1 follows a bulge and expects an up vector or
			// point, 2 follows an up vector and expects a point.
			int state = 0;
			foreach (object item in data) {
				if (item is double) {
					if (state != 0)
						throw new ArgumentException("Bulge must follow a point");
					bulge = (double)item;
					state = 1;
				} else if (item is int) {
					if (state != 0)
						throw new ArgumentException("Bulge must follow a point");
					// An int bulge is accepted as well, so a literal such as 1 is not silently
					// treated as an unrecognised item.
					bulge = (int)item;
					state = 1;
				} else if (item is Vector) {
					if (state != 1)
						throw new ArgumentException("Up direction must follow a bulge");
					up = (Vector)item;
					state = 2;
				} else if (item is Point) {
					m_pbp[offset++] = bulge;
					m_pbp[offset++] = up.X;  m_pbp[offset++] = up.Y;  m_pbp[offset++] = up.Z;
					Point p = (Point)item;
					m_pbp[offset++] = p.X;   m_pbp[offset++] = p.Y;   m_pbp[offset++] = p.Z;
					// Bulge and up go back to their defaults after each point, so an omitted pair
					// means a straight segment with up (0, 0, 1).
					bulge = 0.0;
					up = new Vector(0, 0, 1);
					state = 0;
				} else {
					// Items of any other type are skipped when they follow a point and rejected
					// otherwise.
					if (state != 0)
						throw new ArgumentException("Last parameter must be a point");
				}
			}
			// Trailing bulge or up data with no point after it is rejected.
			if (state != 0)
				throw new ArgumentException("A point must come last");
		}

		/// <summary>
		/// Gets the area vector in square io units of the polyline.
		/// </summary>
		public Vector Area
		{
			get {
				Vector area = new Vector(0, 0, 0);
				Point p0 = Points[0];
				foreach (Arc a in Arcs) {
					// Triangle fan from the first point: summing half the cross products gives the
					// polygon's vector area, and closed straight outlines need nothing more.
					area += 0.5 * (a.Start-p0).Cross(a.End-p0);
					double segArea = a.SegmentArea;
					// Straight segments add no segment area, so the plane normal is only read for
					// curved arcs.
					if (segArea != 0)
						area += segArea * a.PlaneNormal;
				}
				return area;
			}
		}

		/// <summary>
		/// Gets the bpoints of the polyline as a strongly typed collection.
		/// </summary>
		public PointCollection Points { get { return new PointCollection(this); } }

		/// <summary>
		/// Gets the arcs of the polyline as a strongly typed collection.
		/// </summary>
		public ArcCollection Arcs { get { return new ArcCollection(this); } }

		internal int Offset(int vertex)
		{
			// Valid vertices are 0..npts-1; the result is the index of the vertex's x coordinate
			// in the packed array.
			if ( vertex < 0 || vertex > m_npts-1 )
				throw new ArgumentOutOfRangeException("Point number " + vertex +  " out of range");

			// Each vertex after the first takes 7 doubles, so vertex 2 starts at index 14.
			return vertex * 7;
		}

		/// <summary>
		/// Return a <em>new</em> polyline with a (straight) line segment to <c>p</c> appended.
		/// </summary>
		/// <param name="p">Point to which to draw line.</param>
		/// <returns>A new polyline that includes the added line segment.</returns>
		public Polyline Append(Point p)
		{
			// Appending is a reroute from the last vertex to itself: the two-point arc replaces
			// that vertex, so its start point must equal it.
			int lastvertex = Points.Count-1;
			return Reroute(lastvertex, lastvertex, new Arc(Points[lastvertex], p));
		}

		/// <summary>
		/// Return a <em>new</em> polyline with an arc appended as defined by bulge, up vector, and endpoint.
		/// </summary>
		/// <param name="bulge">Bulge for the arc to append.</param>
		/// <param name="up">Up vector for the arc to append.</param>
		/// <param name="end">Endpoint for the arc to append.</param>
		/// <returns>A new polyline that includes the added line segment.</returns>
		public Polyline Append(double bulge, Vector up, Point end)
		{
			int lastvertex = Points.Count-1;
			return Reroute(lastvertex, lastvertex, new Arc(Points[lastvertex], bulge, up, end));
		}

		/// <summary>
		/// Re-routes this polyline between the two given vertices and returns a <em>new</em> polyline that includes
		/// the newly routed path.
		/// </summary>
		/// <param name="fromvertex">Starting vertex from which to reroute; vertices are from 0 to n-1 where
		///	n is the number of vertices in the polyline.</param>
		/// <param name="tovertex">Ending vertex to which to reroute; vertices are from 0 to n-1 where
		///	n is the number of vertices in the polyline.</param>
		/// <param name="p">New polyline to append between the from & to vertices.</param>
		/// <returns>A new polyline that includes the newly routed path.</returns>
		/// <example>
    /// Here is an example that squares up a trace around a corner,
    /// leaving all other corners alone. We begin by getting the original
    /// polyline from the 'LitePoly' primitive:
		/// <code>
		/// double[] pbp = poly.GetPbp();
		/// </code>
		/// We will replace the third vertex (counting the start as #1) to the third-last
		/// segment (ditto), which is sub-polyline as follows:
		/// <code>
		/// Polyline orig = new Polyline(pbp).SubPolyline(2, npts-1);
		/// </code>
		/// To move that section to the corresponding one closer to the corner #3, we simply create
		/// a new polyline with vertex #1 = V1+2 and vertex #2 = v2-2:
		/// <code>
		/// Polyline pl1 = new Polyline(orig.Points[0]+new Vector(-span/2, 0, 0),
		///                             orig.Points[0]+new Vector(span/2,  0, 0));
		/// Polyline pl2 = new Polyline(orig.Points[npts-2]+new Vector(0, -span/2, 0),
		///                             orig.Points[npts-2]+new Vector(0,  span/2, 0));
		/// </code>
		/// Then, we simply reroute the original polyline between vertices #1-3 and #npts-2-npts-1,
		/// in reverse order so that the new sequence of points we generate follow the original path.
		/// <code>
		/// Polyline neworig = orig.Reroute(1, 2, pl1).Reroute(npts-3, npts-2, pl2.Reverse());
		/// </code>
		/// Finally, we replace the sub-polyline between the second and next-to-last points with the new sequence:
		/// <code>
		/// Polyline npl = new Polyline(pbp).Reroute(1, npts-2, neworig);
		/// poly.SetNpts(npl.m_npts);
		/// poly.SetPbp(npl.m_pbp);
		/// </code>
		/// </example>
		public Polyline Reroute(int fromvertex, int tovertex, Polyline p)
		{
			// The resulting pbp array will have the elements from this ('before from-vertex'),
			// the elements of p, and finally the elements remaining from this ('after to-vertex').
			
			int beforeto = Offset(fromvertex);
			// Both offsets are checked before the order test, so an out-of-range vertex throws
			// before a reversed range does.
			int afterto = Offset(tovertex);
			
			if (fromvertex > tovertex)
				throw new ArgumentOutOfRangeException("to-vertex cannot be before from-vertex");

			// Vertices from..to inclusive are dropped and all of p's are inserted; p's first and
			// last vertices become the joins.
			int npts = m_npts - (tovertex - fromvertex + 1) + p.m_npts;
			double[] resultpbp = new double[3 + (npts-1)*7];

			// Copy the part from the start of this to the from-vertex (i.e., 'before from-vertex'):
			
			Array.Copy(m_pbp, resultpbp, beforeto);
			
			// Copy the part from p (i.e., 'arbitrary')
			
			int resultoffset = beforeto;	// continue at the first new free point in resultpbp
			// Copies the whole of p, which is npts*7-4 doubles.
			int len = (p.m_npts-1)*7 + 3;
			Array.Copy(p.m_pbp, 0, resultpbp, resultoffset, len);
			resultoffset += len;

			// Copy the part after to-vertex from this (i.e., after-to-vertex):

			int remaining = m_pbp.Length - (afterto+3);

			// Zero when the to-vertex is the last vertex, so nothing follows it.
			if (remaining > 0)
				Array.Copy(m_pbp, afterto+3, resultpbp, resultoffset, remaining);

			return new Polyline(resultpbp);
		}

		/// <summary>
		/// Re-routes this polyline between the two given vertices and returns a <em>new</em> polyline that includes
		/// the newly routed path.
		/// </summary>
		/// <param name="fromvertex">Starting vertex from which to reroute; vertices are from 0 to n-1 where
		///	n is the number of vertices in the polyline.</param>
		/// <param name="tovertex">Ending vertex to which to reroute; vertices are from 0 to n-1 where
		///	n is the number of vertices in the polyline.</param>
		/// <param name="a">Arc with which to join the two vertices.</param>
		/// <returns>A new polyline that includes the newly routed path.</returns>
		public Polyline Reroute(int fromvertex, int tovertex, Arc a)
		{
			return Reroute(fromvertex, tovertex, new Polyline(a));
		}

		/// <summary>
		/// Re-routes this polyline between the two given vertices and returns a <em>new</em> polyline that includes
		/// the newly routed path.
		/// </summary>
		/// <param name="fromvertex">Starting vertex from which to reroute; vertices are from 0 to n-1 where
		///	n is the number of vertices in the polyline.</param>
		/// <param name="tovertex">Ending vertex to which to reroute; vertices are from 0 to n-1 where
		///	n is the number of vertices in the polyline.</param>
		/// <param name="p">Point with which to join the two vertices.</param>
		/// <returns>A new polyline that includes the newly routed path.</returns>
		public Polyline Reroute(int fromvertex, int tovertex, Point p)
		{
			return Reroute(fromvertex, tovertex, new Polyline(p));
		}

		/// <summary>
		/// Return a new polyline with the same properties but whose points are in reverse order.
		/// </summary>
		/// <returns>A new polyline with points in reverse order.</returns>
		public Polyline Reverse()
		{
			// The result has the same point count and layout as this polyline.
			double[] pbp = new double[7*m_npts-4];
			int srcoffset = Offset(0);
			// Reading starts at the last vertex and walks back while writing goes forward.
			int destoffset = Offset(m_npts-1);
			int n;
			for (n = 0; ; ++n) {
				pbp[srcoffset++] = m_pbp[destoffset++];
				pbp[srcoffset++] = m_pbp[destoffset++];
				pbp[srcoffset++] = m_pbp[destoffset++];
				// Stops after the last copied vertex so no arc data is read before vertex 0.
				if ((n+1) == m_npts)
					break;
				// Steps back to the bulge of the arc that ends at the vertex just copied.
				destoffset -= 7;
				// The bulge is negated because running the arc the other way flips its side; the
				// up vector stays unchanged.
				pbp[srcoffset++] = -m_pbp[destoffset++];
				pbp[srcoffset++] = m_pbp[destoffset++];
				pbp[srcoffset++] = m_pbp[destoffset++];
				pbp[srcoffset++] = m_pbp[destoffset++];
				// Together with the 4 doubles just read, this lands on the x of the previous
				// vertex.
				destoffset -= 7;
			}
			return new Polyline(pbp);
		}

		/// <summary>
		/// Return a new sub-polyline of this one that starts at the given vertex and ends at the other.
		/// </summary>
		/// <param name="fromvertex">Starting vertex from which to draw the sub-polyline; vertices
		///	are from 0 to n-1 where n is the number of vertices in the polyline.</param>
		/// <param name="tovertex">Ending vertex to which to draw the sub-polyline; vertices
		///	are from 0 to n-1 where n is the number of vertices in the polyline.</param>
		/// <returns>A new sub-polyline consisting of all vertices, bulges & up directions from the from-vertex
		/// to the to-vertex.</returns>
		public Polyline SubPolyline(int fromvertex, int tovertex)
		{
			int f = Offset(fromvertex);
			int t = Offset(tovertex);
			
			if (fromvertex > tovertex)
				throw new ArgumentOutOfRangeException("to-vertex cannot be before from-vertex");
			
			// Keeps everything from vertex f's coordinates to vertex t's coordinates, arcs in
			// between included; from == to gives a one-point polyline.
			double[] sub = new double[t-f+3];
			Array.Copy(m_pbp, f, sub, 0, t-f+3);
			return new Polyline(sub);
		}

		/// <summary>
		/// Implements the equivalent of <c>ToString</c> for this object.
		/// </summary>
		/// <returns>The string representation of this polyline.</returns>
		public override string ToString()
		{
			// Throws if the polyline has no points; every constructor keeps at least one.
			return m_npts + " points starting at " + Points[0].ToString() + " and ending at " + Points[m_npts-1].ToString();
		}

		/// <summary>
		/// Returns a polyline whose points are transformed from the given polyline by the specified
		/// transformation.
		/// </summary>
		/// <param name="polyline">The polyline to transform.</param>
		/// <param name="transformation">The transformation with which to transform the polyline.</param>
		/// <returns>A new polyline that is the transform of the original.</returns>
		public static Polyline operator*(Polyline polyline, Transformation transformation)
		{
			return polyline.Transform(transformation);
		}


		/// <summary>
		/// Return a new polyline whose points are transformed from this one by the specified transformation.
		/// </summary>
		/// <param name="transformation">The transformation with which to transform this polyline.</param>
		/// <returns>A new polyline that is the transform of the original.</returns>
		public Polyline Transform(Transformation transformation)
		{
			int len = m_npts*7-4;
			double[] pbp = new double[len];
			
			// Starting at -4 makes offset+4 land on vertex 0; after each step of 7 the offset is
			// on the next bulge.
			int offset = -4;
			while (true) {
				Point p = new Point(m_pbp[offset+4], m_pbp[offset+5], m_pbp[offset+6]) * transformation;
				pbp[offset+4] = p.X;  pbp[offset+5] = p.Y;  pbp[offset+6] = p.Z;
				offset += 7;
				// After the last vertex the offset equals the array length, which ends the loop
				// before any bulge is read past the end.
				if (offset == len)
					break;

				// The bulge is multiplied by Mirroredness so arcs keep their shape when the
				// transformation mirrors them.
				pbp[offset] = m_pbp[offset] * transformation.Mirroredness;
				Vector up = new Vector(m_pbp[offset+1], m_pbp[offset+2], m_pbp[offset+3]) * transformation;
				pbp[offset+1] = up.X;  pbp[offset+2] = up.Y;  pbp[offset+3] = up.Z;
			}
			return new Polyline(pbp);
		}

		/// <summary>
		/// Returns a polyline whose points are inverse transformed from the given polyline by the specified
		/// transformation.
		/// </summary>
		/// <param name="polyline">The polyline to transform.</param>
		/// <param name="transformation">The transformation with which to transform the polyline.</param>
		/// <returns>A new polyline that is the transform of the original.</returns>
		public static Polyline operator/(Polyline polyline, Transformation transformation)
		{
			return polyline.InverseTransform(transformation);
		}


		/// <summary>
		/// Return a new polyline whose points are transformed <b>into</b> this one by the specified transformation.
		/// </summary>
		/// <remarks>
		/// 
		/// '<c>/</c>' can be used instead of this function. However, please note this function returns
		/// the reverse result as the point or transformation argument to '<c>/</c>'.
		/// </remarks>
		/// <example>
		/// <code>
		/// NPath pnew = p / transform;    
		/// </code>
		/// </example>
		public Polyline InverseTransform(Transformation transformation)
		{
			int len = m_npts*7-4;
			double[] pbp = new double[len];
			
			// Same offset walk as Transform, with each point, bulge and up vector mapped through
			// the inverse.
			int offset = -4;
			while (true) {
				Point p = new Point(m_pbp[offset+4], m_pbp[offset+5], m_pbp[offset+6]) / transformation;
				pbp[offset+4] = p.X;  pbp[offset+5] = p.Y;  pbp[offset+6] = p.Z;
				offset += 7;
				if (offset == len)
					break;

				// Division by Mirroredness undoes the factor Transform applies.
				pbp[offset] = m_pbp[offset] / transformation.Mirroredness;
				Vector up = new Vector(m_pbp[offset+1], m_pbp[offset+2], m_pbp[offset+3]) / transformation;
				pbp[offset+1] = up.X;  pbp[offset+2] = up.Y;  pbp[offset+3] = up.Z;
			}
			return new Polyline(pbp);
		}
	}
}
