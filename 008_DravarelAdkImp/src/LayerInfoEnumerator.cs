using System;
using System.Collections;
using System.Collections.Generic;
using AdkKernel;

namespace Dravarel.AdkImp
{
    partial class LayerDescriptorImp
    {
        /// <summary>
        /// Describes a layer of a document: its link number and name, and the document's file
        /// (path, times and length; a document never saved has no file, so it reports now and 0).
        /// </summary>
        internal unsafe LayerDescriptorImp(AdkDocument document, AdkLayer layer)
        {
            m_linkNumber = layer.LinkNumber;
            m_name = layer.Name;
            string path;
            using (DocInterlock l = new DocInterlock(document, false, false))
                path = AdkNative.PathOf(l.adkDoc());
            m_path = new Dravarel.Adk.Path(path ?? document.Name);
            System.IO.FileInfo file = path == null ? null : new System.IO.FileInfo(path);
            bool exists = file != null && file.Exists;
            m_creationTimeUtc = exists ? file.CreationTimeUtc : DateTime.UtcNow;
            m_lastWriteTimeUtc = exists ? file.LastWriteTimeUtc : m_creationTimeUtc;
            m_length = exists ? file.Length : 0;
        }
    }

    /// <summary>
    /// The descriptors of the document's layers whose names match the name pattern. The layers of
    /// the document itself belong to no alias, so the alias pattern selects nothing further.
    /// </summary>
    sealed class LayerInfoEnumerator : IEnumerator<Dravarel.Adk.LayerDescriptor>
    {
        readonly List<Dravarel.Adk.LayerDescriptor> m_layers = new List<Dravarel.Adk.LayerDescriptor>();
        int m_index = -1;

        internal LayerInfoEnumerator(AdkDocument document, string aliasSearchPattern, string nameSearchPattern)
        {
            foreach (ulong rec in document.Children(0, RecKind.Layer))
            {
                var layer = document.Live<AdkLayer>(rec) ?? new AdkLayer(document, document, rec);
                if (AdkNative.WildMatch(nameSearchPattern, layer.Name))
                    m_layers.Add(new LayerDescriptorImp(document, layer));
            }
        }

        public Dravarel.Adk.LayerDescriptor Current { get { return m_layers[m_index]; } }
        object IEnumerator.Current { get { return Current; } }
        public bool MoveNext() { return ++m_index < m_layers.Count; }
        public void Reset() { m_index = -1; }
        public void Dispose() { }
    }
}
