namespace Dravarel.Adk;

/// <summary>
///     Indicates attempts have been made to modify the contents of an
///     instance object directly.
/// </summary>
[System.Serializable()]
public class InstanceModificationException : System.ApplicationException
{
    /// <summary>
    ///     Constructor
    /// </summary>
    public InstanceModificationException() : base("The contents of an instance object cannot be modified directly.") { }
}
