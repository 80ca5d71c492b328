using System;

namespace Dravarel.Adk {
   /// <summary>
   /// Represents the position and orientation of a drawing with respect to a printout.
   /// <para>
   /// The units of the scale from <see cref="Adk.Window.Scale"/> is the size in millimetres of 
   /// an LCU (logical coordinate unit) after transformation on standard 35mm film.</para>
   /// </summary>
   public class Transformation : IEquatable<Transformation> {
      /// <summary>
      /// This holds a 3x3 matrix used with row vectors, so a point p maps to p·M. It is assumed
      /// orthonormal: Inverse is just the transpose, and Determinant reports only a sign.
      /// </summary>
      private struct OrthoMatrix {
         public double m_00, m_01, m_02;
         public double m_10, m_11, m_12;
         public double m_20, m_21, m_22;

         public static OrthoMatrix Rows(Vector a, Vector b, Vector c) {
            OrthoMatrix result;
            result.m_00 = a.X; result.m_01 = a.Y; result.m_02 = a.Z;
            result.m_10 = b.X; result.m_11 = b.Y; result.m_12 = b.Z;
            result.m_20 = c.X; result.m_21 = c.Y; result.m_22 = c.Z;
            return result;
         }
         public static OrthoMatrix Cols(Vector a, Vector b, Vector c) {
            OrthoMatrix result;
            result.m_00 = a.X; result.m_01 = b.X; result.m_02 = c.X;
            result.m_10 = a.Y; result.m_11 = b.Y; result.m_12 = c.Y;
            result.m_20 = a.Z; result.m_21 = b.Z; result.m_22 = c.Z;
            return result;
         }
         /// <summary>
         /// This computes l·M scaled by s. It is the forward direction for vectors.
         /// </summary>
         public Vector Mul(Vector l, double s) {
            return new Vector((l.X * m_00 + l.Y * m_10 + l.Z * m_20) * s,
                               (l.X * m_01 + l.Y * m_11 + l.Z * m_21) * s,
                               (l.X * m_02 + l.Y * m_12 + l.Z * m_22) * s);
         }
         /// <summary>
         /// This computes l·Mᵀ divided by s. For an orthonormal M that undoes Mul, e.g.
         /// Mul((1,0,0),2) then Div(…,2) returns (1,0,0).
         /// </summary>
         public Vector Div(Vector l, double s) {
            return new Vector((l.X * m_00 + l.Y * m_01 + l.Z * m_02) / s,
                               (l.X * m_10 + l.Y * m_11 + l.Z * m_12) / s,
                               (l.X * m_20 + l.Y * m_21 + l.Z * m_22) / s);
         }
         public Point Mul(Point l, double s) {
            return new Point((l.X * m_00 + l.Y * m_10 + l.Z * m_20) * s,
                              (l.X * m_01 + l.Y * m_11 + l.Z * m_21) * s,
                              (l.X * m_02 + l.Y * m_12 + l.Z * m_22) * s);
         }
         /// <summary>
         /// A Point version is needed because points and vectors are different types. Translation
         /// is applied outside, never here.
         /// </summary>
         public Point Div(Point l, double s) {
            return new Point((l.X * m_00 + l.Y * m_01 + l.Z * m_02) / s,
                              (l.X * m_10 + l.Y * m_11 + l.Z * m_12) / s,
                              (l.X * m_20 + l.Y * m_21 + l.Z * m_22) / s);
         }
         /// <summary>
         /// This is the ordinary product l·r, so with row vectors l is applied first.
         /// </summary>
         public static OrthoMatrix operator *(OrthoMatrix l, OrthoMatrix r) {
            OrthoMatrix result;
            result.m_00 = l.m_00 * r.m_00 + l.m_01 * r.m_10 + l.m_02 * r.m_20;
            result.m_01 = l.m_00 * r.m_01 + l.m_01 * r.m_11 + l.m_02 * r.m_21;
            result.m_02 = l.m_00 * r.m_02 + l.m_01 * r.m_12 + l.m_02 * r.m_22;
            result.m_10 = l.m_10 * r.m_00 + l.m_11 * r.m_10 + l.m_12 * r.m_20;
            result.m_11 = l.m_10 * r.m_01 + l.m_11 * r.m_11 + l.m_12 * r.m_21;
            result.m_12 = l.m_10 * r.m_02 + l.m_11 * r.m_12 + l.m_12 * r.m_22;
            result.m_20 = l.m_20 * r.m_00 + l.m_21 * r.m_10 + l.m_22 * r.m_20;
            result.m_21 = l.m_20 * r.m_01 + l.m_21 * r.m_11 + l.m_22 * r.m_21;
            result.m_22 = l.m_20 * r.m_02 + l.m_21 * r.m_12 + l.m_22 * r.m_22;
            return result;
         }
         /// <summary>
         /// This is l·rᵀ, meaning l followed by the inverse of r, valid only while r stays
         /// orthonormal.
         /// </summary>
         public static OrthoMatrix operator /(OrthoMatrix l, OrthoMatrix r) {
            OrthoMatrix result;
            result.m_00 = l.m_00 * r.m_00 + l.m_01 * r.m_01 + l.m_02 * r.m_02;
            result.m_01 = l.m_00 * r.m_10 + l.m_01 * r.m_11 + l.m_02 * r.m_12;
            result.m_02 = l.m_00 * r.m_20 + l.m_01 * r.m_21 + l.m_02 * r.m_22;
            result.m_10 = l.m_10 * r.m_00 + l.m_11 * r.m_01 + l.m_12 * r.m_02;
            result.m_11 = l.m_10 * r.m_10 + l.m_11 * r.m_11 + l.m_12 * r.m_12;
            result.m_12 = l.m_10 * r.m_20 + l.m_11 * r.m_21 + l.m_12 * r.m_22;
            result.m_20 = l.m_20 * r.m_00 + l.m_21 * r.m_01 + l.m_22 * r.m_02;
            result.m_21 = l.m_20 * r.m_10 + l.m_21 * r.m_11 + l.m_22 * r.m_12;
            result.m_22 = l.m_20 * r.m_20 + l.m_21 * r.m_21 + l.m_22 * r.m_22;
            return result;
         }
         /// <summary>
         /// The transpose equals the inverse only for orthonormal matrices. Any scale must stay in
         /// m_s, never in the matrix.
         /// </summary>
         public OrthoMatrix Inverse {
            get {
               OrthoMatrix result;
               result.m_00 = m_00; result.m_01 = m_10; result.m_02 = m_20;
               result.m_10 = m_01; result.m_11 = m_11; result.m_12 = m_21;
               result.m_20 = m_02; result.m_21 = m_12; result.m_22 = m_22;
               return result;
            }
         }
         public double Determinant {
            get {
               double det = m_00 * (m_11 * m_22 - m_12 * m_21) + m_01 * (m_12 * m_20 - m_10 * m_22) + m_02 * (m_10 * m_21 - m_11 * m_20);
               // This returns only ±1 and never the true determinant. Zero also maps to +1.
               return det < 0 ? -1 : 1;
            }
         }
      }

      /// <summary>
      /// The mapping is p' = (p·m_m)·m_s + m_c. The matrix holds rotation and mirroring, m_s a
      /// uniform scale, and m_c the translation.
      /// </summary>
      private OrthoMatrix m_m;
      private double m_s;
      private Vector m_c;

      /// <summary>
      /// Gets a hash code for this object that has a good distribution.
      /// </summary>
      public override int GetHashCode() {
         // collectively exhaustive, therefore a good hash
         return m_c.GetHashCode() ^ m_s.GetHashCode()
             ^ m_m.m_00.GetHashCode() ^ m_m.m_01.GetHashCode() ^ m_m.m_02.GetHashCode()
             ^ m_m.m_10.GetHashCode() ^ m_m.m_11.GetHashCode() ^ m_m.m_12.GetHashCode()
             ^ m_m.m_20.GetHashCode() ^ m_m.m_21.GetHashCode() ^ m_m.m_22.GetHashCode();
      }

      /// <summary>
      /// Indicates whether the current <see cref="Transformation"/> is equal to another.
      /// </summary>
      public virtual bool Equals(Transformation other) {
         // The GetType check means a subclass instance is never equal to a base Transformation
         // with the same fields. Doubles are compared exactly, with no tolerance.
         return (object)other != null
             && GetType() == other.GetType()
             && m_c == other.m_c
             && m_s == other.m_s
             && m_m.m_00 == other.m_m.m_00 && m_m.m_01 == other.m_m.m_01 && m_m.m_02 == other.m_m.m_02
             && m_m.m_10 == other.m_m.m_10 && m_m.m_11 == other.m_m.m_11 && m_m.m_12 == other.m_m.m_12
             && m_m.m_20 == other.m_m.m_20 && m_m.m_21 == other.m_m.m_21 && m_m.m_22 == other.m_m.m_22;
      }
      /// <summary>
      /// Determines if the specified object is equal to the current <see cref="Transformation"/>
      /// </summary>
      /// <param name="obj">The object to be compared.</param>
      /// <returns>
      /// <see langword="true"/> if the two arguments refer to the same object, or reference
      /// different but equivalent objects.<para/>
      /// <see langword="false"/> if one argument is <see langword="null"/>, or differ in some
      /// significant way.
      /// </returns>
      public override bool Equals(object obj) {
         return this.Equals(obj as Transformation);
      }
      /// <summary>
      /// Determines if two objects are "equal".
      /// </summary>
      /// <param name="left">An object to compare.</param>
      /// <param name="right">An object to compare.</param>
      /// <returns>
      /// <see langword="true"/> if the two arguments refer to the same object, or reference
      /// different but equivalent objects.<para/>
      /// <see langword="false"/> if one argument is <see langword="null"/>, or differ in some
      /// significant way.
      /// </returns>
      public static bool operator ==(Transformation left, Transformation right) {
         // The casts to object avoid recursing into this operator.
         return ((object)left == null) ? (object)right == null : left.Equals(right);
      }
      /// <summary>
      /// Determines if two objects are not "equal", that is opposite of <see cref="operator =="/>.
      /// </summary>
      /// <param name="left">An object to compare.</param>
      /// <param name="right">An object to compare.</param>
      /// <returns>
      /// <see langword="false"/> if the two arguments refer to the same object, or reference
      /// equivalent objects.<para/>
      /// <see langword="true"/> if one argument is <see langword="null"/>, or if they are
      /// both not <see langword="null"/> and differ in some significant way
      /// </returns>
      public static bool operator !=(Transformation left, Transformation right) {
         return !(left == right);
      }

      /// <summary>Creates a new transformation object.</summary>
      public Transformation() {
         // This is the identity: unit diagonal, scale 1, and zero translation from default
         // initialisation.
         m_m.m_00 = 1.0;
         m_m.m_11 = 1.0;
         m_m.m_22 = 1.0;
         m_s = 1.0;
      }

      /// <summary>
      /// Compute the transformation between two coordinate systems.
      /// </summary>
      /// <param name="to">The <see cref="Axes"/> representing the destination.</param>
      /// <param name="from">The <see cref="Axes"/> representing the source.</param>
      /// <remarks>
      /// A transformation that transforms coordinates in the system
      /// <paramref name="from"/> to coordinates in the system <paramref name="to"/>.
      /// <para/>The origin of <paramref name="from"/> is converted to its origin as represented
      /// by <paramref name="to"/>.<para/>
      /// The orthogonal basis vectors (axes) of <paramref name="from"/> are rotated to
      /// the orthogonal basis vectors of <paramref name="to"/>.<para/>
      /// The length of linear distances(LCUs) in <paramref name="from"/> are transformed into
      /// the linear distances (LCUs) in <paramref name="to"/>.
      /// </remarks>
      public Transformation(Axes to, Axes from) {
         // Cols(from) maps source coordinates onto world axes and Rows(to) maps world onto
         // destination axes. Their product goes directly from source to destination.
         m_m = OrthoMatrix.Cols(from.XAxis, from.YAxis, from.ZAxis)
             * OrthoMatrix.Rows(to.XAxis, to.YAxis, to.ZAxis);
         // Example: from.Scale 2 and to.Scale 1 give m_s 2, so a source distance of 3 becomes 6.
         m_s = from.Scale / to.Scale;
         // The translation is chosen so that from.Origin lands on to.Origin.
         m_c = to.Origin - m_m.Mul(from.Origin, m_s);
      }

      /// <summary>
      /// Gets the inverse of this transformation.
      /// </summary>
      /// <remarks>
      /// <para>The <see cref="Inverse"/> transforms coordinates in its destination
      /// coordinate system into this transformation's source coordinate system.</para>
      /// <para>
      /// Therefore, these are the ideal cancelling pairs:
      /// <list type="bullet">
      /// <item><c>a.Transform(a.Inverse.Transform(v))</c></item>
      /// <item><c>a.Inverse.Transform(a.Transform(v))</c></item>
      /// </list>
      /// </para>
      /// </remarks>
      public Transformation Inverse {
         get {
            // In this initializer the unqualified m_m, m_s and m_c on the right read this object's
            // fields. So the new translation is -(m_c·m_mᵀ)/m_s, and the new scale is 1/m_s.
            return new Transformation {
               m_m = m_m.Inverse,
               m_s = 1.0 / m_s,
               m_c = -m_m.Div(m_c, m_s)
            };
         }
      }

      /// <summary>Calculate whether a transformation mirrors</summary>
      /// <remarks>
      /// If the transformation includes a mirror component, this function returns -1; otherwise,
      /// it will return +1.
      /// </remarks>
      public double Mirroredness { get { return m_m.Determinant; } }

      /// <summary>Transforms a <see cref="Point"/> through this transformation.</summary>
      /// <param name="point">The original point.</param>
      /// <param name="transformation">From where to transform.</param>
      /// <returns>The point transformed.</returns>
      /// <remarks>
      /// <para><c>p.Transform(t)</c> is equivalent to <c>p * t</c>.</para>
      /// <para>The orthogonality and equal spacing of basis vectors are preserved by the
      /// transformation.</para>
      /// </remarks>
      public static Point operator *(Point point, Transformation transformation) {
         return transformation.Transform(point);
      }
      /// <summary>Transform the given point from this transformation's source to its destination.</summary>
      /// <param name="point">The point in the source co-ordinate system.</param>
      /// <returns>The point in the transformation's destination co-ordinate system.</returns>
      public Point Transform(Point point) {
         // The scale and rotation are applied before translation. Swapping the order would scale
         // the offset too.
         return m_m.Mul(point, m_s) + m_c;
      }
      /// <summary>Transforms a <see cref="Point"/> from destination to the source of a <see cref="Transformation"/>.</summary>
      /// <param name="point">The original point.</param>
      /// <param name="transformation">From where to transform.</param>
      /// <returns>The point transformed.</returns>
      /// <remarks>
      /// <para>
      /// <c>p.InverseTransform(t)</c> is equivalent to
      /// <c>p / t</c>.
      /// </para>
      /// <para>
      /// The orthogonality and equal spacing of basis vectors are preserved by the
      /// transformation.
      /// </para>
      /// </remarks>
      public static Point operator /(Point point, Transformation transformation) {
         return transformation.InverseTransform(point);
      }
      /// <summary>Transforms a <see cref="Point"/> from the destination coordinates to the source coordinates.</summary>
      /// <param name="point">The original point.</param>
      /// <returns>The point transformed.</returns>
      public Point InverseTransform(Point point) {
         // This undoes Transform by removing the translation first, then rotating back and
         // dividing by scale.
         return m_m.Div(point - m_c, m_s);
      }

      /// <summary>
      /// Transforms a <see cref="Vector"/> from the source coordinates TO
      /// the destination coordinates.
      /// </summary>
      /// <param name="vector">The original vector.</param>
      /// <param name="transformation">From where to transform.</param>
      /// <returns>The vector transformed.</returns>
      /// <remarks>
      /// <para><c>v.Transform(t)</c> is equivalent to <c>v * t</c>.</para>
      /// <para>The orthogonality and equal spacing of basis vectors are preserved by the
      /// transformation.</para>
      /// </remarks>
      public static Vector operator *(Vector vector, Transformation transformation) {
         return transformation.Transform(vector);
      }
      /// <summary>
      /// Transforms a <see cref="Vector"/> from the source coordinates TO
      /// the destination coordinates.
      /// </summary>
      /// <param name="vector">The original vector.</param>
      /// <returns>The vector transformed.</returns>
      /// <remarks>
      /// <para>The orthogonality and equal spacing of basis vectors are preserved by the
      /// transformation.</para>
      /// </remarks>
      public Vector Transform(Vector vector) {
         // Vectors ignore m_c, because a direction or offset has no position.
         return m_m.Mul(vector, m_s);
      }
      /// <summary>
      /// Transforms a <see cref="Vector"/> from the destination coordinates
      /// BACK to the source coordinates.
      /// </summary>
      /// <param name="vector">The original vector.</param>
      /// <param name="transformation">From where to transform.</param>
      /// <returns>The vector transformed.</returns>
      /// <remarks>
      /// <para><c>v.InverseTransform(t)</c> is equivalent to <c>v / t</c>.</para>
      /// <para>The orthogonality and equal spacing of basis vectors are preserved by the
      /// transformation.</para>
      /// </remarks>
      public static Vector operator /(Vector vector, Transformation transformation) {
         return transformation.InverseTransform(vector);
      }
      /// <summary>
      /// Transforms a <see cref="Vector"/> from the destination coordinates
      /// BACK to the source coordinates.
      /// </summary>
      /// <param name="vector">The original vector.</param>
      /// <returns>The vector transformed.</returns>
      /// <remarks>
      /// <para>The orthogonality and equal spacing of basis vectors are preserved by the
      /// transformation.</para>
      /// </remarks>
      public Vector InverseTransform(Vector vector) {
         // This is the inverse for vectors only and never touches the translation.
         return m_m.Div(vector, m_s);
      }

      /// <summary>Transforms a distance through a <see cref="Transformation"/>.</summary>
      /// <param name="distance">The original distance</param>
      /// <param name="transformation">From where to transform.</param>
      /// <returns>The distance transformed.</returns>
      /// <remarks>
      /// <para>The distance measured in linear coordinate units (LCUs) because the scale is
      /// uniform.</para>
      /// </remarks>
      public static double operator *(double distance, Transformation transformation) {
         return transformation.Transform(distance);
      }
      /// <summary>Transforms a distance from the source to the destination.</summary>
      /// <param name="distance">The original distance in the source coordinate system.</param>
      /// <returns>The distance transformed into the destination coordinate system.</returns>
      /// <remarks>
      /// <para>The distance measured in linear coordinate units (LCUs) because the scale is
      /// uniform.</para>
      /// </remarks>
      public double Transform(double distance) {
         // Only the uniform scale affects distances. Rotation and mirroring leave length
         // unchanged.
         return distance * m_s;
      }
      /// <summary>Transforms a distance from the destination space BACK to the source space.</summary>
      /// <param name="distance">The original distance.</param>
      /// <param name="transformation">From where to transform.</param>
      /// <returns>The distance transformed.</returns>
      /// <remarks>
      /// <para>The distance measured in linear coordinate units (LCUs) because the scale is
      /// uniform.</para>
      /// </remarks>
      public static double operator /(double distance, Transformation transformation) {
         return transformation.InverseTransform(distance);
      }
      /// <summary>Transforms a distance from the destination space BACK to the source space.</summary>
      /// <param name="distance">The original distance.</param>
      /// <returns>The distance transformed.</returns>
      /// <remarks>
      /// <para>The distance measured in linear coordinate units (LCUs)because the scale is
      /// uniform.</para>
      /// </remarks>
      public double InverseTransform(double distance) {
         // This divides by scale. A zero scale, which arises when from.Scale is 0, yields infinity
         // or NaN.
         return distance / m_s;
      }

      /// <summary>
      /// Coalesces two <see cref="Transformation"/> objects into one.
      /// </summary>
      /// <param name="first">The transformation to perform first.</param>
      /// <param name="second">The transformation to perform second.</param>
      /// <returns>The composite transformation.</returns>
      /// <remarks>
      /// <para>When the result is used to transform a <see cref="Point"/> p, the effect is
      /// the same as <c>(p*first)*second).</c></para>
      /// <para>When the result is used to transform a <see cref="Vector"/> v, the effect is
      /// the same as <c>(v*first)*second).</c></para>
      /// </remarks>
      public static Transformation operator *(Transformation first, Transformation second) {
         return first.Multiply(second);
      }
      /// <summary>Coalesces two <see cref="Transformation"/> objects into one.</summary>
      /// <param name="second">The transformation to perform second.</param>
      /// <returns>The composite transformation.</returns>
      /// <remarks>
      /// <para>When the result is used to transform a <see cref="Point"/> p, the effect is
      /// the same as <c>(p*first)*second).</c></para>
      /// <para>When the result is used to transform a <see cref="Vector"/> v, the effect is
      /// the same as <c>(v*first)*second).</c></para>
      /// </remarks>
      public Transformation Multiply(Transformation second) {
         // This applies this transformation first and second after it. The translation is this.m_c
         // carried through second's matrix and scale, plus second.m_c.
         return new Transformation {
            m_m = this.m_m * second.m_m,
            m_s = this.m_s * second.m_s,
            m_c = second.m_m.Mul(this.m_c, second.m_s) + second.m_c
         };
      }
      /// <summary>
      /// Cancels a <see cref="Transformation"/> 'second' from another 'first'.
      /// </summary>
      /// <param name="first">The transformation to perform first.</param>
      /// <param name="second">The transformation to perform second.</param>
      /// <returns>The remaining transformation.</returns>
      /// <remarks>
      /// <para>The mathematically ideal 'proof' of the pudding is:</para>
      /// <example>(a / b).Multiply(b) = a</example>
      /// </remarks>
      public static Transformation operator /(Transformation first, Transformation second) {
         return first.Divide(second);
      }
      /// <summary>
      /// Cancels a <see cref="Transformation"/> 'second' from another 'first'.
      /// </summary>
      /// <param name="second">The transformation to perform second.</param>
      /// <returns>The remaining transformation.</returns>
      /// <remarks>
      /// <para>The mathematically ideal 'proof' of the pudding is:</para>
      /// <example>(a / b).Multiply(b) = a</example>
      /// </remarks>
      public Transformation Divide(Transformation second) {
         // This computes this followed by the inverse of second. It relies on second's matrix
         // being orthonormal, via the transpose in operator /.
         return new Transformation {
            m_m = this.m_m / second.m_m,
            m_s = this.m_s / second.m_s,
            m_c = second.m_m.Div(this.m_c + -second.m_c, second.m_s)
         };
      }
      /// <summary>
      /// Returns a <see cref="String"/> that represents the current <see cref="Transformation"/>.
      /// </summary>
      public override string ToString() {
         // The matrix is left out, so two transformations that differ only in rotation print the
         // same.
         return string.Format("{{Scale={0}, Translation={1}}}", m_s, m_c);
      }
   }
}
