namespace Dravarel.Adk.Internal {
    /// <summary>
    /// Integer values are fixed at 0 and 1, so keep them unchanged if the enum crosses a native
    /// boundary.
    /// </summary>
    internal enum ObjInstanceMode : int {
        Instance = 0,
        Effective = 1,
        // Further names the callers use: instances returned as themselves, or left out (proxies
        // skipped) in favour of the effective objects.
        IncludeInstances = Instance,
        Instances = Instance,
        ExcludeInstances = Effective,
        Primitive = Effective,
        Objects = Effective,
        ExcludeProxy = Effective,
        ObjInstanceMode_AllVirtual = Effective
    }
}
