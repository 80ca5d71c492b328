namespace Dravarel.Adk;

/// <summary>
///     Signals a geometric object of zero dimensionality passed to a routine
///     where it is unacceptable for other reasons.
/// </summary>
[System.Serializable()]
public class DegenerateGeometryException : System.ArgumentOutOfRangeException
{
    /// <summary>
    ///     Constructor
    /// </summary>
    public DegenerateGeometryException() { }
}
