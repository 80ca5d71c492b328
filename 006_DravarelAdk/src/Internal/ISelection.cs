/*
 * Declares a disposable selection tied to one Document. Obj and Primitive items can be added,
 * removed or cleared, and read back per instance mode.
 */
using System;


namespace Dravarel.Adk.Internal {
    internal interface ISelection : IDisposable {
        Document Document { get; }
        ItemEnumerator Items(ObjInstanceMode instanceMode);
        void Add(Obj toAdd);
        void Add(Primitive toAdd);
        void Clear();
        void Remove(Obj toRemove);
        void Remove(Primitive toRemove);
    }
}
