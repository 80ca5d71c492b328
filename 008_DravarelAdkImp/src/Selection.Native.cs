using System;
using System.Collections.Generic;
using AdkKernel;
using Dravarel.Adk;
using Dravarel.Adk.Internal;

namespace Dravarel.AdkImp
{
	/// <summary>
	/// A kernel selection seen through the ADK: its records (objects, primitives, layers) in the
	/// order they were added. The kernel does not expand instances, so they come as themselves in
	/// either instance mode.
	/// </summary>
	internal partial class AdkConstSelectionWrapper
	{
		internal unsafe List<ulong> records() { return AdkNative.SelectionItems(this.nativeData->selection); }

		public virtual ItemEnumerator Items(ObjInstanceMode instanceMode)
		{
			return new SelectionItemEnumerator(this.selDocument, records().ToArray());
		}
	}

	internal unsafe partial class AdkMutableSelection
	{
		/// <summary>Wraps a viewer selection, which this wrapper then owns; viewer may be null.</summary>
		internal AdkMutableSelection(IDocumentHelper doc, VELVOVO.ic* selection, HWND__* viewer)
			: base(doc, Module1.cjv(selection))
		{
			this.nativeSelection = selection;
			this.nativeViewer = viewer;
			GC.AddMemoryPressure(116L);
		}

		void add(IDocObject item)
		{
			if (!records().Contains(item.Rec))
				records().Add(item.Rec);
			changed();
		}

		void remove(IDocObject item)
		{
			records().Remove(item.Rec);
			changed();
		}

		void changed()
		{
			if (this.nativeViewer != null)
				Module1.ckg(this.nativeViewer, 0u, 0);
		}

		public override void Add(Primitive toAdd) { add((IDocObject)toAdd); }
		public override void Add(Obj toAdd) { add((IDocObject)toAdd); }
		public override void Remove(Primitive toRemove) { remove((IDocObject)toRemove); }
		public override void Remove(Obj toRemove) { remove((IDocObject)toRemove); }
	}

	/// <summary>The items of a selection as they stood when it was made; deleted records are skipped.</summary>
	internal sealed class SelectionItemEnumerator : ItemEnumerator
	{
		private readonly AdkDocument m_document;
		private readonly ulong[] m_recs;
		private int m_index = -1;
		private object m_item;

		internal SelectionItemEnumerator(AdkDocument document, ulong[] recs)
		{
			m_document = document;
			m_recs = recs;
			NextItem();
		}

		public override object Item { get { return m_item; } }

		public override object NextItem()
		{
			m_item = null;
			while (m_item == null && ++m_index < m_recs.Length)
			{
				ulong rec = m_recs[m_index];
				if (m_document.IsDeletedRecord(rec))
					continue;
				switch (m_document.KindOf(rec))
				{
					case RecKind.Obj: m_item = RecordWrappers.Obj(m_document, rec); break;
					case RecKind.Primitive: m_item = RecordWrappers.Primitive(m_document, rec); break;
					case RecKind.Layer: m_item = m_document.Live<AdkLayer>(rec) ?? new AdkLayer(m_document, m_document, rec); break;
				}
			}
			return m_item;
		}

		public override void Dispose() { m_index = m_recs.Length; }
	}

	internal abstract partial class AdkDocument
	{
		/// <summary>A new, empty selection of this document.</summary>
		public virtual unsafe Dravarel.Adk.Internal.ISelection CreateSelection()
		{
			return new AdkMutableSelection(this, AdkNative.NewSelection(), null);
		}
	}
}
