using System;
using System.Collections;
using Dravarel.Adk.Internal;

namespace Dravarel.Adk {
   /// <summary>Web URL attribute datum.</summary>
   public abstract class UrlAttributeDatum : AttributeDatum, IList {
      #region factories

      /// <summary>Creates a string attribute datum.</summary>
      /// <param name="parent">The ancestor document</param>
      /// <param name="mnemonicName">The datum's mnemonic name.</param>
      /// <returns>The attribute datum created.</returns>
      /// <exception cref="ArgumentNullException">Any argument is <see langword="null"/>.</exception>
      public static UrlAttributeDatum Create(IAttributed parent, string mnemonicName) {
         // The parent is checked first, then the name. Each null throws ArgumentNullException
         // naming that argument.
         if (parent == null)
            throw new ArgumentNullException("parent");
         if (mnemonicName == null)
            throw new ArgumentNullException("mnemonicName");
         return ((IAttributedHelper)parent).CreateUrlAttributeDatum(mnemonicName);
      }
      /// <summary>Replicate this attribute datum as a child of a given <paramref name="parent"/></summary>
      /// <param name="parent">The place to put the new attribute datum.</param>
      /// <returns>The newly created attribute datum.</returns>
      /// <exception cref="ArgumentNullException"><paramref name="parent"/> is <see langword="null"/>.</exception>
      public UrlAttributeDatum CopyTo(IAttributed parent) {
         if (parent == null)
            throw new ArgumentNullException("parent");
         // The helper receives this datum and creates a new one under the given parent. This
         // object stays where it is.
         return ((IAttributedHelper)parent).CreateAttributeDatum(this);
      }
      #endregion

      #region properties

      /// <summary>Update or fetch a value from the attribute datum.</summary>
      /// <param name="index">The zero-based index to update.</param>
      public abstract string this[int index] { get; set; }
      /// <summary>Whether entries in this collection be updated.</summary>
      /// <value><see langword="false"/> always.</value>
      public override bool IsReadOnly {
         // This always returns false, so entries may be assigned through the indexers.
         get { return false; }
      }
      object IList.this[int index] {
         get { return this[index]; }
         // A null value passes the string cast. A non-string value throws InvalidCastException.
         set { this[index] = (string)value; }
      }
      #endregion

      #region methods

      public abstract override void RemoveAt(int index);
      public abstract void Insert(int index, string value);
      public abstract void Remove(string value);
      public abstract bool Contains(string value);
      public abstract override void Clear();
      void IList.Insert(int index, object value) {
         // Untyped members forward after a string cast. A non-string argument throws
         // InvalidCastException, while null passes through.
         this.Insert(index, (string)value);
      }
      void IList.Remove(object value) {
         this.Remove((string)value);
      }
      bool IList.Contains(object value) {
         return this.Contains((string)value);
      }
      public abstract int IndexOf(string value);
      int IList.IndexOf(object value) {
         return this.IndexOf((string)value);
      }
      public abstract int Add(string value);
      int IList.Add(object value) {
         return this.Add((string)value);
      }
      #endregion

      #region ICollection members
      /// <summary>
      /// This always returns true, unlike the text and real datums.
      /// </summary>
      public override bool IsFixedSize {
         get { return true; }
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
