/*
 * The modes are Child 0, Descendant 1 and All 2; a zeroed value means Child.
 */
namespace Dravarel.Adk.Internal {
    internal enum ObjSelectionMode : int {
        Child = 0,
        Descendant = 1,
        All = 2
    }
}
