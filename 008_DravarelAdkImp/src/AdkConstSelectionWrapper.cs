/*
 * Exposes a native selection as a read-only ISelection. The constructor allocates a
 * NativeConstSelection block through AdkNative, builds it from the given Selection pointer and
 * reports its size to the GC as memory pressure. All five mutating members throw
 * NotSupportedException, and Document is read through the wrapped AdkDocument. Disposal frees the
 * block's contents, deletes the block, removes the pressure and nulls the pointer.
 */
using System;
using Dravarel.Adk;
using Dravarel.Adk.Internal;
using System.Runtime.InteropServices;


namespace Dravarel.AdkImp
{
    internal partial class AdkConstSelectionWrapper : Dravarel.Adk.Internal.ISelection
    {
        internal unsafe NativeConstSelection* nativeData;

        internal AdkDocument selDocument;

        unsafe public AdkConstSelectionWrapper(IDocumentHelper doc, Selection* nativeDataArg)
        {
            var pntr = (NativeConstSelection*)AdkNative.@new((ulong)sizeof(NativeConstSelection));
            // If allocation returns null, the wrapper keeps a null pointer and Create is never
            // called.
            if (pntr != (NativeConstSelection*)0)
                this.nativeData = NativeConstSelection.Create(pntr, nativeDataArg);
            else
                this.nativeData = (NativeConstSelection*)0;
            // A non-null doc that is not an AdkDocument makes this cast throw
            // InvalidCastException.
            this.selDocument = (AdkDocument)doc;
            System.GC.AddMemoryPressure(sizeof(NativeConstSelection));
        }

        #region IDisposable Members

        private unsafe void DisposeNative()
        {
            var pThis = this.nativeData;
            if (pThis != null)
            {
                // Free works on the block's contents, so it must run before delete releases the
                // memory it reads.
                NativeConstSelection.Free(pThis);
                AdkNative.delete(pThis, (ulong)sizeof(NativeConstSelection));
                System.GC.RemoveMemoryPressure(sizeof(NativeConstSelection));
                this.nativeData = null;
            }
        }

        protected virtual void Dispose([MarshalAs(UnmanagedType.U1)]bool disposing)
        {
            DisposeNative();
        }

        public void Dispose()
        {
            Dispose(true);
            System.GC.SuppressFinalize(this);
        }
        #endregion


        #region ISelection Members

        virtual public void Add(Primitive toAdd)
        {
            throw new NotSupportedException();
        }

        virtual public void Add(Obj toAdd)
        {
            throw new NotSupportedException();
        }

        virtual public void Clear()
        {
            throw new NotSupportedException();
        }

        virtual public void Remove(Primitive toRemove)
        {
            throw new NotSupportedException();
        }

        virtual public void Remove(Obj toRemove)
        {
            throw new NotSupportedException();
        }

        virtual public Document Document
        {
            // A null doc passed to the constructor leaves selDocument null, so this returns null.
            get { return this.selDocument == null ? null : this.selDocument.Document; }
        }

        #endregion
    }
}
