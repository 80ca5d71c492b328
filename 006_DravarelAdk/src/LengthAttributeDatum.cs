/*
 * Represents an attribute datum that holds a growable list of double values, exposed through both
 * a typed API and the non-generic IList. Subclasses supply the storage and typed operations. This
 * class adds null-checked creation and copying through the parent's IAttributedHelper, plus
 * explicit IList members that unbox object arguments to double and forward to the typed overloads.
 * IsReadOnly and IsFixedSize both report false, so IList callers may add, insert and remove items.
 */
using System;
using System.Collections;
using Dravarel.Adk.Internal;

namespace Dravarel.Adk
{
	public abstract class LengthAttributeDatum : AttributeDatum, IList
	{
		#region Abstract Members

		public abstract double this[int index]
		{
			get; set;
		}

		public abstract override void RemoveAt(int index);

		public abstract void Insert(int index, double value);

		public abstract void Remove(double value);

		public abstract bool Contains(double value);

		public abstract override void Clear();

		public abstract int IndexOf(double value);

		public abstract int Add(double value);

		public abstract override bool IsSynchronized
		{
			get;
		}

		public abstract override int Count
		{
			get;
		}

		public abstract override void CopyTo(Array array, int index);

		public abstract override object SyncRoot
		{
			get;
		}

		public abstract override IEnumerator GetEnumerator();

		#endregion

		#region Static Members

		/// <summary>
		/// Both arguments must be non-null. The parent is then cast to IAttributedHelper, so a
		/// parent that does not implement it throws InvalidCastException.
		/// </summary>
		public static LengthAttributeDatum Create(IAttributed parent, string mnemonicName)
		{
			if (parent == null)
				throw new ArgumentNullException("parent");
			if (mnemonicName == null)
				throw new ArgumentNullException("mnemonicName");
			return ((IAttributedHelper)parent).CreateLengthAttributeDatum(mnemonicName);
		}

		#endregion

		#region Non-Virtual Members

		public LengthAttributeDatum CopyTo(IAttributed parent)
		{
			if (parent == null)
				throw new ArgumentNullException("parent");
			// The helper receives this datum as its source, and the result is cast back to
			// LengthAttributeDatum, which throws InvalidCastException if the helper returns a
			// different datum type.
			return (LengthAttributeDatum)((IAttributedHelper)parent).CreateAttributeDatum(this);
		}

		public override bool IsReadOnly
		{
			get
			{
				return false;
			}
		}

		/// <summary>
		/// Gets or sets the display length at the specified zero-based index.
		/// </summary>
		/// <param name="index">The zero-based index of the element to get or set.</param>
		/// <returns>
		/// The display length at the specified zero-based index.
		/// </returns>
		object IList.this[int index]
		{
			get
			{
				return this[index];
			}
			set
			{
				// This is an unboxing cast, so only a boxed double is accepted. A boxed int such
				// as 3 throws InvalidCastException rather than becoming 3.0, and null throws
				// NullReferenceException.
				this[index] = (double)value;
			}
		}

		/// <summary>
		/// This and the IList members below apply the same unboxing cast to double before calling
		/// the typed overload, so they share its rules on int, float and null arguments.
		/// </summary>
		void IList.Insert(int index, object value)
		{
			Insert(index, (double)value);
		}

		void IList.Remove(object value)
		{
			Remove((double)value);
		}

		bool IList.Contains(object value)
		{
			return Contains((double)value);
		}

		int IList.IndexOf(object value)
		{
			return IndexOf((double)value);
		}

		int IList.Add(object value)
		{
			return Add((double)value);
		}

		#endregion

		#region Fixed Size Members

		public override bool IsFixedSize
		{
			get
			{
				return false;
			}
		}

		#endregion
	}
}
