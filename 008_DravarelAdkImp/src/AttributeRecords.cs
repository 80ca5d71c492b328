using System;
using AdkKernel;
using Dravarel.Adk;

namespace Dravarel.AdkImp
{
    /// <summary>A record-backed attribute datum: it copies itself to, or moves itself under, another record.</summary>
    internal interface IAttributeDatumImp : IDocObject
    {
        AttributeDatum createHelper(AdkDocument document, IAttributed parent, ulong parentRec);
        void adoptHelper(AdkDocument document, IAttributed parent, ulong parentRec);
    }

    /// <summary>Attribute records: children of kind Attribute of the record they describe.</summary>
    internal static class AttributeRecords
    {
        /// <summary>A new, empty datum record of the type for the mnemonic under parentRec.</summary>
        internal static ulong New(AdkDocument document, ulong parentRec, string mnemonicName, AttType type)
        {
            if (mnemonicName == null)
                throw new ArgumentNullException("mnemonicName");
            ulong rec = document.NewRecord(parentRec, RecKind.Attribute, 0);
            document.SetText(rec, "mnemonic", mnemonicName);
            document.SetNumber(rec, "type", (int)type);
            return rec;
        }

        /// <summary>
        /// The first datum of the attributed entities whose institution letter is in the path (null:
        /// the entity itself) and whose mnemonic is the one named (null: any); the path's segments are tried in
        /// order. Entities are given as letter, entity pairs.
        /// </summary>
        internal static AttributeDatum Find(string path, string mnemonic, params object[] letterEntityPairs)
        {
            string[] segments = path == null ? new[] { ((char)letterEntityPairs[0]).ToString() } : path.Split('/', ';');
            foreach (string segment in segments)
                for (int i = 0; i + 1 < letterEntityPairs.Length; i += 2)
                    if (segment.IndexOf((char)letterEntityPairs[i]) >= 0)
                        foreach (AttributeDatum datum in ((IAttributed)letterEntityPairs[i + 1]).AttributeData)
                            if (mnemonic == null || string.Equals(mnemonic, datum.MnemonicName, StringComparison.OrdinalIgnoreCase))
                                return datum;
            return null;
        }
    }
}
