/*
 * Checks that ErrorOccurred reads a failed call's codes as consecutive (type, error) pairs, and
 * matches only when both halves of one pair agree.
 */
using Xunit;

namespace Dravarel.MGDS.Tests
{
  public class ApiExceptionTests
  {
    [Fact]
    public void ErrorOccurredFindsATypeAndErrorPair()
    {
      ApiException e = new Cad.CadException("no document", "Cad.CurPhaseNum", new[] { 0, 206, 0, 205 });
      Assert.True(e.ErrorOccurred(AppErrorType.MGDS, AppError.RequiresDocument));
      Assert.True(e.ErrorOccurred(AppErrorType.atGeneral, AppError.InvalidPhaseNum));
      Assert.False(e.ErrorOccurred(AppErrorType.MGDS, AppError.aeAttNotDef));
    }

    [Fact]
    public void PairsAreNotMixedAndATrailingCodeIsIgnored()
    {
      // These codes pair up as (1,205) and (0,7), and the last 0 has no partner. So (0,205),
      // (205,0) and (0,8) all miss.
      ApiException e = new Cad.CadException("", "Cad.X", new[] { 1, 205, 0, 7, 0 });
      Assert.False(e.ErrorOccurred(0, AppError.RequiresDocument));
      Assert.False(e.ErrorOccurred((AppErrorType)205, 0));
      Assert.False(e.ErrorOccurred(0, (AppError)8));
    }

    [Fact]
    public void FilerErrorsCarryNoCodes()
    {
      // A CF exception is built without codes, so even (0,0) is not found.
      Assert.False(new CF.CFException("", "CF.DBOpen").ErrorOccurred(0, 0));
    }
  }
}
