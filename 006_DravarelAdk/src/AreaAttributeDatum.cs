using System;
using System.Collections;
using System.Collections.Generic;
using Dravarel.Adk.Internal;

namespace Dravarel.Adk
{
	/// <summary>
	/// An attribute datum containing a list of area values.
	/// </summary>
	/// <remarks>
	/// Area attribute datums may be used in attribute definitions that declare themselves <see cref="Adk.AttributeDefinition.Scalar" /> and
	/// <see cref="MultivaluedOption.Allowed" />, or <see cref="MultivaluedOption.Assumed" />.
	/// </remarks>
	// Implements <see cref="IList" />.
	public abstract class AreaAttributeDatum : AttributeDatum, IList
	{
		#region IList Members

		/// <summary>
		/// The item at the specified index.
		/// </summary>
		public abstract double this[int index]
		{
			// Values are raw doubles. The object-typed IList members below unbox to double, so
			// passing any other boxed type throws InvalidCastException.
			get;
			set;
		}

		/// <summary>
		/// Removes the item at the specified index.
		/// </summary>
		public abstract override void RemoveAt(int index);

		/// <summary>
		/// Insert a new item at the specified index, moving existing items details at or above <paramref name="index" />
		/// up one index.
		/// </summary>
		public abstract void Insert(int index, double value);

		/// <summary>
		/// Removes this value from the list.
		/// </summary>
		public abstract void Remove(double value);

		/// <summary>
		/// Returns whether or not the list contains this value.
		/// </summary>
		public abstract bool Contains(double value);

		/// <summary>
		/// Removes all values from the list.
		/// </summary>
		public abstract override void Clear();

		/// <summary>
		/// Returns the index of the item having this value, or -1.
		/// </summary>
		public abstract int IndexOf(double value);

		/// <summary>
		/// Add the item to the list.
		/// </summary>
		public abstract int Add(double value);

		#endregion

		#region ICollection Members

		/// <summary>
		/// Always returns <see langword="false" />.
		/// </summary>
		public abstract override bool IsSynchronized { get; }

		/// <summary>
		/// Returns the number of items in this attribute datum.
		/// </summary>
		public abstract override int Count { get; }

        /// <summary>
		/// Not supported.
		/// </summary>
		/// <remarks>
		/// <para>
		/// You should use methods <see cref="AreaAttributeDatum.GetEnumerator" /> and indexer <see cref="AreaAttributeDatum.this" /> instead.
		/// </para>
		/// </remarks>
        /// <param name="array">Not supported.</param>
        /// <param name="index">Not supported.</param>
		/// <exception cref="NotSupportedException">Not supported.</exception>
		public abstract override void CopyTo(Array array, int index);

		/// <summary>
		/// Not supported.
		/// </summary>
		/// <remarks>
		/// <para>
		/// You should use methods <see cref="AreaAttributeDatum.GetEnumerator" /> and indexer <see cref="AreaAttributeDatum.this" /> instead.
		/// </para>
		/// </remarks>
		/// <exception cref="NotSupportedException">Not supported.</exception>
		public abstract override object SyncRoot { get; }

		/// <summary>
		/// Returns an enumerator that can iterate the area values.
		/// </summary>
        /// <returns>An enumerator.</returns>
		public abstract override IEnumerator GetEnumerator();

		#endregion

   
		/// <summary>
		/// Creates a new area attribute datum attached to an object.
		/// </summary>
		/// <param name="parent">The object that the attribute datum will become a child of.</param>
		/// <param name="mnemonicName">The name of the attribute.</param>
		/// <returns>The initialized datum.</returns>
		public static AreaAttributeDatum Create(IAttributed parent, string mnemonicName)
		{
			// Both arguments are checked here because the helper cast below needs a parent, and
			// the datum needs a name.
			if (parent == null)
				throw new ArgumentNullException("parent");
	
			if (mnemonicName == null)
				throw new ArgumentNullException("mnemonicName");

            // The parent must also implement the internal helper interface, or this cast throws
            // InvalidCastException.
            return ((IAttributedHelper)parent).CreateAreaAttributeDatum(mnemonicName);
        }

        /// <summary>
        /// Copies this attribute datum to a new parent.
        /// </summary>
        /// <param name="parent">The new parent.</param>
        /// <returns>The created attribute datum.</returns>
        public AreaAttributeDatum CopyTo(IAttributed parent)
        {
            if (parent == null)
                throw new ArgumentNullException("parent");
	
            // The copy is built from this datum by the new parent's helper, so it belongs to that
            // parent rather than to this one's.
            return ((IAttributedHelper)parent).CreateAttributeDatum(this);
		}
		
		/// <summary>
		/// Always returns <see langword="false" />.
		/// </summary>
        public override bool IsReadOnly
        {
            get { return false; }
        }

        /// <summary>Returns the item at the specified index (interface method).</summary>
        object IList.this[int index]
        {
            get { return this[index]; }
            // An unboxing cast needs an exact boxed double. A boxed int or float throws
            // InvalidCastException.
            set { this[index] = (double)value; }
        }
        /// <summary>Calls method <see cref="Insert(int,double)" />.</summary>
        void IList.Insert(int index, object value)
        {
            // Insert, Remove, Contains, IndexOf and Add all use the same exact unboxing cast, so
            // the same rule applies to each of them.
            Insert(index, (double)value);
        }
        /// <summary>Calls method <see cref="Remove(double)" />.</summary>
        void IList.Remove(object value)
        {
            Remove((double)value);
        }
        /// <summary>Calls method <see cref="Contains(double)" />.</summary>
        bool IList.Contains(object value)
        {
            return Contains((double)value);
        }
        /// <summary>Calls method <see cref="IndexOf(double)" />.</summary>
        int IList.IndexOf(object value)
        {
            return IndexOf((double)value);
        }
        /// <summary>Calls method <see cref="Add(double)" />.</summary>
        int IList.Add(object value)
        {
            return Add((double)value);
        }
        /// <summary>Always returns <see langword="false" />.</summary>
        public override bool IsFixedSize {get {return false;}}
	}
}
