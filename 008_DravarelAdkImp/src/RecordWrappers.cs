using AdkKernel;
using Dravarel.Adk;

namespace Dravarel.AdkImp
{
    /// <summary>
    /// Gives the live wrapper of an object or primitive record, else builds it from its place in the
    /// drawing (a record moved since, as by a checkpoint's restore, gets a new one): objects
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
                ? (ILayerLike)(document.Live<AdkLayer>(parent) ?? new AdkLayer(document, document, parent))
                : (ILayerLike)Obj(document, parent);
            Obj live = document.Live<Obj>(rec);
            if (live != null && live.LayerLike == owner)
                return live;
            switch (document.GetText(rec, "type"))
            {
                case "assembly": return new AdkAssembly(document, owner, rec);
                case "instance": return new AdkInstance(document, owner, rec);
                default: return new AdkPlainObj(document, owner, rec);
            }
        }

        internal static Primitive Primitive(AdkDocument document, ulong rec)
        {
            return PrimitiveRecords.Wrap((AdkPlainObj)Obj(document, document.ParentOf(rec)), rec);
        }
    }
}
