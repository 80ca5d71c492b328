namespace Dravarel.Adk;


/// <summary>
///     Refers to a list of double-precision floating-point
///     data attached to a particular object.
/// </summary>
public abstract class DoubleAttributeDatum : AttributeDatum, System.Collections.IList, System.Collections.ICollection,
    System.Collections.IEnumerable
{
    /// <summary>
    ///     Creates a new double attribute datum object to hold
    ///     a list of double-precision floating-point data with a
    ///     given mnemonic tag.
    /// </summary>
    /// <param name="parent">
    ///     The object this data is attached to.
    /// </param>
    /// <param name="mnemonicName">
    ///     The mnemonic tag, which must identify a double-precision
    ///     floating-point mnemonic and must be unique among the
    ///     parent object's attributes.
    /// </param>
    public static DoubleAttributeDatum Create(IAttributed parent, string mnemonicName)
    {
        // Both arguments are checked for null before the parent is asked to create the datum.
        if (parent == null)
        {
            throw new System.ArgumentNullException("parent");
        }

        if (mnemonicName == null)
        {
            throw new System.ArgumentNullException("mnemonicName");
        }

        // The parent must implement Internal.IAttributedHelper, or the cast throws
        // InvalidCastException.
        return ((Internal.IAttributedHelper)parent).CreateDoubleAttributeDatum(mnemonicName);
    }

    /// <summary>
    ///     Copies a datum and all its attribute data to
    ///     a given object, which must both be in the same
    ///     document.
    /// </summary>
    /// <returns>
    ///     A reference to the newly-created datum.
    /// </returns>
    /// <param name="parent">
    ///     The new datum's owner.
    /// </param>
    public DoubleAttributeDatum CopyTo(IAttributed parent)
    {
        if (parent == null)
        {
            throw new System.ArgumentNullException("parent");
        }

        // The target parent makes the copy; same-document and name rules are enforced there.
        return ((Internal.IAttributedHelper)parent).CreateAttributeDatum(this);
    }

    /// <summary>
    ///     Provides a zero-based reference to an
    ///     individual double-precision floating-point
    ///     datum within a list.
    /// </summary>
    /// <value>
    ///     A reference to the specified datum.
    /// </value>
    public abstract double this[int index] { get; set; }

    /// <summary>
    ///     Indicates whether the double-precision floating-point list
    ///     can be modified.
    /// </summary>
    /// <value>
    ///     False.  (Read only.)
    /// </value>
    public override bool IsReadOnly => false;

    /// <summary>
    /// The untyped indexer accepts only a boxed double. A boxed int or float fails the unbox even
    /// though the value could be converted.
    /// </summary>
    object System.Collections.IList.this[int index]
    {
        get => this[index];
        // Setting from object throws InvalidCastException for a boxed 1 (an int); callers must
        // pass 1.0.
        set => this[index] = (double)value;
    }

    /// <summary>
    ///     Removes an individual double-precision floating-point
    ///     datum from a list.
    /// </summary>
    /// <param name="index">
    ///     The zero-based position within the list of the
    ///     datum to be removed.
    /// </param>
    public abstract override void RemoveAt(int index);

    /// <summary>
    ///     Inserts an individual double-precision floating-point
    ///     datum into a list.
    /// </summary>
    /// <param name="index">
    ///     The position, zero-based, within the list where
    ///     the new double-precision floating-point datum is to
    ///     be placed.
    /// </param>
    /// <param name="value">
    ///     The new double-precision floating-point datum.
    /// </param>
    public abstract void Insert(int index, double value);

    /// <summary>
    /// Replaces the base class's always-throwing Insert for IList callers; the exact-double
    /// unboxing rule applies.
    /// </summary>
    void System.Collections.IList.Insert(int index, object value)
    {
        Insert(index, (double)value);
    }

    /// <summary>
    ///     Removes an individual double-precision floating-point
    ///     datum from a list.
    /// </summary>
    /// <param name="value">
    ///     The double-precision floating-point datum to be
    ///     removed.
    /// </param>
    public abstract void Remove(double value);

    /// <summary>
    /// Remove(object) throws on null or on a boxed value that is not a double.
    /// </summary>
    void System.Collections.IList.Remove(object value)
    {
        Remove((double)value);
    }

    /// <summary>
    ///     Indicates whether an individual double-precision
    ///     floating-point datum is contained in the list.
    /// </summary>
    /// <returns>
    ///     True if <c>value</c> is in the list; false if not.
    /// </returns>
    /// <param name="value">
    ///     The double-precision floating-point datum in
    ///     question.
    /// </param>
    public abstract bool Contains(double value);

    /// <summary>
    /// Contains(object) throws on a non-double value rather than returning false.
    /// </summary>
    bool System.Collections.IList.Contains(object value)
    {
        return Contains((double)value);
    }

    /// <summary>
    ///     Removes all double-precision floating-point datums
    ///     from the list.
    /// </summary>
    public abstract override void Clear();

    /// <summary>
    ///     Finds the position of an individual double-precision
    ///     floating-point datum in the list.
    /// </summary>
    /// <returns>
    ///     The zero-based position of the first occurrence
    ///     of the value in question.  If the value cannot be
    ///     found in the list, returns -1.
    /// </returns>
    /// <param name="value">
    ///     The double-precision floating-point datum to be
    ///     located.
    /// </param>
    public abstract int IndexOf(double value);

    /// <summary>
    /// IndexOf(object) with a boxed int throws instead of returning -1.
    /// </summary>
    int System.Collections.IList.IndexOf(object value)
    {
        return IndexOf((double)value);
    }

    /// <summary>
    ///     Appends a new double-precision floating-point datum
    ///     to the list.
    /// </summary>
    /// <returns>
    ///     The newly-appended datum's position within the
    ///     list (zero-based).
    /// </returns>
    /// <param name="value">
    ///     The new double-precision floating-point datum.
    /// </param>
    public abstract int Add(double value);

    /// <summary>
    /// Add(object) returns the index from the typed Add unchanged.
    /// </summary>
    int System.Collections.IList.Add(object value)
    {
        return Add((double)value);
    }

    /// <summary>
    ///     Indicates whether the list has a fixed size (cannot
    ///     be expanded).
    /// </summary>
    /// <value>
    ///     False.  (Read only.)
    /// </value>
    public override bool IsFixedSize => false;

    /// <summary>
    ///     Indicates whether the list is synchronized.
    /// </summary>
    /// <value>
    ///     False.  (Read only.)
    /// </value>
    public abstract override bool IsSynchronized { get; }

    /// <summary>
    ///     The number of double-precision floating-point datums
    ///     in the list.
    /// </summary>
    /// <value>
    ///     The number of datums in the double-precision
    ///     floating-point list.
    /// </value>
    public abstract override int Count { get; }

    /// <summary>
    ///     Copies the list of double-precision floating-point data into a
    ///     specified array, inserting each datum at a particular index position
    ///     within the array.
    /// </summary>
    /// <remarks>
    ///     Although parameter <c>array</c> is declared as type <see cref="System.Array">System.Array</see>,
    ///     you must pass a typesafe array of double-precision floating-point
    ///     datum.
    /// </remarks>
    /// <param name="array">
    ///     An array to receive the attribute data.  This must be a
    ///     one-dimensional array with zero-based indexing (i.e. <c>CopyTo(array,
    ///     index)</c> copies the entire collection beginning at position <c>index</c>
    ///     within <c>array</c>).
    /// </param>
    /// <param name="index">
    ///     The index position within <c>array</c> at which to store the first
    ///     datum.
    /// </param>
    public abstract override void CopyTo(System.Array array, int index);

    /// <summary>
    ///     Retrieves an object that provides synchronized access to the list of double-precision
    ///     floating-point data.
    /// </summary>
    /// <value>
    ///     An object that may be used for synchronizing access to the list of
    ///     datums.
    /// </value>
    public abstract override object SyncRoot { get; }

    /// <summary>
    ///     Returns an enumerator for the list of double-precision floating-point data.
    /// </summary>
    /// <returns>
    ///     A reference to an interator object, typesafe to the double-precision
    ///     attribute datum type.
    /// </returns>
    public abstract override System.Collections.IEnumerator GetEnumerator();
}
