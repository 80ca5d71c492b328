/*
 * Managed wrapper for an assembly record in an AdkDocument, identified by the document together
 * with a UInt64 record number. The constructor registers the wrapper with its document through
 * Keep. The finalizer releases the native side through FinalizeNative unless disconnect has
 * suppressed finalization. Attribute data is built lazily and cached, and object creation
 * dispatches on the runtime type of the object passed in.
 */
using System;
using System.Runtime.ExceptionServices;
using System.ComponentModel;

namespace Dravarel.AdkImp
{
    partial class AdkAssembly : Dravarel.Adk.Assembly, Dravarel.Adk.Internal.ILayerLikeHelper, Dravarel.Adk.Internal.IAttributedHelper, IDocObject
    {
        internal AdkDocument m_document;
        internal Dravarel.Adk.ILayerLike m_parent;
        /// <summary>
        /// Record number of this assembly inside m_document; the pair of document and record number
        /// is what GetHashCode combines.
        /// </summary>
        internal UInt64 m_rec;
        Dravarel.Adk.AttributeDatumCollection m_attributeData;

        [Browsable(false)]
        public virtual UInt64 Rec
        {
            get
            {
                return this.m_rec;
            }
            set
            {
                this.m_rec = value;
            }
        }
        [Browsable(false)]
        public virtual AdkDocument AdkDocument
        {
            get
            {
                return this.m_document;
            }
        }

        /// <summary>
        /// XORs the document hash with the record hash, so two wrappers for the same record in the
        /// same document hash alike.
        /// </summary>
        public override int GetHashCode ()
        {
            return this.m_document.GetHashCode() ^
                this.m_rec.GetHashCode();
        }

        public virtual void disconnect ()
        {
            // After this call the finalizer no longer runs, so FinalizeNative is not reached from
            // garbage collection for this wrapper.
            System.GC.SuppressFinalize(this);
        }

        internal AdkAssembly (AdkDocument document, Dravarel.Adk.ILayerLike parent, UInt64 rec)
        {
            m_document = document;
            m_parent = parent;
            this.m_rec = rec;
            // Keep is called last, so the document receives a wrapper whose document, parent and
            // record fields are already set.
            document.Keep(rec, this);
        }

        public override Dravarel.Adk.Layer Layer
        {
            get
            {
                return LayerLike.Layer;
            }
        }
        public override Dravarel.Adk.AttributeDatumCollection AttributeData
        {
            get
            {
                // Built on first access and then reused; this object is passed both as the owner
                // and as the helper.
                if (this.m_attributeData == null)
                {
                    this.m_attributeData = new AdkAttributeDatumCollection(this, this, true);
                }
                return m_attributeData;
            }
        }
        public virtual Dravarel.Adk.AttributeDatum CreateAttributeDatum (Dravarel.Adk.AttributeDatum existing)
        {
            // existing must implement IAttributeDatumImp, otherwise the cast throws
            // InvalidCastException; a null existing fails when createHelper is called.
            return ((IAttributeDatumImp) existing).createHelper (this.m_document, this, this.m_rec);
        }
        public virtual void Adopt (Dravarel.Adk.AttributeDatum existing)
        {
            ((IAttributeDatumImp) existing).adoptHelper (this.m_document, this, this.m_rec);
        }
        public virtual Dravarel.Adk.Obj CreateObj (Dravarel.Adk.Obj placeBefore, Dravarel.Adk.Obj existing)
        {
            // Tests PlainObj first, then Instance, and casts anything else to Assembly. Each call
            // passes the narrowed static type, so overload resolution picks the typed CreateObj.
            // An object of none of these types throws InvalidCastException at the final cast.
            Dravarel.Adk.PlainObj plainObj = existing as Dravarel.Adk.PlainObj;
            if (plainObj != null)
                return this.CreateObj (placeBefore, plainObj);
            
            Dravarel.Adk.Instance inst = existing as Dravarel.Adk.Instance;
            if (inst != null)
                return this.CreateObj (placeBefore, inst);

            return this.CreateObj (placeBefore, (Dravarel.Adk.Assembly) existing);
        }

        [HandleProcessCorruptedStateExceptions]
        ~AdkAssembly ()
        {
            this.FinalizeNative();
        }
    }
}
