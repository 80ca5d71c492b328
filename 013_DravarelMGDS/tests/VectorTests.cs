/*
 * Checks Cad.Vector's operators, products, length and equality. The inputs are chosen so the
 * expected doubles come out exact.
 */
using Xunit;
using Vector = Dravarel.MGDS.Cad.Vector;

namespace Dravarel.MGDS.Tests
{
  public class VectorTests
  {
    [Fact]
    public void ArithmeticWorksComponentWise()
    {
      Vector a = new Vector(5, 3, 1), b = new Vector(2, 3, 4);
      Assert.Equal(new Vector(3, 0, -3), a - b);
      Assert.Equal(new Vector(7, 6, 5), a + b);
      Assert.Equal(new Vector(-5, -3, -1), -a);
      Assert.Equal(new Vector(10, 6, 2), 2 * a);
      Assert.Equal(new Vector(2.5, 1.5, 0.5), a / 2);
    }

    [Fact]
    public void DotCrossLengthAndUnit()
    {
      Vector x = new Vector(1, 0, 0), y = new Vector(0, 1, 0);
      // x × y is +z, and swapping the operands flips the sign, which fixes the right-handed
      // convention.
      Assert.Equal(new Vector(0, 0, 1), x.Cross(y));
      Assert.Equal(new Vector(0, 0, -1), y.Cross(x));
      // 1·4 + 2·5 + 3·6 = 32.
      Assert.Equal(32.0, new Vector(1, 2, 3).Dot(new Vector(4, 5, 6)));
      Vector v = new Vector(3, 0, 4);
      // A 3-4-5 triangle: the length is 5, so the unit vector is (3/5, 0, 4/5).
      Assert.Equal(5.0, v.Length);
      Assert.Equal(new Vector(0.6, 0, 0.8), v.Unit);
    }

    [Fact]
    public void EqualityNeedsEveryComponentAndAVector()
    {
      Vector v = new Vector(1, 2, 3);
      Assert.True(v != new Vector(1, 2, 4));
      Assert.False(v == new Vector(0, 2, 3));
      Assert.True(v.Equals((object)new Vector(1, 2, 3)));
      // Equals given an object that is not a Vector returns false rather than throwing.
      Assert.False(v.Equals("1/2/3"));
    }
  }
}
