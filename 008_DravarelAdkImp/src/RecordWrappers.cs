using AdkKernel;
using Dravarel.Adk;

namespace Dravarel.AdkImp
{
    /// <summary>
    /// Builds the wrapper for an object or primitive record from its place in the drawing: objects
    /// sit under an object class (Ocd) of a layer or of an assembly, or directly in an assembly;
    /// primitives sit in plain objects. The "type" property tells the kinds apart.
    /// </summary>
    internal static class RecordWrappers
    {
        internal static Obj Obj(AdkDocument document, ulong rec)
        {
            ulong parent = document.ParentOf(rec);
            if (document.KindOf(parent) == RecKind.Ocd)
                parent = document.ParentOf(parent);
            ILayerLike owner = document.KindOf(parent) == RecKind.Layer
                ? (ILayerLike)new AdkLayer(document, document, parent)
                : (ILayerLike)Obj(document, parent);
            switch (document.GetText(rec, "type"))
            {
                case "assembly": return new AdkAssembly(document, owner, rec);
                case "instance": return new AdkInstance(document, owner, rec);
                default: return new AdkPlainObj(document, owner, rec);
            }
        }

        internal static Primitive Primitive(AdkDocument document, ulong rec)
        {
            AdkPlainObj obj = (AdkPlainObj)Obj(document, document.ParentOf(rec));
            switch (document.GetText(rec, "type"))
            {
                case "text": return new AdkTextPrimitive(document, obj, rec);
                case "clump": return new AdkClumpPrimitive(document, obj, rec);
                case "raster": return new AdkRasterPrimitive(document, obj, rec);
                case "photo": return new AdkPhotoPrimitive(document, obj, rec);
                case "ole": return new AdkOlePrimitive(document, obj, rec);
                default: return new AdkLinePrimitive(document, obj, rec);
            }
        }
    }
}
