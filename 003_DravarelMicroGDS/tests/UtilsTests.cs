using Dravarel.Adk;
using Dravarel.MicroGDS.BIM;
using Xunit;

namespace Dravarel.MicroGDS.Tests {
  public class UtilsTests {
    // A door's swing: from the leaf's closed position round to its open one, on the leaf's circle.
    [Theory]
    [InlineData(true, 0.41421356)]
    [InlineData(false, -2.41421356)]
    public void Arc2DSweepsTheAskedWayRoundTheCentre(bool anticlockwise, double bulge) {
      Arc a = Utils.Arc2D(new Point(0, 0, 0), new Point(2, 0, 0), new Point(0, 5, 0), anticlockwise);
      Assert.Equal(bulge, a.Bulge, 6);
      Assert.Equal(0, a.End.X, 9);
      Assert.Equal(2, a.End.Y, 9);
      Assert.Equal(0, a.Center.X, 9);
      Assert.Equal(0, a.Center.Y, 9);
    }
  }
}
