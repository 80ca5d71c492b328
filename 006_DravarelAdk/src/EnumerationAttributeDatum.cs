/*
 * An abstract, ordered list of int enumeration values that is also an attribute datum. Subclasses
 * supply the storage through the abstract int-typed members. The explicit object-typed IList
 * members unbox their argument to int and forward to those members. New and copied datums are
 * built by the parent, which must implement IAttributedHelper, after Create and CopyTo reject null
 * arguments.
 */
using Dravarel.Adk.Internal;
using System;

namespace Dravarel.Adk
{
	/// <summary>
	/// An attribute datum that holds an ordered list
	/// of enumeration values.
	/// </summary>
	public abstract class EnumerationAttributeDatum : AttributeDatum, System.Collections.IList
	{
		#region IList Members
		public abstract int this[int index]
		{
			get;
			set;
		}

		public abstract override void RemoveAt(int index);

		public abstract void Insert(int index, int value);

		public abstract void Remove(int value);

		public abstract bool Contains(int value);

		public abstract override void Clear();

		public abstract int IndexOf(int value);

		public abstract int Add(int value);

		#endregion

		#region ICollection Members

		public abstract override bool IsSynchronized { get; }

		public abstract override int Count { get; }

		public abstract override void CopyTo(Array array, int index);

		public abstract override object SyncRoot { get; }

		#endregion

		#region IEnumerable Members

		public abstract override System.Collections.IEnumerator GetEnumerator();

		#endregion

		/// <summary>
		/// Creates a new enumeration attribute datum with the given mnemonic
		/// on the specified parent.
		/// </summary>
		/// <param name="parent"></param>
		/// <param name="mnemonicName"></param>
		/// <returns></returns>
		public static EnumerationAttributeDatum Create(IAttributed parent, string mnemonicName)
		{
			if (parent == null)
			{
				throw new ArgumentNullException("parent");
			}

			if (mnemonicName == null)
			{
				throw new ArgumentNullException("mnemonicName");
			}

			// The cast throws InvalidCastException when the parent does not implement
			// IAttributedHelper; the parent then builds the datum under the given mnemonic.
			return ((IAttributedHelper)parent).CreateEnumerationAttributeDatum(mnemonicName);
		}

		/// <summary>
		/// Creates a copy of this datum attached to the specified parent.
		/// </summary>
		/// <param name="parent"></param>
		/// <returns></returns>
		public EnumerationAttributeDatum CopyTo(IAttributed parent)
		{
			if (parent == null)
			{
				throw new ArgumentNullException("parent");
			}

			// The parent builds the copy from this datum, so the result is attached to the given
			// parent.
			return ((IAttributedHelper)parent).CreateAttributeDatum(this);
		}

		/// <summary>
		/// Together with IsFixedSize below, this tells IList callers that values may be set, added,
		/// inserted and removed.
		/// </summary>
		public override bool IsReadOnly { get { return false; } }

		#region IList Members

		/// <summary>
		/// Each object-typed member unboxes with (int), so a null argument throws
		/// NullReferenceException and a boxed value of another type throws InvalidCastException.
		/// </summary>
		object System.Collections.IList.this[int index]
		{
			get { return this[index]; }
			set { this[index] = (int)value; }
		}

		void System.Collections.IList.Insert(int index, object value)
		{
			Insert(index, (int)value);
		}

		void System.Collections.IList.Remove(object value)
		{
			Remove((int)value);
		}

		bool System.Collections.IList.Contains(object value)
		{
			return Contains((int)value);
		}

		int System.Collections.IList.IndexOf(object value)
		{
			return IndexOf((int)value);
		}

		int System.Collections.IList.Add(object value)
		{
			return Add((int)value);
		}

		public override bool IsFixedSize { get { return false; } }

		#endregion
	}
}
