/*
 * Wraps an underlying selection whose items may be layers, objects or primitives, and presents
 * them as sets of layers, objects or primitives. Each view walks the items with an enumerator
 * opened in an instance mode and maps each item to what was asked for: its layer, its owning
 * object or ancestor, or the primitives it holds. As these are iterator methods, the enumerator
 * opens only when enumeration starts and is disposed when it ends or is abandoned. Editing calls
 * pass to the wrapped selection after argument checks.
 */
namespace Dravarel.Adk {
   using Internal;
   using System.Collections;
   using System.Collections.Generic;

   [System.ComponentModel.DefaultProperty("Items")]
   [System.ComponentModel.TypeConverter(typeof(System.ComponentModel.ExpandableObjectConverter))]
   [System.ComponentModel.Description("Represents a MicroGDS selection, a set of primitives or objects")]
   public class Selection : ILayerSet, IObjSet, IPrimitiveSet, System.IDisposable {
      /// <summary>
      /// The wrapped selection; every member reads or edits it, and Dispose releases it.
      /// </summary>
      private Internal.ISelection grin;

      #region constructors

      internal Selection(Internal.ISelection implementation) {
         grin = implementation;
      }
      public Selection(Document doc) {
         grin = doc.Helper.CreateSelection();
      }
      #endregion

      #region IObjSet, ILayerSet, IPrimitiveSet members

      /// <summary>
      /// Yields a layer only when it differs from the previous one yielded, so runs of items on one
      /// layer collapse but a layer can still repeat: items on layers A, A, B, A give A, B, A.
      /// </summary>
      public IEnumerable<Layer> GetLayers() {
         Layer lastLay = null;
         using (ItemEnumerator items = grin.Items(ObjInstanceMode.Instance)) {
            object item = items.Item;
            while (item != null) {
               Layer layer = item as Layer;
               if (layer != null) {
                  lastLay = layer;
                  yield return lastLay;
               } else {
                  Obj obj = item as Obj;
                  if (obj != null) {
                     if (obj.Layer != lastLay) {
                        lastLay = obj.Layer;
                        yield return lastLay;
                     }
                  } else {
                     // Any item that is neither a layer nor an object is taken as a primitive.
                     Primitive prim = (Primitive)item;
                     if (prim.Layer != lastLay) {
                        lastLay = prim.Layer;
                        yield return lastLay;
                     }
                  }
               }
               item = items.NextItem();
            }
         }
      }
      /// <summary>
      /// For Instance the answer is the object's progenitor; otherwise climbs LayerLike parents
      /// until one is an O, giving null once the chain reaches a layer-like that is not an object.
      /// </summary>
      private O GetAncestor<O>(Obj obj) where O : Obj {
         if (typeof(O) == typeof(Instance)) {
            return obj.Progenitor as O;
         }
         while (obj != null) {
            O result = obj as O;
            if (result != null)
               return result;
            obj = obj.LayerLike as Obj;
         }
         return null;
      }
      private IEnumerable<O> GetObjsImp<O>() where O : Obj {
         // Instances are read in effective mode, every other object type in instance mode.
         ObjInstanceMode mode = (typeof(O) == typeof(Instance)) ? ObjInstanceMode.Effective : ObjInstanceMode.Instance;

         using (ItemEnumerator items = grin.Items(mode)) {
            for (object item = items.Item; item != null; item = items.NextItem()) {
               O obj = item as O;
               if (obj != null) {
                  yield return obj;
                  continue;
               }
               Primitive prim = item as Primitive;
               PlainObj plain = item as PlainObj;
               Assembly asmbl = item as Assembly;
               // The owner is the primitive's object, the plain object itself, or a virtual
               // assembly when instances are wanted; its ancestor of type O may be null.
               Obj owning = (prim != null) ? prim.Obj : ((plain != null) ? (Obj)plain :
                   ((asmbl != null && asmbl.IsVirtual && typeof(O) == typeof(Instance)) ? asmbl : (Obj)null));
               if (owning != null) {
                  yield return GetAncestor<O>(owning);
                  continue;
               }
               // What is left is treated as a layer-like; plain objects come from its own object
               // set, other types from its Objs, where the as-cast can give null.
               ILayerLike ll = (ILayerLike)item;
               if (typeof(O) == typeof(PlainObj)) {
                  foreach (O owned in ((IObjSet)ll).GetObjs<O>())
                     yield return owned;
               } else {
                  foreach (Obj owned in ll.Objs)
                     yield return owned as O;
               }
            }
         }
      }
      public IEnumerable<O> GetObjs<O>() where O : Obj {
         O lastObj = null;
         foreach (O o in GetObjsImp<O>()) {
            // Drops the nulls GetObjsImp can yield and repeats of the object just yielded, so two
            // primitives of one object in a row yield that object once.
            if ((object)o != null && (object)o != (object)lastObj) {
               lastObj = o;
               yield return lastObj;
            }
         }
      }
      public IEnumerable<P> GetPrimitives<P>() where P : Primitive {
         using (ItemEnumerator items = grin.Items(ObjInstanceMode.Effective)) {
            for (object item = items.Item; item != null; item = items.NextItem()) {
               IPrimitiveSet prims = item as IPrimitiveSet;
               if (prims != null) {
                  // Items that hold primitives are expanded; any other item is kept only if it is
                  // itself a P.
                  foreach (P prim in prims.GetPrimitives<P>()) {
                     yield return prim;
                  }
               } else {
                  P single = item as P;
                  if (single != null) {
                     yield return single;
                  }
               }
            }
         }
      }

      #endregion

      #region Manifest & Editing

      public void Add(Obj toAdd) {
         // Objects from another document are refused with ArgumentOutOfRangeException before the
         // wrapped selection is touched.
         if (toAdd.Document != grin.Document)
            throw new System.ArgumentOutOfRangeException("toAdd");
         grin.Add(toAdd);
      }
      public void Add(Primitive toAdd) {
         if (toAdd.Document != grin.Document)
            throw new System.ArgumentOutOfRangeException("toAdd");
         grin.Add(toAdd);
      }
      public void Clear() {
         grin.Clear();
      }
      /// <summary>Remove all references to the specified object from the selection.</summary>
      /// <param name="toRemove">The <see cref="Obj"/> to remove.</param>
      /// <exception cref="System.ArgumentNullException"><paramref name="toRemove"/> is <see langword="null"/>.</exception>
      public void Remove(Obj toRemove) {
         if (toRemove == null)
            throw new System.ArgumentNullException("toRemove");
         grin.Remove(toRemove);
      }
      /// <summary>Remove the specified primitive from the selection.</summary>
      /// <param name="toRemove">The <see cref="Primitive"/> to remove.</param>
      /// <exception cref="System.ArgumentNullException"><paramref name="toRemove"/> is <see langword="null"/>.</exception>
      public void Remove(Primitive toRemove) {
         if (toRemove == null)
            throw new System.ArgumentNullException("toRemove");
         grin.Remove(toRemove);
      }
      [System.ComponentModel.TypeConverter(typeof(System.ComponentModel.CollectionConverter))]
      public System.Collections.IEnumerable Items {
         get {
            // Items in instance mode, unconverted; each enumeration opens its own enumerator.
            using (ItemEnumerator items = grin.Items(ObjInstanceMode.Instance)) {
               for (object item = items.Item; item != null; item = items.NextItem())
                  yield return item;
            }
         }
      }
      public void Dispose() {
         if (grin != null) {
            grin.Dispose();
         }
      }
      #endregion
   }
}
