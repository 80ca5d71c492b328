using System;
using System.Collections;
using Dravarel.Adk.Internal;

namespace Dravarel.Adk {
   /// <summary>A real-valued attribute datum.</summary>
   public abstract class SingleAttributeDatum : AttributeDatum, IList {
      #region factories

      /// <summary>Creates a real-valued attribute datum.</summary>
      /// <param name="parent">The ancestor document</param>
      /// <param name="mnemonicName">The datum's mnemonic name.</param>
      /// <returns>The attribute datum created.</returns>
      /// <exception cref="ArgumentNullException">Any argument is <see langword="null"/>.</exception>
      public static SingleAttributeDatum Create(IAttributed parent, string mnemonicName) {
         // The parent is cast to IAttributedHelper, so an IAttributed not implementing it throws
         // InvalidCastException.
         if (parent == null)
            throw new ArgumentNullException("parent");
         if (mnemonicName == null)
            throw new ArgumentNullException("mnemonicName");
         return ((IAttributedHelper)parent).CreateSingleAttributeDatum(mnemonicName);
      }
      /// <summary>Replicate this attribute datum as a child of a given <paramref name="parent"/></summary>
      /// <param name="parent">The place to put the new attribute datum.</param>
      /// <returns>The newly created attribute datum.</returns>
      /// <exception cref="ArgumentNullException"><paramref name="parent"/> is <see langword="null"/>.</exception>
      public SingleAttributeDatum CopyTo(IAttributed parent) {
         if (parent == null)
            throw new ArgumentNullException("parent");
         // This is the overload shared with the text and URL types. The helper receives the datum
         // itself and creates a new one under the given parent.
         return ((IAttributedHelper)parent).CreateAttributeDatum(this);
      }
      #endregion

      #region properties

      /// <summary>Update or fetch a value from the attribute datum.</summary>
      /// <param name="index">The zero-based index to update.</param>
      public abstract float this[int index] { get; set; }
      /// <summary>Whether entries in this collection can be updated.</summary>
      public override bool IsReadOnly {
         // This always returns false, so the untyped IList setter and mutators are expected to
         // work.
         get { return false; }
      }
      object IList.this[int index] {
         get { return this[index]; }
         // The unboxing cast needs a boxed float. A boxed double or int throws
         // InvalidCastException, as does null.
         set { this[index] = (float)value; }
      }
      #endregion

      #region methods

      public abstract override void RemoveAt(int index);
      public abstract void Insert(int index, float value);
      public abstract void Remove(float value);
      public abstract bool Contains(float value);
      public abstract override void Clear();
      void IList.Insert(int index, object value) {
         // The same exact-float unboxing applies to every untyped member below, so a boxed double
         // passed to Contains throws rather than returning false.
         this.Insert(index, (float)value);
      }
      void IList.Remove(object value) {
         this.Remove((float)value);
      }
      bool IList.Contains(object value) {
         return this.Contains((float)value);
      }
      public abstract int IndexOf(float value);
      int IList.IndexOf(object value) {
         return this.IndexOf((float)value);
      }
      public abstract int Add(float value);
      int IList.Add(object value) {
         return this.Add((float)value);
      }
      #endregion

      #region ICollection Members
      /// <summary>
      /// This always returns false, so callers may Add, Insert and Remove.
      /// </summary>
      public override bool IsFixedSize {
         get { return false; }
      }

      public abstract override bool IsSynchronized { get; }
      public abstract override int Count { get; }
      public abstract override void CopyTo(Array array, int index);
      public abstract override object SyncRoot { get; }
      #endregion

      #region IEnumerable members
      public abstract override IEnumerator GetEnumerator();
      #endregion

   }
}
