using System;
using AdkKernel;

namespace Dravarel.AdkImp
{
	/// <summary>A checkpoint of a document: the kernel's copy of its records, which Restore puts back.</summary>
	internal unsafe partial class AdkCheckpoint
	{
		internal AdkCheckpoint(AdkDocument doc)
		{
			this.document = new WeakReference(doc);
			using (DocInterlock l = new DocInterlock(doc, false, false))
				this.m_pDms = AdkNative.Checkpoint(l.adkDoc());
		}

		/// <summary>While it is not disposed and its document is open.</summary>
		public override bool Available
		{
			get
			{
				AdkDocument doc = this.document == null ? null : this.document.Target as AdkDocument;
				return this.m_pDms != null && doc != null && !doc.m_disposed;
			}
		}

		public override void Restore()
		{
			if (!this.Available)
				throw new InvalidOperationException("The checkpoint is no longer available");
			AdkDocument doc = (AdkDocument)this.document.Target;
			using (DocInterlock l = new DocInterlock(doc, true, true))
				AdkNative.Restore(l.adkDoc(), this.m_pDms);
		}

		~AdkCheckpoint()
		{
			Dispose(false);
		}
	}
}
