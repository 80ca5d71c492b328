namespace Dravarel.MGDS
{
  internal partial class MCad
  {
    /// <summary>The value the native calls return on failure.</summary>
    public const int MG_FALSE = 0;

    /// <summary>
    /// Private so MCad cannot be instantiated; its members are used through the type itself.
    /// </summary>
    private MCad()
    {
    }
  }
}
