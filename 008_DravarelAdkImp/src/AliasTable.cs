using System;
using System.Collections;
using System.Collections.Generic;
using AdkKernel;

namespace Dravarel.AdkImp
{
    /// <summary>
    /// The document's alias table: Alias records under the document record, each with its file
    /// class (type), name, folder (path) and expandable flag.
    /// </summary>
    internal static class AliasTable
    {
        /// <summary>The file classes, numbered as Document's alias collections use them.</summary>
        internal enum FileClass { Layer = 0, Library = 1, Window = 2, Raster = 3, Reference = 4, Renderer = 6 }

        internal static IEnumerable<ulong> Recs(AdkDocument document, FileClass type)
        {
            foreach (ulong rec in document.Children(0, RecKind.Alias))
                if ((int)document.GetNumber(rec, "type", -1) == (int)type)
                    yield return rec;
        }

        /// <summary>The alias record of the type with this name (case ignored), or ulong.MaxValue.</summary>
        internal static ulong Find(AdkDocument document, FileClass type, string name)
        {
            foreach (ulong rec in Recs(document, type))
                if (string.Equals(document.GetText(rec, "name"), name, StringComparison.OrdinalIgnoreCase))
                    return rec;
            return ulong.MaxValue;
        }
    }

    partial class AliasInfoImp
    {
        /// <summary>The alias's record; a name no longer in the table throws.</summary>
        ulong rec()
        {
            ulong r = AliasTable.Find(m_document, m_aliasType, m_name);
            if (r == ulong.MaxValue)
                throw new ArgumentOutOfRangeException("name", m_name, "no such alias");
            return r;
        }

        public override void Delete() { m_document.DeleteRecord(rec()); }

        public override string Name
        {
            get { return m_document.GetText(rec(), "name"); }
            set
            {
                m_document.SetText(rec(), "name", value);
                m_name = value;
            }
        }

        public override string PathOrUri
        {
            get { return m_document.GetText(rec(), "path"); }
            set { m_document.SetText(rec(), "path", value); }
        }

        public override bool Expandable
        {
            get { return m_document.GetFlag(rec(), "expandable", false); }
            set { m_document.SetFlag(rec(), "expandable", value); }
        }
    }

    /// <summary>The aliases of one type whose names match a pattern, as they stood when it was made.</summary>
    sealed class AliasInfoEnumerator : IEnumerator<Dravarel.Adk.Alias>
    {
        readonly List<Dravarel.Adk.Alias> m_aliases = new List<Dravarel.Adk.Alias>();
        int m_index = -1;

        internal AliasInfoEnumerator(AdkDocument document, DocInterlock lock1, string aliasSearchPattern, int aliasType)
        {
            foreach (ulong rec in AliasTable.Recs(document, (AliasTable.FileClass)aliasType))
            {
                string name = document.GetText(rec, "name");
                if (AdkNative.WildMatch(aliasSearchPattern, name))
                    m_aliases.Add(new AliasInfoImp(document, (AliasTable.FileClass)aliasType, name));
            }
        }

        public Dravarel.Adk.Alias Current { get { return m_aliases[m_index]; } }
        object IEnumerator.Current { get { return Current; } }
        public bool MoveNext() { return ++m_index < m_aliases.Count; }
        public void Reset() { m_index = -1; }
        public void Dispose() { }
    }
}
