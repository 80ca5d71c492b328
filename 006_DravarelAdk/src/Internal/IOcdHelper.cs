/*
 * Declares a single factory for an ObjEnumHelper over an owner, by selection and instance mode.
 */
namespace Dravarel.Adk.Internal {
    internal interface IOcdHelper {
        ObjEnumHelper ObjEnumHelper(ILayerLike owner, ObjSelectionMode selectionMode, ObjInstanceMode instanceMode);
    }
}
