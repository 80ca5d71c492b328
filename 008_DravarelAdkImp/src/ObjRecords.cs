using System;
using AdkKernel;
using Dravarel.Adk;

namespace Dravarel.AdkImp
{
    /// <summary>
    /// Object records: kind Obj, under the object class (Ocd record, by name) of their layer or
    /// assembly, with their "type" (plain, assembly, instance) and a link number unique in the layer.
    /// </summary>
    internal static class ObjRecords
    {
        /// <summary>A new object record of the class ocd (made when missing) under the owner's record.</summary>
        internal static ulong New(AdkDocument document, ulong ownerRec, Obj placeBefore, string ocd, string type)
        {
            if (ocd == null)
                throw new ArgumentNullException("ocd");
            ulong rec = document.NewRecord(ocdRecord(document, ownerRec, ocd), RecKind.Obj, before(document, placeBefore));
            document.SetText(rec, "type", type);
            document.SetNumber(rec, "link", HighestLink(document, layerOf(document, ownerRec)) + 1);
            return rec;
        }

        /// <summary>A copy of an object (of any document), with its contents, in the same class under the owner.</summary>
        internal static ulong Copy(AdkDocument document, ulong ownerRec, Obj placeBefore, Obj existing)
        {
            IDocObject from = (IDocObject)existing;
            AdkDocument source = from.AdkDocument;
            string ocd = source.GetText(source.ParentOf(from.Rec), "name") ?? "";
            int link = HighestLink(document, layerOf(document, ownerRec)) + 1;
            ulong rec = document.CopyRecord(source, from.Rec, ocdRecord(document, ownerRec, ocd), before(document, placeBefore));
            document.SetNumber(rec, "link", link);
            return rec;
        }

        /// <summary>The highest link number of the objects in a layer, 0 when it holds none.</summary>
        internal static int HighestLink(AdkDocument document, ulong layerRec)
        {
            int highest = 0;
            foreach (ulong child in document.Children(layerRec, RecKind.Ocd))
                highest = Math.Max(highest, highestIn(document, child));
            return highest;
        }

        static int highestIn(AdkDocument document, ulong rec)
        {
            int highest = 0;
            foreach (ulong obj in document.Children(rec, RecKind.Obj))
                highest = Math.Max(highest, Math.Max((int)document.GetNumber(obj, "link", 0), highestIn(document, obj)));
            foreach (ulong ocd in document.Children(rec, RecKind.Ocd))
                highest = Math.Max(highest, highestIn(document, ocd));
            return highest;
        }

        static ulong layerOf(AdkDocument document, ulong rec)
        {
            while (document.KindOf(rec) != RecKind.Layer)
                rec = document.ParentOf(rec);
            return rec;
        }

        static ulong ocdRecord(AdkDocument document, ulong ownerRec, string ocd)
        {
            ulong rec = document.FindChild(ownerRec, RecKind.Ocd, "name", ocd);
            if (rec == ulong.MaxValue)
            {
                rec = document.NewRecord(ownerRec, RecKind.Ocd, 0);
                document.SetText(rec, "name", ocd);
            }
            return rec;
        }

        /// <summary>An object of this document to insert before (placed last when it is in another class).</summary>
        static ulong before(AdkDocument document, Obj placeBefore)
        {
            IDocObject rec = placeBefore as IDocObject;
            return rec != null && rec.AdkDocument == document ? rec.Rec : 0;
        }
    }
}
