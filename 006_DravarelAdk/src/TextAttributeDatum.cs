using System;
using System.Collections;
using Dravarel.Adk.Internal;

namespace Dravarel.Adk {
   /// <summary>
   /// This is a list of strings. It is also readable and writable as a single string through Text.
   /// </summary>
   [System.ComponentModel.Description("Represent a MicroGDS text attribute datum object")]
   public abstract class TextAttributeDatum : AttributeDatum, IList {
      #region factories

      /// <summary>Creates a text attribute datum.</summary>
      /// <param name="parent">The new object's ancestor.</param>
      /// <param name="mnemonicName">The datum's mnemonic name</param>
      /// <returns>The attribute datum created.</returns>
      /// <exception cref="ArgumentNullException">Any argument is <see langword="null"/>.</exception>
      public static TextAttributeDatum Create(IAttributed parent, string mnemonicName) {
         // The parent is checked before the name. Each null gets its own ArgumentNullException
         // naming that argument.
         if (parent == null)
            throw new ArgumentNullException("parent");
         if (mnemonicName == null)
            throw new ArgumentNullException("mnemonicName");
         return ((IAttributedHelper)parent).CreateTextAttributeDatum(mnemonicName);
      }
      /// <summary>Replicate this attribute datum as a child of a given <paramref name="parent"/></summary>
      /// <param name="parent">The place to put the new attribute datum.</param>
      /// <returns>The newly created attribute datum.</returns>
      /// <exception cref="ArgumentNullException"><paramref name="parent"/> is <see langword="null"/>.</exception>
      public TextAttributeDatum CopyTo(IAttributed parent) {
         if (parent == null)
            throw new ArgumentNullException("parent");
         // This resolves to the helper's CreateAttributeDatum overload for text datums, producing
         // a new object under the parent.
         return ((IAttributedHelper)parent).CreateAttributeDatum(this);
      }

      #endregion

      #region properties

      /// <summary>Update or fetch a value from the attribute datum.</summary>
      /// <param name="index">The zero-based index to update.</param>
      public abstract string this[int index] { get; set; }
      /// <summary>Whether entries in this collection be updated.</summary>
      public override bool IsReadOnly {
         // This always returns false, so the list is mutable through both typed and IList members.
         get { return false; }
      }
      /// <summary>Set or get the value as a string.</summary>
      public abstract string Text { get; set; }
      object IList.this[int index] {
         get { return this[index]; }
         // A null value casts to a null string without error. A non-string value throws
         // InvalidCastException.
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
         // Untyped calls forward to the typed abstract members after a string cast. A non-string
         // argument throws InvalidCastException, while null passes through.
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
      /// This always returns false, so the size may change through Add, Insert and RemoveAt.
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
