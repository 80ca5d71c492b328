/*
 * Represents an attribute datum that holds a growable list of UI.Hit values, exposed through both
 * a typed API and the non-generic IList. Subclasses supply the storage and typed operations. This
 * class adds null-checked creation and copying through the parent's IAttributedHelper, plus
 * explicit IList members that cast object arguments to UI.Hit and forward to the typed overloads.
 * IsReadOnly and IsFixedSize both report false, so items may be added and removed through either
 * interface.
 */
using System;
using System.Collections;
using Dravarel.Adk.Internal;

namespace Dravarel.Adk
{
	public abstract class LinkAttributeDatum : AttributeDatum, IList
	{
		#region Abstract Members

		public abstract UI.Hit this[int index]
		{
			get; set;
		}

		public abstract override void RemoveAt(int index);

		public abstract void Insert(int index, UI.Hit value);

		public abstract void Remove(UI.Hit value);

		public abstract bool Contains(UI.Hit value);

		public abstract override void Clear();

		public abstract int IndexOf(UI.Hit value);

		public abstract int Add(UI.Hit value);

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
		/// Both arguments must be non-null. The parent is cast to IAttributedHelper, which throws
		/// InvalidCastException if the parent does not implement it.
		/// </summary>
		public static LinkAttributeDatum Create(IAttributed parent, string mnemonicName)
		{
			if (parent == null)
				throw new ArgumentNullException("parent");
			if (mnemonicName == null)
				throw new ArgumentNullException("mnemonicName");
			return ((IAttributedHelper)parent).CreateLinkAttributeDatum(mnemonicName);
		}

		#endregion

		#region Non-Virtual Members

		public LinkAttributeDatum CopyTo(IAttributed parent)
		{
			if (parent == null)
				throw new ArgumentNullException("parent");
			// The helper receives this datum as its source, and the result is cast back to
			// LinkAttributeDatum, so a different datum type from the helper throws
			// InvalidCastException.
			return (LinkAttributeDatum)((IAttributedHelper)parent).CreateAttributeDatum(this);
		}

		public override bool IsReadOnly
		{
			get
			{
				return false;
			}
		}

		/// <summary>
		/// Gets or sets the hit data at the specified zero-based index.
		/// </summary>
		/// <param name="index">The zero-based index of the element to get or set.</param>
		/// <returns>
		/// The hit data at the specified zero-based index.
		/// </returns>
		object IList.this[int index]
		{
			get
			{
				return this[index];
			}
			set
			{
				// An object of any type other than UI.Hit throws InvalidCastException here instead
				// of being converted.
				this[index] = (UI.Hit)value;
			}
		}

		/// <summary>
		/// This and the IList members below apply the same cast to UI.Hit before calling the typed
		/// overload, so a wrongly typed argument fails at the cast rather than inside the subclass.
		/// </summary>
		void IList.Insert(int index, object value)
		{
			Insert(index, (UI.Hit)value);
		}

		void IList.Remove(object value)
		{
			Remove((UI.Hit)value);
		}

		bool IList.Contains(object value)
		{
			return Contains((UI.Hit)value);
		}

		int IList.IndexOf(object value)
		{
			return IndexOf((UI.Hit)value);
		}

		int IList.Add(object value)
		{
			return Add((UI.Hit)value);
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
