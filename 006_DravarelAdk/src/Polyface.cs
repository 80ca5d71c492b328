using System;
using System.Collections;
using System.Collections.Generic;
using static Dravarel.Adk.Internal.Globals;
using Dravarel.Adk.Sweepers;

namespace Dravarel.Adk {
    /// <summary>
    /// A mutable polygon mesh with support for holes and cuts, incising by other polyfaces, sweeping profiles along paths and slicing by a plane
    /// </summary>
    public class Polyface : ICloneable {
        /// <summary>
        /// Builds, but does not throw, the exception for a broken internal link structure, so
        /// callers can write "throw BugCheck(...)" and the compiler sees the throw.
        /// </summary>
        internal static Exception BugCheck(string s) {
            return new InvalidOperationException(String.Format("Corrupt Polyface datastructure: {0}", s));
        }

        internal List<Vertex> m_vertices = new List<Vertex>();
        internal List<Edge> m_edges = new List<Edge>();
        internal List<Face> m_faces = new List<Face>();

        /// <summary>
        /// Appends a copy of every vertex, edge, face and hole of this polyface to result, so
        /// several sources can be merged into one target. Faces must be added after all edges
        /// exist, and holes after their parent face.
        /// </summary>
        internal void CloneInto(Polyface result) {
            Dictionary<Vertex, Vertex> vMap = new Dictionary<Vertex, Vertex>();
            foreach (Vertex v0 in Vertices) vMap.Add(v0, result.Vertices.Add(v0.Point));
            // Both directions of each edge are mapped, because a loop may run along an edge in
            // either direction.
            Dictionary<Edge, Edge> eMap = new Dictionary<Edge, Edge>();
            foreach (Edge e0 in Edges) {
                Vertex v0 = vMap[e0.Start];
                Vertex v1 = vMap[e0.End];
                Edge e1 = result.Edges.Add(v0, v1, e0.IsSmooth);
                eMap.Add(e0, e1);
                // Without this entry, any loop that uses the edge backwards would throw
                // KeyNotFoundException in CloneLoop.
                eMap.Add(e0.Reversed, e1.Reversed);
            }
            foreach (Face f in Faces) {
                // Material and surface tag are not carried by the edges, so they are copied onto
                // the new face here.
                Face f1 = result.CloneLoop(f, null, eMap);
                f1.MaterialName = f.MaterialName;
                f1.SurfaceTag = f.SurfaceTag;
                foreach (Hole h in f.Holes) result.CloneLoop(h, f1, eMap);
            }
        }

        /// <summary>
        /// Rebuilds one loop from mapped edges. With a null parent it becomes a new face; otherwise
        /// it is added as a hole of parent and null is returned.
        /// </summary>
        internal Face CloneLoop(Loop lp, Face parent, Dictionary<Edge, Edge> eMap) {
            List<Edge> edges = new List<Edge>();
            foreach (Edge e0 in lp.Edges) edges.Add(eMap[e0]);
            if (parent==null) return Faces.Add(edges); else { parent.Holes.Add(edges); return null; }
        }

        /// <summary>
        /// This polyface's collection of <see cref="Vertex">Vertices</see>
        /// </summary>
        public VertexCollection Vertices { get { return new VertexCollection(this); } }

        /// <summary>
        /// This polyface's collection of <see cref="Edge">Edges</see>
        /// </summary>
        public EdgeCollection Edges { get { return new EdgeCollection(this); } }

        /// <summary>
        /// This polyface's collection of <see cref="Face">Faces</see>
        /// </summary>
        public FaceCollection Faces { get { return new FaceCollection(this); } }

        /// <summary>
        /// Get a value indicating whether this polyface is solid, i.e. all of its edges have both left and right faces.
        /// </summary>
        public bool IsSolid { get {
            // A single edge without a face on either side makes the polyface non-solid. An empty
            // polyface counts as solid.
            foreach (Edge e in Edges) if (e.Left==null || e.Right==null) return false;
            return true;
        } }

        /// <summary>
        /// Calculate the <see cref="Extent">extents</see> of this polyface
        /// </summary>
        public Extent Extent { get {
            // An empty polyface yields a default Extent with no points added.
            Extent e = new Extent();
            foreach (Vertex v in Vertices) e = e.Add(v.Point);
            return e;
        } }

        /// <summary>
        /// Calculate the area of this polyface
        /// </summary>
        public double Area() { return GlobalsImp.Area(this); }

        /// <summary>
        /// Calculate the volume of this polyface
        /// </summary>
        public double Volume() { return GlobalsImp.Volume(this); }

        /// <summary>
        /// Calculate the addition of another polyface to this polyface
        /// </summary>
        /// <exception cref="ArgumentException">If either polyface is not solid</exception>
        public Polyface Add(Polyface tool) { return GlobalsImp.Add(this, tool); }

        /// <summary>
        /// Calculate the subtraction of another polyface from this polyface
        /// </summary>
        /// <exception cref="ArgumentException">If either polyface is not solid</exception>
        public Polyface Subtract(Polyface tool) { return GlobalsImp.Subtract(this, tool); }

        /// <summary>
        /// Calculate the intersection of another polyface with this polyface
        /// </summary>
        /// <exception cref="ArgumentException">If either polyface is not solid</exception>
        public Polyface Intersect(Polyface tool) { return GlobalsImp.Intersect(this, tool); }

        /// <summary>
        /// Slice this polyface by a plane, returning the above and below parts as two separate polyfaces
        /// </summary>
        /// <param name="p">The slicing plane</param>
        /// <param name="sectionMat">Material for the section faces</param>
        public SlicedPair Slice(Plane p, string sectionMat) { return GlobalsImp.Slice(this, p, sectionMat); }

        /// <summary>
        /// Slice this polyface by a plane, returning the above part as a new polyface
        /// </summary>
        /// <param name="p">The slicing plane</param>
        /// <param name="sectionMat">Material for the section faces</param>
        public Polyface SliceAbove(Plane p, string sectionMat) { return GlobalsImp.Slice(this, p, sectionMat).Above; }

        /// <summary>
        /// Slice this polyface by a plane, returning the below part as a new polyface
        /// </summary>
        /// <param name="p">The slicing plane</param>
        /// <param name="sectionMat">Material for the section faces</param>
        public Polyface SliceBelow(Plane p, string sectionMat) { return GlobalsImp.Slice(this, p, sectionMat).Below; }

        /// <summary>
        /// Take a section slice through this polyface along a plane, returning the result as a section
        /// </summary>
        /// <param name="p">The slicing plane</param>
        public Section Section(Plane p) { return GlobalsImp.Section(this, p); }

        /// <summary>
        /// Check for clashes between the faces of this polyface and another one
        /// </summary>
        /// <returns>An enumerable list of polylines where faces from the two polyfaces intersect</returns>
        public IEnumerable<Polyline> ClashCheck(Polyface p) { return GlobalsImp.ClashCheck(this, p); }

        /// <summary>
        /// Reverse the directions of all one-way edges and turns in this polyface <para/>
        /// <i>WARNING</i>  You should avoid this function unless you are a real expert
        /// </summary>
        public void Reverse() {
            // Edges are detached from their start vertices before any edge is reversed, and
            // reattached only after every edge has been reversed. Mixing the steps would detach or
            // attach at the wrong end.
            List<Edge> toMove = new List<Edge>();
            // Move all one-way edges starting at every vertex
            foreach (Vertex v in Vertices) {
                // The list is copied because RemoveFromEdge0s changes the collection being walked.
                foreach (Edge e in new List<Edge>(v.Edge0s)) {
                    v.RemoveFromEdge0s(e);
                    toMove.Add(e);
                }
            }
            // Reverse all edges
            foreach (Edge e in Edges) ((ForwardEdge)e).Reverse();
            // Move all edges to the other end of the reversed edge
            foreach (Edge e in toMove) e.End.AddToEdge0s(e.TurnLeft);
        }

        /// <summary>
        /// Create a perfect clone of this polyface, which is also mutable
        /// </summary>
        public Polyface Clone() {
            Polyface result = new Polyface();
            CloneInto(result);
            return result;
        }

        /// <summary>
        /// Explicit ICloneable form, so the public Clone can return Polyface rather than object.
        /// </summary>
        object ICloneable.Clone() { return Clone(); }

        /// <summary>
        /// Create a new polyface by transforming this one.<para/>
        /// This may be more succinctly expressed using infix operators, which are overloaded:<code>
        /// Polyface P1 = SomePolyface;
        /// Polyface P2 = SomePolyface * Transformation.Offset(new Vector(10, 0, 0)) * Transformation.Rotation(Math.PI);
        /// Polyface P3 = SomePolyface * SomeTransformation / SomeTransformation;
        ///<para/>
        /// Assert.AreAlmostEqual(SomePolyface, P3);
        /// </code>Notice that infix operators are evaluated left-to-right.<para/>
        /// In the above, it will be readily seen that P2 is equivalent to <code>Polyface P2 = (SomePolyface * Transformation.Offset(new Vector(10, 0, 0))) * Transformation.Rotation(Math.PI);</code></summary>
        /// <param name="transformation">Transformation to apply</param>
        public static Polyface operator*(Polyface polyface, Transformation transformation) { return polyface.Transform(transformation); }

        /// <summary>
        /// Calculate a transformed copy of this polyface where each vertex point has been transformed
        /// </summary>
        /// <param name="transformation">Transformation to apply</param>
        public Polyface Transform(Transformation transformation) {
            // Transforms a clone, so the original vertices are never moved.
            Polyface result = Clone();
            foreach (Vertex v in result.Vertices) v.Point *= transformation;
            return result;
        }

        /// <summary>
        /// Create a new polyface by applying the inverse of a transformation to this one.<para/>
        /// This may be more succinctly expressed using infix operators, which are overloaded:<code>
        /// Polyface P1 = SomePolyface;
        /// Polyface P2 = SomePolyface * Transformation.Offset(new Vector(10, 0, 0)) / Transformation.Offset(new Vector(10, 0, 0));
        /// Polyface P3 = SomePolyface * Transformation.Rotation(Math.PI) / Transformation.Rotation(Math.PI);
        ///
        /// Assert.AreAlmostEqual(SomePolyface, P2, P3);
        /// </code>
        /// </summary>
        /// <param name="transformation">Transformation to invert and apply</param>
        public static Polyface operator/(Polyface polyface, Transformation transformation) { return polyface.InverseTransform(transformation); }

        /// <summary>
        /// Calculate a transformed copy of this polyface where each vertex point has been transformed by the inverse of a transformation
        /// </summary>
        /// <param name="transformation">Transformation to invert and apply</param>
        public Polyface InverseTransform(Transformation transformation) {
            Polyface result = Clone();
            foreach (Vertex v in result.Vertices) v.Point /= transformation;
            return result;
        }

        /// <summary>
        /// Combine an enumerable list of polyfaces into a single polyface.
        /// An enumerable list is an IEnumerable&lt;Polyface&gt;, which may be an array
        /// </summary>
        public static Polyface Combine(IEnumerable<Polyface> pf) {
            Polyface result = new Polyface();
            // Each source is cloned in turn into the same result, so the inputs stay unchanged. An
            // empty sequence gives an empty polyface.
            foreach (Polyface p in pf) p.CloneInto(result);
            return result;
        }

        /// <summary>
        /// Combine an enumerable list of polyfaces into a single polyface
        /// </summary>
        public static Polyface Combine(params Polyface[] pf) { return Combine(pf as IEnumerable<Polyface>); }

        /// <summary>
        /// Build 3D geometry into this polyface by sweeping a collection of profiles along a path.
        /// </summary>
        /// <param name="path">Sweep path</param>
        /// <param name="solid">Whether the sweep is to be solid or not</param>
        /// <param name="profiles">Collection of profiles to be swept along the path</param>
        public void Build(SweepPath path, bool solid, IEnumerable<Profile> profiles) {
            // All sweepers are created first so SetSurfaceTags can see the whole set before any
            // geometry is built.
            List<Sweeper> sweepers = new List<Sweeper>();
            foreach (Profile p in profiles) sweepers.Add(new Sweeper(path, p, solid));
            Sweeper.SetSurfaceTags(sweepers);
            // The caps of the first profile that has them become the outer start and end faces.
            // Caps of every later profile are turned into holes in those faces, so the later
            // profiles cut openings in the first.
            Face solidFace0 = null, solidFace1 = null;
            foreach (Sweeper s in sweepers) {
                IEnumerable<Face> holes;
                Face f0, f1;
                Build(s, out f0, out f1);
                if (f0!=null) {
                    // The holes produced by ConvertToHole are not used here.
                    if (solidFace0!=null) f0.ConvertToHole(solidFace0, out holes);
                    else solidFace0 = f0;
                }
                if (f1!=null) {
                    if (solidFace1!=null) f1.ConvertToHole(solidFace1, out holes);
                    else solidFace1 = f1;
                }
            }
        }

        /// <summary>
        /// Build 3D geometry into this polyface by calling a user-specified routine.
        /// </summary>
        public void Build(ISurfaceBuilder builder) { Face _, __; Build(builder, out _, out __); }

        /// <summary>
        /// Build 3D geometry into this polyface by calling a user-specified routine, returning any start and end caps.
        /// </summary>
        internal void Build(ISurfaceBuilder builder, out Face solidFace0, out Face solidFace1) {
            // Only an ISweep can be closed along its length or capped. Any other builder yields an
            // open surface with both out faces null.
            ISweep sw = builder as ISweep;
            // Closing along needs more than two rows of quads; with two or fewer the last row is
            // never joined back to the first.
            bool closedAlong = sw!=null && sw.Along>2 && sw.IsClosedAlong;
            bool intersected = false;
            List<Edge> adjFront = null;
            // Caps need a closed ring; an open profile leaves no closed boundary to fill.
            bool capFront = builder.IsClosedAround && sw!=null && sw.AddStartCap;
            bool capBehind = builder.IsClosedAround && sw!=null && sw.AddEndCap;
            solidFace0 = solidFace1 = null;
            List<Edge> front = new List<Edge>(builder.Around);
            // ps holds one row of Around+1 points and is passed to builder.Point, which may read
            // earlier points of the row.
            Point[] ps = new Point[builder.Around+1];
            // First row of vertices. When closed around, the last edge returns to v0 instead of
            // adding a duplicate vertex. For example, Around=4 closed gives 4 vertices and 4
            // edges; Around=4 open gives 5 vertices and 4 edges.
            Vertex v0 = Vertices.Add(builder.Point(0, 0, ps));
            Vertex prev = v0;							// previous point
            for (int i = 0; i < builder.Around; i++) {
                Vertex next = i == builder.Around - 1 && builder.IsClosedAround? v0 : Vertices.Add(builder.Point(0, i+1,   ps));
                front.Add(Edges.Add(prev, next, builder.SmoothAround(0, i))); prev = next;
            }
            // The first row is kept so a closed sweep can join its last row to it, and so the
            // start cap can be built from it.
            if (closedAlong || capFront) adjFront = new List<Edge>(front);
            for (int j = 0; j<builder.Along; j++) {
                bool lastClosedAlong = closedAlong && j==builder.Along-1;
                // The final row of a closed sweep is computed but not turned into new vertices. It
                // is matched against the first row instead, so the two can share edges.
                if (lastClosedAlong) {
                    for (int i = 0; i<=builder.Around; i++) ps[i] = builder.Point(j+1, i, ps);
                    bool diff = false;
                    int offset = 0;
                    // Looks for a rotation of the first row whose start points agree with the
                    // computed final row within TOL_Distance, since the profile may come back
                    // rotated.
                    for (; offset<builder.Around; offset++) {
                        diff = false;
                        for (int i = 0; !diff && i<builder.Around; i++)
                            if ((adjFront[(i+offset) % builder.Around].Start.Point - ps[i]).Length > SMath.TOL_Distance) diff = true;
                        if (!diff) break;
                    }
                    if (!diff) {
                        // Rotates adjFront so that index i lines up with computed point i.
                        if (offset!=0) {
                            List<Edge> rotate = adjFront.GetRange(0, offset);
                            adjFront.RemoveRange(0, offset);
                            adjFront.InsertRange(adjFront.Count, rotate);
                        }
                    } else {
                        lastClosedAlong = closedAlong = false;
                        intersected = true;
                    }
                }
                Edge firstCross = null, prevCross = null;
                for (int i = 0; i<builder.Around; i++) {
                    bool lastClosedAround = i == builder.Around-1 && builder.IsClosedAround;
                    Edge fr = front[i];
                    Vertex fr0 = fr.Start, fr1 = fr.End;
                    Vertex bk1, bk0;
                    // On the closing row the back edge is the reversed first-row edge, so no new
                    // vertices or edges are made.
                    if (lastClosedAlong) {
                        bk1 = adjFront[i].Reversed.Start;
                        bk0 = adjFront[i].Reversed.End;
                    } else {
                        // Vertices shared with the neighbouring quad are reused: bk1 of the last
                        // quad in a closed ring, and bk0 of every quad after the first. This keeps
                        // the mesh connected.
                        bk1 = lastClosedAround? firstCross.Reversed.End   : intersected? Vertices.Add(ps[i+1]) : Vertices.Add(builder.Point(j+1, i+1, ps));
                        bk0 = prevCross != null? prevCross.Reversed.Start : intersected? Vertices.Add(ps[i])   : Vertices.Add(builder.Point(j+1, i, ps));
                    }
                    // Cross edges are shared between neighbouring quads, each using the other's
                    // reversed edge.
                    Edge cross1 = lastClosedAround? firstCross.Reversed : Edges.Add(fr1, bk1, builder.SmoothAlong(j, i+1));
                    Edge back   = lastClosedAlong ? adjFront[i].Reversed: Edges.Add(bk1, bk0, builder.SmoothAround(j+1, i));
                    Edge cross0 = prevCross != null? prevCross.Reversed : Edges.Add(bk0, fr0, builder.SmoothAlong(j, i));
                    // Edge order fr, cross1, back, cross0 walks fr0 to fr1 to bk1 to bk0 and back
                    // to fr0, forming the cycle that FaceCollection.Add requires.
                    Faces.Add(new Edge[] { fr, cross1, back, cross0 }).SurfaceTag = builder.SurfaceTag(j, i);
                    if (prevCross==null) firstCross = cross0;
                    prevCross = cross1;
                    // The reversed back edge becomes the front edge for the next row.
                    front[i] = back.Reversed;
                }
                // The first cross edge of an open ring was created with SmoothAlong(j, i) while i
                // was 0. It is set again here with the same arguments.
                if (!builder.IsClosedAround && firstCross!=null) firstCross.IsSmooth = builder.SmoothAlong(j, 0);
                // On a sweep whose ends could not be matched, both end rows are forced hard, so
                // the seam shows as a crease.
                if (intersected) {
                    for (int i = 0; i<builder.Around; i++) {
                        adjFront[i].IsSmooth = false;
                        front   [i].IsSmooth = false;
                    }
                }
            }
            // The start cap runs the first-row edges reversed and in reverse order, so it faces
            // the opposite way to the swept surface there. A closed sweep has no ends and gets no
            // caps.
            if (capFront && !closedAlong) {
                List<Edge> back = new List<Edge>(adjFront.Count);
                foreach (Edge e in adjFront) back.Add(e.Reversed);
                back.Reverse();
                solidFace0 = Faces.Add(back); sw.NoteCap(0, solidFace0); }
            // The end cap uses the final front row as it stands, and is reported to the sweep at
            // index Along.
            if (capBehind && !closedAlong) { solidFace1 = Faces.Add(front); sw.NoteCap(builder.Along, solidFace1); }
        }

        /// <summary>
        /// Create a polyface by sweeping a collection of polylines along a sweep path.
        /// </summary>
        /// <param name="path">Sweep path</param>
        /// <param name="facetBy">How the path should be facetted</param>
        /// <param name="lines">Collection of <see cref="Polyline">polylines</see> to be swept along the path to create the polyface</param>
        /// <returns>The new polyface</returns>
        public static Polyface Sweep(SweepPath path, FacetBy facetBy, IEnumerable<Polyline> lines) {
            // Every polyline is faceted with the same FacetBy that faceted the path.
            List<Profile> profiles = new List<Profile>();
            foreach (Polyline line in lines) profiles.Add(new Profile(line, facetBy));
            Polyface p = new Polyface(); p.Build(path, true, profiles); return p;
        }

        /// <summary>
        /// Create a polyface by sweeping a collection of polylines along a sweep path.
        /// </summary>
        /// <param name="path">Sweep path</param>
        /// <param name="facetBy">How the path should be facetted</param>
        /// <param name="lines">Collection of <see cref="Polyline">polylines</see> to be swept along the path to create the polyface</param>
        /// <returns>The new polyface</returns>
        public static Polyface Sweep(SweepPath path, FacetBy facetBy, params Polyline[] lines) { return Sweep(path, facetBy, lines as IEnumerable<Polyline>); }

        /// <summary>
        /// Create a polyface by sweeping a profile along a path
        /// </summary>
        /// <param name="path">Path along which to sweep</param>
        /// <param name="up">Direction of <see cref="SweepPath.Up">up vector</see> at start of sweep</param>
        /// <param name="facetBy">How the path should be facetted</param>
        /// <param name="lines">Collection of <see cref="Polyline">polylines</see> to be swept along the path to create the polyface</param>
        /// <returns>The new polyface</returns>
        public static Polyface Sweep(Polyline path, Vector up, FacetBy facetBy, IEnumerable<Polyline> lines) {
            // The start frame takes its z axis from the tangent of the first path segment; up must
            // not be parallel to it.
            return Sweep(new SweepPath(SMath.StartAxes(path.Points[0], up, SMath.StartTangent(path.Arcs[0])),
                     path, facetBy, 0), facetBy, lines);
        }

        /// <summary>
        /// Create a polyface by sweeping a profile along a path
        /// </summary>
        /// <param name="path">Path along which to sweep</param>
        /// <param name="up">Direction of <see cref="SweepPath.Up">up vector</see> at start of sweep</param>
        /// <param name="facetBy">How the path should be facetted</param>
        /// <param name="lines">Collection of <see cref="Polyline">polylines</see> to be swept along the path to create the polyface</param>
        /// <returns>The new polyface</returns>
        public static Polyface Sweep(Polyline path, Vector up, FacetBy facetBy, params Polyline[] lines) {
            return Sweep(path, up, facetBy, lines as IEnumerable<Polyline>); }

        /// <summary>
        /// Create a polyface by extruding a profile between two points
        /// </summary>
        /// <param name="p0">Start point for the extrusion</param>
        /// <param name="p1">End point for the extrusion</param>
        /// <param name="up">Direction of <see cref="SweepPath.Up">up vector</see></param>
        /// <param name="facetBy">How the path should be facetted</param>
        /// <param name="lines">Collection of <see cref="Polyline">polylines</see> to be swept along the path to create the polyface</param>
        /// <returns>The new polyface</returns>
        public static Polyface Extrude(Point p0, Point p1, Vector up, FacetBy facetBy, IEnumerable<Polyline> lines) {
            return Sweep(
                new SweepPath(SMath.StartAxes(p0, up, (p1 - p0).Unit), new Polyline(new Arc(p0, p1)), facetBy, 0),
                facetBy, lines);
        }

        /// <summary>
        /// Create a polyface by extruding a profile between two points
        /// </summary>
        /// <param name="p0">Start point for the extrusion</param>
        /// <param name="p1">End point for the extrusion</param>
        /// <param name="up">Direction of <see cref="SweepPath.Up">up vector</see></param>
        /// <param name="facetBy">How the path should be facetted</param>
        /// <param name="lines">Collection of <see cref="Polyline">polylines</see> to be swept along the path to create the polyface</param>
        /// <returns>The new polyface</returns>
        public static Polyface Extrude(Point p0, Point p1, Vector up, FacetBy facetBy, params Polyline[] lines) {
            return Extrude(p0, p1, up, facetBy, lines as IEnumerable<Polyline>); }

        /// <summary>
        /// Create a polyface by revolving a profile around an axis
        /// </summary>
        /// <param name="axes">Axes about which to revolve</param>
        /// <param name="facetBy">How the path should be facetted</param>
        /// <param name="lines">Collection of <see cref="Polyline">polylines</see> to be swept along the path to create the polyface</param>
        /// <returns>The new polyface</returns>
        public static Polyface Revolve(Axes axes, FacetBy facetBy, IEnumerable<Polyline> lines) {
            // The revolve path is a circle of radius 1000 about the axes origin in the XY plane.
            // Each bulge-1 arc is a semicircle between the two points at ±1000 along XAxis.
            Polyline path = new Polyline(new Arc(axes.Origin + 1000 * axes.XAxis, 1, axes.YAxis, axes.Origin - 1000 * axes.XAxis));
            // The second semicircle ends back at the start point, so the path is closed and
            // FacetPath treats it as closed.
            path = path.Reroute(1,1, new Arc(axes.Origin - 1000 * axes.XAxis, 1, axes.YAxis, axes.Origin + 1000 * axes.XAxis));
            return Sweep(new SweepPath(axes, path, facetBy, 0), facetBy, lines);
        }

        /// <summary>
        /// Create a polyface by revolving a profile around an axis
        /// </summary>
        /// <param name="axes">Axes about which to revolve</param>
        /// <param name="facetBy">How the path should be facetted</param>
        /// <param name="lines">Collection of <see cref="Polyline">polylines</see> to be swept along the path to create the polyface</param>
        /// <returns>The new polyface</returns>
        public static Polyface Revolve(Axes axes, FacetBy facetBy, params Polyline[] lines) { return Revolve(axes, facetBy, lines as IEnumerable<Polyline>); }

        /// <summary>
        /// Collection of <see cref="Dravarel.Adk.Vertex">Vertices</see> belonging to a <see cref="Polyface">polyface</see>
        /// </summary>
        public class VertexCollection : IList<Vertex> {
            /// <summary>
            /// The collection is a view over the polyface's own list; a new view is made on every
            /// property access.
            /// </summary>
            private Polyface m_polyface;
            internal VertexCollection(Polyface polyface) { m_polyface = polyface; }
            /// <summary>
            /// Add a vertex with a specified point
            /// </summary>
            public Vertex Add(Point point) { return new Vertex(m_polyface, point); }

            /// <summary>
            /// Return the index of a vertex in this collection
            /// </summary>
            public int IndexOf(Vertex item) { return m_polyface.m_vertices.IndexOf(item); }
            /// <summary>
            /// Unsupported operation
            /// </summary>
            public void Insert(int index, Vertex item) { throw new NotSupportedException(); }
            /// <summary>
            /// Unsupported operation
            /// </summary>
            public void RemoveAt(int index) { throw new NotSupportedException(); }
            /// <summary>
            /// Get a vertex by its index in this collection
            /// </summary>
            public Vertex this[int index] {
                get { return m_polyface.m_vertices[index]; }
                set { throw new NotSupportedException(); }
            }
            /// <summary>
            /// Unsupported operation
            /// </summary>
            public void Add(Vertex item) { throw new NotSupportedException(); }
            /// <summary>
            /// Unsupported operation
            /// </summary>
            public void Clear() { throw new NotSupportedException(); }
            /// <summary>
            /// Determine whether a vertex belongs to this collection
            /// </summary>
            public bool Contains(Vertex item) { return m_polyface.m_vertices.Contains(item); }
            /// <summary>
            /// Copy this collection to an array starting at a particular index
            /// </summary>
            public void CopyTo(Vertex[] array, int arrayIndex) { m_polyface.m_vertices.CopyTo(array, arrayIndex); }
            /// <summary>
            /// Number of vertices in this collection
            /// </summary>
            public int Count { get { return m_polyface.m_vertices.Count; } }
            /// <summary>
            /// True
            /// </summary>
            public bool IsReadOnly { get { return true; } }
            /// <summary>
            /// Unsupported operation
            /// </summary>
            public bool Remove(Vertex item) { throw new NotSupportedException(); }
            /// <summary>
            /// Return an <see cref="IEnumerator{T}">enumerator</see> over the <see cref="IEnumerable{T}">collection</see> elements
            /// </summary>
            public IEnumerator<Vertex> GetEnumerator() { return m_polyface.m_vertices.GetEnumerator(); }
            /// <summary>
            /// Return an <see cref="IEnumerator{T}">enumerator</see> over the <see cref="IEnumerable{T}">collection</see> elements
            /// </summary>
            IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
        }
        /// <summary>
        /// Collection of <see cref="Dravarel.Adk.Edge">Edges</see> belonging to a <see cref="Polyface">polyface</see>
        /// </summary>
        public class EdgeCollection : IList<Edge> {
            private Polyface m_polyface;
            internal EdgeCollection(Polyface polyface) { m_polyface = polyface; }
            /// <summary>
            /// Add a new edge
            /// </summary>
            /// <exception cref="ArgumentException">If either endpoint is invalid</exception>
            public Edge Add(Vertex start, Vertex end, bool isSmooth) {
                // Endpoints must be distinct, non-null vertices of this same polyface, otherwise
                // edges would connect separate meshes or form a loop on a single vertex.
                if (start==null || end==null) throw new ArgumentNullException("The start and end vertices may not be null");
                if (m_polyface!=start.Polyface || m_polyface!=end.Polyface) throw new ArgumentException("The start and end vertices must belong to the same polyline as the edge");
                if (start==end) throw new ArgumentException("The start and end of the edge may not be the same vertex");
                // A new edge has no faces on either side; the sides are filled in when faces are
                // added.
                Edge edge = new ForwardEdge(m_polyface, start, end, null, null, isSmooth);
                // Both directions are registered at their start vertex, so each end lists the edge
                // leaving it.
                start.AddToEdge0s(edge);
                end.AddToEdge0s(edge.Reversed);
                return edge;
            }
            /// <summary>
            /// Return the index of a edge in this collection
            /// </summary>
            public int IndexOf(Edge item) { return m_polyface.m_edges.IndexOf(item); }
            /// <summary>
            /// Unsupported operation
            /// </summary>
            public void Insert(int index, Edge item) { throw new NotSupportedException(); }
            /// <summary>
            /// Unsupported operation
            /// </summary>
            public void RemoveAt(int index) { throw new NotSupportedException(); }
            /// <summary>
            /// Get a edge by its index in this collection
            /// </summary>
            public Edge this[int index] {
                get { return m_polyface.m_edges[index]; }
                set { throw new NotSupportedException(); }
            }
            /// <summary>
            /// Unsupported operation
            /// </summary>
            public void Add(Edge item) { throw new NotSupportedException(); }
            /// <summary>
            /// Unsupported operation
            /// </summary>
            public void Clear() { throw new NotSupportedException(); }
            /// <summary>
            /// Determine whether a edge belongs to this collection
            /// </summary>
            public bool Contains(Edge item) { return m_polyface.m_edges.Contains(item); }
            /// <summary>
            /// Copy this collection to an array starting at a particular index
            /// </summary>
            public void CopyTo(Edge[] array, int arrayIndex) { m_polyface.m_edges.CopyTo(array, arrayIndex); }
            /// <summary>
            /// Number of edges in this collection
            /// </summary>
            public int Count { get { return m_polyface.m_edges.Count; } }
            /// <summary>
            /// True
            /// </summary>
            public bool IsReadOnly { get { return true; } }
            /// <summary>
            /// Unsupported operation
            /// </summary>
            public bool Remove(Edge item) { throw new NotSupportedException(); }
            /// <summary>
            /// Return an <see cref="IEnumerator{T}">enumerator</see> over the <see cref="IEnumerable{T}">collection</see> elements
            /// </summary>
            public IEnumerator<Edge> GetEnumerator() { return m_polyface.m_edges.GetEnumerator(); }
            /// <summary>
            /// Return an <see cref="IEnumerator{T}">enumerator</see> over the <see cref="IEnumerable{T}">collection</see> elements
            /// </summary>
            IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
        }
        /// <summary>
        /// Collection of <see cref="Dravarel.Adk.Face">Faces</see> belonging to a <see cref="Polyface">polyface</see>
        /// </summary>
        public class FaceCollection : IList<Face> {
            private Polyface m_polyface;
            internal FaceCollection(Polyface polyface) { m_polyface = polyface; }

            /// <summary>
            /// Each consecutive pair must join end to start, and neither edge may already have a
            /// face on its left.
            /// </summary>
            private static void ValidateFaceEdgePair(Edge prev, Edge next) {
                if (prev.Left!=null || next.Left !=null) throw new ArgumentException("None of the boundary edges may already have a face to their left");
                if (prev.End!=next.Start) throw new ArgumentException("The boundary edges do not form a cycle");
            }

            /// <summary>
            /// Add a new face with a particular boundary
            /// </summary>
            /// <param name="boundary">Set of edges that specify the boundary of this face in anti-clockwise direction</param>
            /// <exception cref="ArgumentException">If the edges do not form a valid cyclical boundary</exception>
            public Face Add(IEnumerable<Edge> boundary) {
                // Validation runs over the whole boundary before anything is changed, so a
                // rejected boundary leaves the mesh untouched.
                Edge first = null, prev = null;
                foreach (Edge e in boundary) {
                    if (first==null) first = e;
                    if (prev!=null) ValidateFaceEdgePair(prev, e);
                    prev = e;
                }
                // The closing pair, last to first, is checked too, so the boundary must be a
                // closed cycle.
                if (first==null) throw new ArgumentException("The boundary edge list is empty");
                ValidateFaceEdgePair(prev, first);

                // The boundary is enumerated a second time, so it must yield the same edges in the
                // same order both times. Splicing starts from the last edge so the first edge is
                // linked after it.
                Face result = new Face(first); Edge position = prev;
                foreach (Edge e in boundary) {
                    // Is the edge already in place?
                    if (position.TurnLeft!=e) {
                        Edge e1 = e.BackLeft.Reversed;
                        Edge p1 = position.TurnLeft.Reversed;
                        position.TurnLeft = e;
                        p1.TurnRight = e1;
                        e.BackLeft = position;
                        e1.BackRight = p1;
                        // Once the edge is linked into the face cycle, it no longer hangs loose at
                        // its start vertex.
                        e.Start.RemoveFromEdge0s(e);
                    }
                    e.Left = result;
                    position = e;
                }
                return result;
            }
            /// <summary>
            /// Add a new face with a particular boundary
            /// </summary>
            /// <param name="boundary">Set of edges that specify the boundary of this face in anti-clockwise direction</param>
            /// <exception cref="ArgumentException">If the edges do not form a valid cyclical boundary</exception>
            public Face Add(params Edge[] boundary) { return Add(boundary as IEnumerable<Edge>); }
            /// <summary>
            /// Return the index of a face in this collection
            /// </summary>
            public int IndexOf(Face item) { return m_polyface.m_faces.IndexOf(item); }
            /// <summary>
            /// Unsupported operation
            /// </summary>
            public void Insert(int index, Face item) { throw new NotSupportedException(); }
            /// <summary>
            /// Unsupported operation
            /// </summary>
            public void RemoveAt(int index) { throw new NotSupportedException(); }
            /// <summary>
            /// Get a face by its index in this collection
            /// </summary>
            public Face this[int index] {
                get { return m_polyface.m_faces[index]; }
                set { throw new NotSupportedException(); }
            }
            /// <summary>
            /// Unsupported operation
            /// </summary>
            public void Add(Face item) { throw new NotSupportedException(); }
            /// <summary>
            /// Unsupported operation
            /// </summary>
            public void Clear() { throw new NotSupportedException(); }
            /// <summary>
            /// Determine whether a face belongs to this collection
            /// </summary>
            public bool Contains(Face item) { return m_polyface.m_faces.Contains(item); }
            /// <summary>
            /// Copy this collection to an array starting at a particular index
            /// </summary>
            public void CopyTo(Face[] array, int arrayIndex) { m_polyface.m_faces.CopyTo(array, arrayIndex); }
            /// <summary>
            /// Number of faces in this collection
            /// </summary>
            public int Count { get { return m_polyface.m_faces.Count; } }
            /// <summary>
            /// True
            /// </summary>
            public bool IsReadOnly { get { return true; } }
            /// <summary>
            /// Unsupported operation
            /// </summary>
            public bool Remove(Face item) { throw new NotSupportedException(); }
            /// <summary>
            /// Return an <see cref="IEnumerator{T}">enumerator</see> over the <see cref="IEnumerable{T}">collection</see> elements
            /// </summary>
            public IEnumerator<Face> GetEnumerator() { return m_polyface.m_faces.GetEnumerator(); }
            /// <summary>
            /// Return an <see cref="IEnumerator{T}">enumerator</see> over the <see cref="IEnumerable{T}">collection</see> elements
            /// </summary>
            IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
        }
    }
}
