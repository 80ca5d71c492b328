using System;

using System.Windows.Forms;

using System.Runtime.InteropServices;

using System.Globalization;

namespace Dravarel.MGDS
{
    /// <summary>
    /// Contains core information for some of the supporting classes and types
    /// where they are not encapsulated into a class with member functions. These are
    /// fundamental types such as points and vectors, extents, object links,
    /// co-ordinate axes and hits.
    /// </summary>
    public partial class Cad
    {
        /// <summary>
        /// A double precision point in space. Unlike a point, a vector is unaffected
        /// by translation.
        /// </summary>
        public partial struct Vector
        {
            /// <summary>Overloaded add operator.</summary>
            public static Vector operator +(Vector l, Vector r) { return new Vector(l.x + r.x, l.y + r.y, l.z + r.z); }
            /// <summary>Overloaded scale operator.</summary>
            public static Vector operator *(double l, Vector r) { return new Vector(l * r.x, l * r.y, l * r.z); }
            /// <summary>Overloaded scale operator.</summary>
            public static Vector operator *(Vector l, double r) { return new Vector(l.x * r, l.y * r, l.z * r); }
            /// <summary>Overloaded scale operator.</summary>
            public static Vector operator /(Vector l, double r) { return new Vector(l.x / r, l.y / r, l.z / r); }
            /// <summary>Overloaded equality operator.</summary>
            public static bool operator ==(Vector l, Vector r) { return ((l.x == r.x) && (l.y == r.y) && (l.z == r.z)); }
            /// <summary>Overloaded inequality operator.</summary>
            public static bool operator !=(Vector l, Vector r) { return ((l.x != r.x) || (l.y != r.y) || (l.z != r.z)); }
            /// <summary>Vector dot product.</summary>
            public double Dot(Vector r) { return (x * r.x + y * r.y + z * r.z); }
            /// <summary>Vector cross product.</summary>
            public Vector Cross(Vector r) { return new Vector(y * r.z - z * r.y, z * r.x - x * r.z, x * r.y - y * r.x); }
            /// <summary>Vector length.</summary>
            public double Length { get { return (Math.Sqrt(x * x + y * y + z * z)); } }
            /// <summary>Unit vector in the same direction as this vector.</summary>
            public Vector Unit { get { return this / Length; } }
            /// <summary>Implements Equals.</summary>
            /// <param name="r">The other vector to compare to</param>
            /// <returns>true if the vectors are equal.</returns>
            public override bool Equals(object r) { return (r is Vector) && this == (Vector)r; }
            /// <summary>Used for the implementation of hashtables.</summary>
            /// <returns>A hash code for the vector.</returns>
            public override int GetHashCode() { return (x.GetHashCode() ^ y.GetHashCode() ^ z.GetHashCode()); }
        }

        /// <summary>
        /// A double precision range in space. The two-point optimised opposing corners
        /// of a rectangle.
        /// </summary>
        [Serializable]
        public struct DblExtent
        {
            /// <summary>X coordinate of the first corner.</summary>
            public double x1;
            /// <summary>Y coordinate of the first corner.</summary>
            public double y1;
            /// <summary>X coordinate of the second corner.</summary>
            public double x2;
            /// <summary>Y coordinate of the second corner.</summary>
            public double y2;
            /// <summary>Implements ToString. Useful for MS-JScript.</summary>
            public override string ToString()
            {
                // The coordinates of each corner are joined by '/' and the two corners by the
                // current culture's list separator, argument {4}. Corners 0,0 and 10,5 with
                // separator "," give "[0/0,10/5]". The numbers are also formatted with the current
                // culture, so 1.5 prints as "1,5" where the decimal mark is a comma. The text is
                // culture dependent and should not be parsed back under a different culture.
                return string.Format("[{0}/{1}{4}{2}/{3}]", x1, y1, x2, y2,
                    System.Globalization.CultureInfo.CurrentCulture.TextInfo.ListSeparator);
            }
            /// <summary>
			/// <see cref="DblExtent">DblExtent</see> Constructor
			/// </summary>
			/// <param name="ax">X coordinate of the first corner.</param>
			/// <param name="ay">Y coordinate of the first corner.</param>
			/// <param name="bx">X coordinate of the second corner.</param>
			/// <param name="by">Y coordinate of the second corner.</param>
			public DblExtent(double ax, double ay, double bx, double by)
            {
                // Corners are stored exactly as given and nothing orders them, so x1 may exceed
                // x2, y1 may exceed y2, and a zero-width or zero-height extent is accepted. Every
                // field must be assigned here, because a struct constructor must set all fields
                // before it returns.
                x1 = ax;
                y1 = ay;
                x2 = bx;
                y2 = by;
            }
        }

        /// <summary>
        /// A pair of object links: llink and vlink. These are the link in a
        /// design file to the <see cref="Element">Element</see> that
        /// is the subject and the its display header attribute table to which is relevant.
        /// </summary>
        /// <remarks>
        /// The viewing operations that are events in the <see cref="View">View</see>
        /// class take arrays of these object pairs as parameters. The ObjPair class is
        /// used in these arrays to specify the objects that are to be affected. Also,
        /// objects that are the subject of a <see cref="Hit">Hit</see> are expressed
        /// as ObjPair objects. Treat these as read-only object descriptors that specify
        /// object links.
        /// </remarks>
        [Serializable]
        public struct ObjPair
        {
            /// <summary>
            /// For internal use only - generally ignore. Used for batch handling.
            /// </summary>
            public int llink;
            /// <summary>
            /// For internal use only - generally ignore. Used for view maintenance.
            /// </summary>
            public int vlink;
            /// <summary>Implements ToString. Useful for MS-JScript.</summary>
            public override string ToString()
            {
                // Gives "(7,3)" for llink 7 and vlink 3 with a "," separator, and "(7;3)" in a
                // culture whose list separator is ";".
                return string.Format("({0}{2}{1})", llink, vlink,
                    System.Globalization.CultureInfo.CurrentCulture.TextInfo.ListSeparator);
            }
            /// <summary>
			/// <see cref="ObjPair">ObjPair</see> Constructor
			/// </summary>
			/// <param name="ll">The llink.</param>
			/// <param name="vl">The vlink.</param>
			public ObjPair(int ll, int vl)
            {
                // Both fields must be assigned before the struct constructor returns. The values
                // are stored unchecked, so zero or negative links are kept as given.
                llink = ll;
                vlink = vl;
            }
        }

        /// <summary>
        /// A triple of object links: llink, vlink and plink. These are the
        /// link in a design file to the
        /// <see cref="Element">Element</see> that is the subject, its display
        /// header attribute table to which is relevant, and the parent element that
        /// is associated with the subject element. The parent link occurs with
        /// multi-lines, line strings, and shapes, which are stored to the
        /// design file as complex chain elements with vertex elements. With these
        /// multi-element items, the subject of an identification operation is a vertex
        /// segment element, and the plink is the parent complex element chain.
        /// </summary>
        /// <remarks>
        /// The ModifyElement event in the <see cref="Design">Design</see> class
        /// takes an array of these triples as parameters. The PriTriple class is used
        /// in this array to specify the objects that are to be modified. Also, objects
        /// that are the subject of a Hit are expressed as PriTriple objects. Treat the
        /// class as a read-only object descriptor that specifies object links.
        /// </remarks>
        [Serializable]
        public struct PriTriple
        {
            /// <summary>
            /// For internal use only - generally ignore. Used for batch handling.
            /// </summary>
            public int llink;
            /// <summary>
            /// For internal use only - generally ignore. Used for view maintenance.
            /// </summary>
            public int vlink;
            /// <summary>
            /// The parent object that is associated with the subject (llink) object.
            /// In design files, only some types of elements are stored with this
            /// same mechanism. 3-point arcs, text node components, and twisted
            /// surfaces with thickness elements are stored with this mechanism,
            /// but their parent links are always zero, except for 3-point arcs
            /// which are occasionally referenced by their component class element.
            /// The elements which have a parent link are complex chains (which includes
            /// multi-lines, line strings, and shapes) and the complex chain vertex
            /// segment linestring components and curve segment arcs. The vertex
            /// element forms the body of the chain and is the link subject (llink),
            /// but not the parent. The parent is the complex chain header which
            /// occurs first in the design file and contains count, levels, weight,
            /// and other primary information about the chain. A plink is also directly
            /// referenced by some attributes, e.g. to a complex chain that contains
            /// linestring attributes.
            /// <seealso cref="Hit"/>
            /// </summary>
            public int plink;
            /// <summary>Implements ToString. Useful for MS-JScript.</summary>
            public override string ToString()
            {
                // The same separator, argument {3}, appears twice: between llink and vlink, and
                // between vlink and plink. With "," the values llink 7, vlink 3 and plink 0 give
                // "(7,3,0)".
                return string.Format("({0}{3}{1}{3}{2})", llink, vlink, plink,
                    System.Globalization.CultureInfo.CurrentCulture.TextInfo.ListSeparator);
            }
			
			/// <summary>
			/// <see cref="PriTriple">PriTriple</see> Constructor
			/// </summary>
			/// <param name="ll">The llink.</param>
			/// <param name="vl">The vlink.</param>
			/// <param name="pl">The plink.</param>
            public PriTriple(int ll, int vl, int pl)
            {
                // All three links, plink included, must be set before the constructor returns. A
                // zero plink is stored like any other value.
                llink = ll;
                vlink = vl;
                plink = pl;
            }
        }

        /// <summary>
        /// A conceptual co-ordinate axes triple. This triple of blocks defines a
        /// directed conceptual frame of axes for a three dimensional model. The triple
        /// is used by transform blocks to define the orientation and scale of active
        /// entities in the view region. This triple is not taken from the design file;
        /// it is calculated from the settings specified by the active model parameter
        /// in the categories of view, view group, or drawing. Some conceptual axes only
        /// have orientation settings - in this case the scaling factor is always set
        /// to 1.0 which is no scaling.
        /// </summary>
        [Serializable]
        public struct Axes
        {
            /// <summary>The origin point of the axes.</summary>
            public Vector origin;
            /// <summary>The X direction vector.</summary>
            public Vector xAxis;
            /// <summary>The Y direction vector.</summary>
            public Vector yAxis;
            /// <summary>The Z direction vector.</summary>
            public Vector zAxis;
            /// <summary>The scale factor for the axes.</summary>
            public double axesScale;
            /// <summary>The handedness for the axes.</summary>
            public AxesHand handedness;
            /// <summary>Useful for MS-JScript.</summary>
            public override string ToString()
            {
                // Only the three direction vectors are joined by the list separator, argument {6};
                // origin, scale and handedness are set off by single spaces. Each vector is
                // formatted by its own ToString, so the whole text depends on that format as well.
                // With "," the shape is "[origin x,y,z 1 handedness]".
                return string.Format("[{0} {1}{6}{2}{6}{3} {4} {5}]",
                    origin, xAxis, yAxis, zAxis, axesScale, handedness,
                    System.Globalization.CultureInfo.CurrentCulture.TextInfo.ListSeparator);
            }
            /// <summary>
			/// Constructor 
			/// </summary>
			/// <param name="originPoint">Origin point.</param>
			/// <param name="xDirection">X-direction.</param>
			/// <param name="yDirection">Y-direction.</param>
			/// <param name="zDirection">Z-direction.</param>
			/// <param name="scaling">Scale.</param>
			/// <param name="handness">Handedness.</param>
			public Axes(Vector originPoint, Vector xDirection, Vector yDirection,
                Vector zDirection, double scaling, AxesHand handness)
            {
                // Every field must be assigned before this struct constructor returns. The
                // direction vectors are stored as given, with no normalising and no check that
                // they are orthogonal or agree with the handedness.
                origin = originPoint;
                xAxis = xDirection;
                yAxis = yDirection;
                zAxis = zDirection;
                // The scale is stored unchecked, so a zero or negative value is kept as given.
                axesScale = scaling;
                handedness = handness;
            }
        }

        /// <summary>
        /// A hit is an MGDS picking device. It conveys information about a point of
        /// intersection of an identification vector with an element.
        /// </summary>
        /// <remarks>
        /// Hit structures are used to return identification test results.
        /// The Position field is the 3D location in space of the
        /// intersection. The Links field is an <see cref="PriTriple">PriTriple</see> struct that
        /// identifies the subject element. The Geometry field is a description of the kind
        /// of hit that has occurred and can be set to any of the
        /// <see cref="Dravarel.MGDS.HitGeometry">Dravarel.MGDS.HitGeometry</see> enumeration values.
        /// </remarks>
        [Serializable]
        public struct Hit
        {
            /// <summary>
            /// Hit's position. The location in space of the intersection.
            /// </summary>
            public Vector Position;
            /// <summary>
            /// Hit's geometry. The type of intersection on the line of position.
            /// </summary>
            public HitGeometry Geometry;
            /// <summary>
            /// Hit's triplet links. Subject and auxillary elements on the line of position.
            /// </summary>
            public PriTriple Links;
            /// <summary>
            /// Subobject element number. Some elements, e.g. Complex Chains can be
            /// decomposed into a number of constituent primitives. This is the identity
            /// of the primitive if one of these compound entities is struck.
            /// </summary>
            public int SubPrimitive;
            /// <summary>Useful for MS-JScript.</summary>
            public override String ToString()
            {
                // The list separator is argument {0} and the fields are {1} to {4}, so reordering
                // the arguments shifts every field. Unlike the other types, the result has no
                // enclosing brackets. Links adds its own parentheses and uses the same separator,
                // so with "," and links 7, 3, 0 the tail reads "...,(7,3,0),0". Splitting the
                // whole string on the separator alone therefore does not give back the four
                // fields.
                return string.Format("{1}{0}{2}{0}{3}{0}{4}",
                    System.Globalization.CultureInfo.CurrentCulture.TextInfo.ListSeparator,
                    Position, Geometry, Links, SubPrimitive);
            }
        }
    }
}
