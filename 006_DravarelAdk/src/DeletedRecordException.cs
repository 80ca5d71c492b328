namespace Dravarel.Adk;

/// <summary>
///     Indicates attempts have been made to access records that
///     have been deleted, or whose sessions have been closed.
/// </summary>
[System.Serializable()]
public class DeletedRecordException : System.ApplicationException
{
    /// <summary>
    ///     Constructor
    /// </summary>
    public DeletedRecordException() { }
}
