namespace Dravarel.Adk;


/// <summary>
///     Describes the "bounding box" of an object.
/// </summary>
public struct Extent : System.IEquatable<Extent>
{
    /// <summary>
    /// Together with m_eaningful these describe the box. When m_eaningful is false the corners mean
    /// nothing and the extent is the empty box that default(Extent) gives.
    /// </summary>
    private Point m_lo;
    private Point m_hi;
    /// <summary>
    /// A false value marks the default, empty extent; initialize turns it into an inverted box so
    /// that min and max updates work.
    /// </summary>
    private bool m_eaningful;

    /// <summary>
    ///     Defines an extent from two given points.
    /// </summary>
    /// <param name="corner1">
    ///     One corner of an axis-parallel box.
    /// </param>
    /// <param name="corner2">
    ///     The opposite corner of the same box.
    /// </param>
    public Extent(Point corner1, Point corner2)
    {
        // A box built from two corners is always meaningful, even when the corners coincide and it
        // has zero size.
        m_eaningful = true;
        m_lo = new Point();
        m_hi = new Point();

        // Each axis is sorted on its own, so (3,0,5) and (1,4,2) give lo (1,0,2) and hi (3,4,5).
        if (corner1.X < corner2.X)
        {
            m_lo.X = corner1.X;
            m_hi.X = corner2.X;
        }
        else
        {
            m_lo.X = corner2.X;
            m_hi.X = corner1.X;
        }

        if (corner1.Y < corner2.Y)
        {
            m_lo.Y = corner1.Y;
            m_hi.Y = corner2.Y;
        }
        else
        {
            m_lo.Y = corner2.Y;
            m_hi.Y = corner1.Y;
        }

        if (corner1.Z < corner2.Z)
        {
            m_lo.Z = corner1.Z;
            m_hi.Z = corner2.Z;
        }
        else
        {
            m_lo.Z = corner2.Z;
            m_hi.Z = corner1.Z;
        }
    }

    /// <summary>
    ///     Indicates whether the extent is degenerate.
    /// </summary>
    /// <value>
    ///     True if this extent is degenerate, false if not.
    /// </value>
    public bool IsDegenerate => !m_eaningful || m_lo.X > m_hi.X || m_lo.Y > m_hi.Y || m_lo.Z > m_hi.Z;

    /// <summary>
    ///     The lower corner of the extent.
    /// </summary>
    /// <value>
    ///     If the extent is degenerate, the three double-precision
    ///     triplet is IEEE floating-point not-a-number.  Otherwise,
    ///     the lower corner.
    /// </value>
    public Point Lo => tidyCorner(m_lo);

    /// <summary>
    ///     The high corner of the extent.
    /// </summary>
    /// <value>
    ///     If the extent is degenerate, the three double-precision
    ///     triplet is IEEE floating-point not-a-number.  Otherwise,
    ///     the high corner.
    /// </value>
    public Point Hi => tidyCorner(m_hi);

    /// <summary>
    ///     The corners of the extent as an array indexed 0-7.
    /// </summary>
    /// <value>
    ///     If the extent is degenerate, the three double-precision
    ///     triplet is IEEE floating-point not-a-number.  Otherwise,
    ///     the corner.
    /// </value>
    public Point this[int i] => GetCorner(i);

    /// <summary>
    ///     Used internally to map values into a hash table.
    /// </summary>
    /// <returns>
    ///     A suggested location within the hash table.
    /// </returns>
    public override int GetHashCode()
    {
        // initialize runs on a copy, so a default extent hashes like an explicitly inverted empty
        // box and equal extents hash alike.
        initialize();
        // XOR of the two corners' hashes; a box and its mirror with lo and hi swapped hash the
        // same.
        return m_lo.GetHashCode() ^ m_hi.GetHashCode();
    }

    /// <summary>
    ///     The equals operator.
    /// </summary>
    public static bool operator ==(Extent left, Extent right)
    {
        // Both sides are normalized first, so two default extents compare equal and also equal an
        // inverted box made by intersection.
        left.initialize();
        right.initialize();
        return left.m_lo == right.m_lo && left.m_hi == right.m_hi;
    }

    /// <summary>
    ///     The not-equals operator.
    /// </summary>
    public static bool operator !=(Extent left, Extent right)
    {
        return !(left == right);
    }

    /// <summary>
    ///     IEquatable equals operator.
    /// </summary>
    public bool Equals(Extent other)
    {
        return this == other;
    }

    /// <summary>
    ///     Object equals operator.
    /// </summary>
    public override bool Equals(object obj)
    {
        // Only a boxed Extent can be equal; any other type or null gives false.
        return obj is Extent && this == (Extent)obj;
    }

    /// <summary>
    ///     Implement ToString method to return extent object as a readable string.
    /// </summary>
    /// <returns>
    ///     A String describing the extent.
    /// </returns>
    public override string ToString()
    {
        // The normalization is done before the degenerate test; a default extent prints as
        // "Degenerate".
        initialize();
        return IsDegenerate
            ? "Degenerate"
            : "{" + m_lo + System.Globalization.CultureInfo.CurrentCulture.TextInfo.ListSeparator + m_hi + "}";
    }

    /// <summary>
    ///     Adds a point to an extent, extending its bounds
    ///     accordingly.
    /// </summary>
    /// <returns>
    ///     The result of the addition.
    /// </returns>
    /// <param name="a">
    ///     Extent to be added to.
    /// </param>
    /// <param name="b">
    ///     Point to be added.
    /// </param>
    public static Extent operator +(Extent a, Point b)
    {
        // On an empty extent the first point becomes both corners, because lo starts at MaxValue
        // and hi at MinValue.
        a.initialize();
        // Each bound moves on its own; adding (5,1,1) to a box from (0,0,0) to (2,2,2) moves only
        // hi.X, to 5.
        if (b.X < a.m_lo.X)
        {
            a.m_lo.X = b.X;
        }

        if (b.X > a.m_hi.X)
        {
            a.m_hi.X = b.X;
        }

        if (b.Y < a.m_lo.Y)
        {
            a.m_lo.Y = b.Y;
        }

        if (b.Y > a.m_hi.Y)
        {
            a.m_hi.Y = b.Y;
        }

        if (b.Z < a.m_lo.Z)
        {
            a.m_lo.Z = b.Z;
        }

        if (b.Z > a.m_hi.Z)
        {
            a.m_hi.Z = b.Z;
        }

        // a is a copy of the caller's value, so the left operand is left unchanged.
        return a;
    }

    /// <summary>
    ///     Forms the bounding box over two given boxes.
    /// </summary>
    /// <returns>
    ///     The result.
    /// </returns>
    /// <param name="a">
    ///     First box.
    /// </param>
    /// <param name="b">
    ///     Second box.
    /// </param>
    public static Extent operator |(Extent a, Extent b)
    {
        // An empty side normalizes to the inverted box, which never wins a min or max test, so
        // Nothing() | b equals b.
        a.initialize();
        b.initialize();
        if (b.m_lo.X < a.m_lo.X)
        {
            a.m_lo.X = b.m_lo.X;
        }

        if (b.m_hi.X > a.m_hi.X)
        {
            a.m_hi.X = b.m_hi.X;
        }

        if (b.m_lo.Y < a.m_lo.Y)
        {
            a.m_lo.Y = b.m_lo.Y;
        }

        if (b.m_hi.Y > a.m_hi.Y)
        {
            a.m_hi.Y = b.m_hi.Y;
        }

        if (b.m_lo.Z < a.m_lo.Z)
        {
            a.m_lo.Z = b.m_lo.Z;
        }

        if (b.m_hi.Z > a.m_hi.Z)
        {
            a.m_hi.Z = b.m_hi.Z;
        }

        return a;
    }

    /// <summary>
    ///     Finds the common portion of two given boxes.
    /// </summary>
    /// <returns>
    ///     The result.
    /// </returns>
    /// <param name="a">
    ///     First box.
    /// </param>
    /// <param name="b">
    ///     Second box.
    /// </param>
    public static Extent operator &(Extent a, Extent b)
    {
        // Intersection takes the larger lo and smaller hi on each axis; boxes that do not meet end
        // up with lo > hi on some axis.
        a.initialize();
        b.initialize();
        if (b.m_lo.X > a.m_lo.X)
        {
            a.m_lo.X = b.m_lo.X;
        }

        if (b.m_hi.X < a.m_hi.X)
        {
            a.m_hi.X = b.m_hi.X;
        }

        if (b.m_lo.Y > a.m_lo.Y)
        {
            a.m_lo.Y = b.m_lo.Y;
        }

        if (b.m_hi.Y < a.m_hi.Y)
        {
            a.m_hi.Y = b.m_hi.Y;
        }

        if (b.m_lo.Z > a.m_lo.Z)
        {
            a.m_lo.Z = b.m_lo.Z;
        }

        if (b.m_hi.Z < a.m_hi.Z)
        {
            a.m_hi.Z = b.m_hi.Z;
        }

        // Any inverted result collapses to the default empty extent, so every empty intersection
        // compares equal to Nothing().
        return a.IsDegenerate ? new Extent() : a;
    }

    /// <summary>
    ///     Finds whether or not one box envelopes another.
    /// </summary>
    /// <param name="a">
    ///     Containing box.
    /// </param>
    /// <param name="b">
    ///     Contained box.
    /// </param>
    /// <returns>
    ///     True if first box envelopes second box; false if not.
    /// </returns>
    public static bool operator >(Extent a, Extent b)
    {
        a.initialize();
        b.initialize();
        // Containment here is strict on all six faces; a box that shares any face with b is not
        // greater than b.
        return a.m_lo.X < b.m_lo.X && a.m_lo.Y < b.m_lo.Y && a.m_lo.Z < b.m_lo.Z && a.m_hi.X > b.m_hi.X &&
               a.m_hi.Y > b.m_hi.Y && a.m_hi.Z > b.m_hi.Z;
    }

    /// <summary>
    ///     Finds whether or not one box envelopes another.
    /// </summary>
    /// <param name="a">
    ///     Containing box.
    /// </param>
    /// <param name="b">
    ///     Contained box.
    /// </param>
    /// <returns>
    ///     True if first box envelopes or equals second box; false if
    ///     not.
    /// </returns>
    public static bool operator >=(Extent a, Extent b)
    {
        a.initialize();
        b.initialize();
        // Non-strict containment; every box is >= itself.
        return a.m_lo.X <= b.m_lo.X && a.m_lo.Y <= b.m_lo.Y && a.m_lo.Z <= b.m_lo.Z && a.m_hi.X >= b.m_hi.X &&
               a.m_hi.Y >= b.m_hi.Y && a.m_hi.Z >= b.m_hi.Z;
    }

    /// <summary>
    ///     Finds whether or not one box is enveloped by another.
    /// </summary>
    /// <param name="a">
    ///     Contained box.
    /// </param>
    /// <param name="b">
    ///     Containing box.
    /// </param>
    /// <returns>
    ///     True if first box is enveloped by second box; false if
    ///     not.
    /// </returns>
    public static bool operator <(Extent a, Extent b)
    {
        a.initialize();
        b.initialize();
        // Mirrors operator > with the roles swapped: true only when b strictly surrounds a on
        // every face.
        return a.m_lo.X > b.m_lo.X && a.m_lo.Y > b.m_lo.Y && a.m_lo.Z > b.m_lo.Z && a.m_hi.X < b.m_hi.X &&
               a.m_hi.Y < b.m_hi.Y && a.m_hi.Z < b.m_hi.Z;
    }

    /// <summary>
    ///     Finds whether or not one box is enveloped by another.
    /// </summary>
    /// <param name="a">
    ///     Contained box.
    /// </param>
    /// <param name="b">
    ///     Containing box.
    /// </param>
    /// <returns>
    ///     True if first box is enveloped by or equals second box;
    ///     false if not.
    /// </returns>
    public static bool operator <=(Extent a, Extent b)
    {
        a.initialize();
        b.initialize();
        return a.m_lo.X >= b.m_lo.X && a.m_lo.Y >= b.m_lo.Y && a.m_lo.Z >= b.m_lo.Z && a.m_hi.X <= b.m_hi.X &&
               a.m_hi.Y <= b.m_hi.Y && a.m_hi.Z <= b.m_hi.Z;
    }

    /// <summary>
    ///     Returns the empty box, the identity of the bounding box
    ///     operator.
    /// </summary>
    /// <returns>
    ///     An empty extent.
    /// </returns>
    public static Extent Nothing()
    {
        // The default struct is the empty box, the identity for | and +.
        return new Extent();
    }

    /// <summary>
    ///     Returns the largest possible extent.
    /// </summary>
    /// <returns>
    ///     The largest possible extent.
    /// </returns>
    public static Extent Everything()
    {
        // The box spans the full double range, so it contains every finite point and a |
        // Everything() is Everything().
        return new Extent
        {
            m_lo = new Point(double.MinValue, double.MinValue, double.MinValue),
            m_hi = new Point(double.MaxValue, double.MaxValue, double.MaxValue),
            m_eaningful = true
        };
    }

    /// <summary>
    ///     Checks to see if a point is within bounds of extent.
    /// </summary>
    /// <param name="p">
    ///     Point to be checked.
    /// </param>
    /// <returns>
    ///     True if the point lies within or on the surface of the
    ///     box; false if not.
    /// </returns>
    public bool Contains(Point p)
    {
        // On an empty extent the inverted bounds make every test false, so no point is contained.
        initialize();
        return m_lo.X <= p.X && p.X <= m_hi.X &&
               m_lo.Y <= p.Y && p.Y <= m_hi.Y &&
               m_lo.Z <= p.Z && p.Z <= m_hi.Z;
    }

    /// <summary>
    ///     Indicates whether the extents overlap.
    /// </summary>
    /// <param name="e">
    ///     One of the extents to test.
    /// </param>
    /// <returns>
    ///     True if the extents overlap, false if not.
    /// </returns>
    public bool Overlaps(Extent e)
    {
        initialize();
        // Boxes that only touch on a face still overlap, because & keeps lo == hi as a
        // non-degenerate box.
        return !(this & e).IsDegenerate;
    }

    /// <summary>
    ///     Extends an extent to include a given point.
    /// </summary>
    public Extent Add(Point p)
    {
        initialize();
        return this + p;
    }

    /// <summary>
    ///     Gets the corners of an extent as an array.
    /// </summary>
    /// <param name="i">
    ///     Index of corner in the range 0-7.
    /// </param>
    /// <returns>
    ///     The corner.
    /// </returns>
    public Point GetCorner(int i)
    {
        // Bit 0 picks X, bit 1 picks Y and bit 2 picks Z from hi, so i = 5 gives (hi.X, lo.Y,
        // hi.Z). Only the low three bits are used, so 8 maps to corner 0.
        return tidyCorner(new Point((i & 1) == 0 ? m_lo.X : m_hi.X, (i & 2) == 0 ? m_lo.Y : m_hi.Y,
            (i & 4) == 0 ? m_lo.Z : m_hi.Z));
    }

    /// <summary>
    ///     initialize
    /// </summary>
    private void initialize()
    {
        // Only a default, never-set extent is changed, into an inverted box; other extents are
        // left as they are.
        if (m_eaningful == false)
        {
            m_lo = new Point(double.MaxValue, double.MaxValue, double.MaxValue);
            m_hi = new Point(double.MinValue, double.MinValue, double.MinValue);
            m_eaningful = true;
        }
    }

    /// <summary>
    ///     tidyCorner
    /// </summary>
    /// <param name="p"></param>
    /// <returns></returns>
    Point tidyCorner(Point p)
    {
        // Any degenerate extent, including the default one, reports its corners as all NaN instead
        // of its stored values.
        return IsDegenerate ? new Point(double.NaN, double.NaN, double.NaN) : p;
    }
}
