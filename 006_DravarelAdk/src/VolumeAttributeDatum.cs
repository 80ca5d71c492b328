using System;
using System.Collections.Generic;
using Dravarel.Adk.Internal;

namespace Dravarel.Adk
{
	/// <summary>Represents volume attributes.</summary>
    /// <remarks>In order to modify this type, make a copy of the datum, make changes to that, remove the original datum, and add the modified datum.</remarks>
	public abstract class VolumeAttributeDatum : AttributeDatum, System.Collections.IList
    {
        #region System.Collections.IList Members
        /// <summary>
        /// The non-generic members unbox to double. A boxed value of another type, such as an int,
        /// throws InvalidCastException, and null throws NullReferenceException.
        /// </summary>
        object System.Collections.IList.this[int index]
        {
            get { return this[index]; }
            // Assignment goes through the typed indexer, so range checks and other rules are left
            // to the derived type.
            set { this[index] = (double)value; }
        }
        void System.Collections.IList.Insert(int index, object value) { this.Insert(index, (double)value); }
        void System.Collections.IList.Remove(Object value) { this.Remove((double)value); }
        bool System.Collections.IList.Contains(object value) { return this.Contains((double)value); }
		int System.Collections.IList.IndexOf(object value) { return this.IndexOf((double)value); }
        /// <summary>
        /// This forwards to the typed Add, and its return value is passed back unchanged.
        /// </summary>
        int System.Collections.IList.Add(object value) { return this.Add((double)value); }
		#endregion

		#region override accessors
        /// <summary>This member returns <see langword="false"/>.</summary>
		public override bool IsReadOnly { get { return false; } }
        /// <summary>This member returns <see langword="false"/>.</summary>
		public override bool IsFixedSize { get { return false; } }
		#endregion

		#region concrete members
        /// <summary>Creates a <see cref="VolumeAttributeDatum"/>, of the specified type, for a given parent.</summary>
		/// <param name="parent">The parent of the datum.</param>
		/// <param name="mnemonicName">The mnemonic name of the datum.</param>
		/// <returns>The newly created datum.</returns>
		/// <exception cref="System.ArgumentNullException"><paramref name="parent"/> is null.</exception> 
		/// <exception cref="System.ArgumentNullException"><paramref name="mnemonicName"/> is null.</exception> 
        /// <seealso cref="VolumeAttributeDatum.CopyTo"/>
        public static VolumeAttributeDatum Create(IAttributed parent, string mnemonicName)
        {
            // Both arguments are checked before the cast, so null gives ArgumentNullException
            // rather than a cast or null-reference error.
            if (parent == null) { throw new ArgumentNullException("parent"); }
            if (mnemonicName == null) { throw new ArgumentNullException("mnemonicName"); }
            // Creation is delegated to the parent. A parent that does not implement
            // IAttributedHelper throws InvalidCastException here.
            return ((IAttributedHelper)parent).CreateVolumeAttributeDatum(mnemonicName);
        }

        /// <summary>Copy the data from a section to the given parent.</summary>
        /// <param name="parent">The parent of the datum.</param>
		/// <returns>The newly created datum.</returns>
		/// <exception cref="System.ArgumentNullException"><paramref name="parent"/> is null.</exception> 
        /// <seealso cref="VolumeAttributeDatum.Create"/>
        public VolumeAttributeDatum CopyTo(IAttributed parent)
        {
            if (parent == null) { throw new ArgumentNullException("parent"); }
            // The copy is built by the target parent from this datum; this instance is not
            // attached to the new parent.
            return ((IAttributedHelper)parent).CreateAttributeDatum(this);
        }
		#endregion

        #region abstract members

		#region IList Members
        /// <summary>See <see cref="System.Collections.IList"/>.</summary>
		public new abstract double this[int index] { get; set; }
        /// <summary>See <see cref="System.Collections.IList"/>.</summary>
        /// <exception cref="System.NotSupportedException">This <see cref="System.Collections.IList"/> is read-only.<br/><i>-or-</i><br/>This <see cref="System.Collections.IList"/> has a fixed size.</exception>
        /// <exception cref="System.ArgumentOutOfRangeException"><paramref name="index"/> is not a valid index in the <see cref="System.Collections.IList"/>.</exception>
        public abstract override void RemoveAt(int index);
        /// <summary>See <see cref="System.Collections.IList"/>.</summary>
		/// <exception cref="System.NotSupportedException">This <see cref="System.Collections.IList"/> is read-only.<br/><i>-or-</i><br/>This <see cref="System.Collections.IList"/> has a fixed size.</exception>
        public abstract void Insert(int index, double value);
        /// <summary>See <see cref="System.Collections.IList"/>.</summary>
        /// <exception cref="System.NotSupportedException">This <see cref="System.Collections.IList"/> is read-only.<br/><i>-or-</i><br/>This <see cref="System.Collections.IList"/> has a fixed size.</exception>
        public abstract void Remove(double value);
        /// <summary>See <see cref="System.Collections.IList"/>.</summary>
        public abstract bool Contains(double value);
		/// <summary>See <see cref="System.Collections.IList"/>.</summary>
		/// <exception cref="System.NotSupportedException">This <see cref="System.Collections.IList"/> is read-only.<br/><i>-or-</i><br/>This <see cref="System.Collections.IList"/> has a fixed size.</exception>
		public abstract override void Clear();
        /// <summary>See <see cref="System.Collections.IList"/>.</summary>
        public abstract int IndexOf(double value);
        /// <summary>See <see cref="System.Collections.IList"/>.</summary>
        /// <exception cref="System.NotSupportedException">This <see cref="System.Collections.IList"/> is read-only.<br/><i>-or-</i><br/>This <see cref="System.Collections.IList"/> has a fixed size.</exception>
        public abstract int Add(double value);
		#endregion
		
		#region ICollection Members
        /// <summary>See <see cref="System.Collections.ICollection"/>.</summary>
		public abstract override bool IsSynchronized { get; }
        /// <summary>See <see cref="System.Collections.ICollection"/>.</summary>
		public abstract override int Count { get; }
        /// <summary>See <see cref="System.Collections.ICollection"/>.</summary>
		/// <exception cref="System.ArgumentNullException"><paramref name="array"/> is <see langword="null"/> (<code>Nothing</code> in Visual Basic&#174;).</exception>
		/// <exception cref="System.ArgumentException">The number of elements in this <see cref="System.Collections.ICollection"/> is greater than the available space from <paramref name="index"/> to the end <paramref name="array"/>.</exception>
		/// <exception cref="System.ArgumentOutOfRangeException"><paramref name="index"/> is less than 0.</exception>
		public abstract override void CopyTo(System.Array array, int index);
        /// <summary>See <see cref="System.Collections.ICollection"/>.</summary>
		public abstract override Object SyncRoot { get; }
        /// <summary>See <see cref="System.Collections.ICollection"/>.</summary>
		public abstract override System.Collections.IEnumerator GetEnumerator();
		#endregion

        #endregion
    }
}
