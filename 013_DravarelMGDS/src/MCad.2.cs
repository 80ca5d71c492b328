namespace Dravarel.MGDS
{
  internal partial class MCad
  {
    /// <summary>
    /// Private so MCad cannot be instantiated; its members are used through the type itself.
    /// </summary>
    private MCad()
    {
    }
  }
}
