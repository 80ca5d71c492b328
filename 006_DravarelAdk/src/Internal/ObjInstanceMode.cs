namespace Dravarel.Adk.Internal {
    /// <summary>
    /// Integer values are fixed at 0 and 1, so keep them unchanged if the enum crosses a native
    /// boundary.
    /// </summary>
    internal enum ObjInstanceMode : int {
        Instance = 0,
        Effective = 1
    }
}
