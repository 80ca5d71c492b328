namespace Dravarel.Adk;


/// <summary>
///     Refers to a list of integers attached to a particular
///     object.
/// </summary>
public abstract class IntegerAttributeDatum : AttributeDatum, System.Collections.IList, System.Collections.ICollection,
    System.Collections.IEnumerable
{
    /// <summary>
    ///     Creates a new integer attribute datum object to hold
    ///     a list of integers with a given mnemonic tag.
    /// </summary>
    /// <param name="parent">
    ///     The object this data is attached to.
    /// </param>
    /// <param name="mnemonicName">
    ///     The mnemonic tag, which must identify an integer mnemonic
    ///     and must be unique among the parent object's attributes.
    /// </param>
    public static IntegerAttributeDatum Create(IAttributed parent, string mnemonicName)
    {
        // The parent and the mnemonic name are both checked for null before the create call is
        // made.
        if (parent == null)
        {
            throw new System.ArgumentNullException("parent");
        }

        if (mnemonicName == null)
        {
            throw new System.ArgumentNullException("mnemonicName");
        }

        // The cast fails with InvalidCastException for an IAttributed that does not also implement
        // the internal helper.
        return ((Internal.IAttributedHelper)parent).CreateIntegerAttributeDatum(mnemonicName);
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
    public IntegerAttributeDatum CopyTo(IAttributed parent)
    {
        if (parent == null)
        {
            throw new System.ArgumentNullException("parent");
        }

        // The copy is made by the target's helper, which applies the mnemonic uniqueness rule.
        return ((Internal.IAttributedHelper)parent).CreateAttributeDatum(this);
    }

    /// <summary>
    ///     Provides a zero-based reference to an
    ///     individual integer datum within a list.
    /// </summary>
    /// <value>
    ///     A reference to the specified datum.
    /// </value>
    public abstract int this[int index] { get; set; }

    /// <summary>
    ///     Indicates whether the integer list can be modified.
    /// </summary>
    /// <value>
    ///     False.  (Read only.)
    /// </value>
    public override bool IsReadOnly => false;

    /// <summary>
    /// The untyped indexer accepts only a boxed int; a boxed long or short throws
    /// InvalidCastException.
    /// </summary>
    object System.Collections.IList.this[int index]
    {
        get => this[index];
        set => this[index] = (int)value;
    }

    /// <summary>
    ///     Removes an individual integer datum from a list.
    /// </summary>
    /// <param name="index">
    ///     The zero-based position within the list of the
    ///     datum to be removed.
    /// </param>
    public abstract override void RemoveAt(int index);

    /// <summary>
    ///     Inserts an individual integer datum into a list.
    /// </summary>
    /// <param name="index">
    ///     The position, zero-based, within the list where
    ///     the new integer datum is to be placed.
    /// </param>
    /// <param name="value">
    ///     The new integer datum.
    /// </param>
    public abstract void Insert(int index, int value);

    /// <summary>
    /// This is the working IList.Insert for integer lists; a null value throws.
    /// </summary>
    void System.Collections.IList.Insert(int index, object value)
    {
        Insert(index, (int)value);
    }

    /// <summary>
    ///     Removes an individual integer datum from a list.
    /// </summary>
    /// <param name="value">
    ///     The integer datum to be removed.
    /// </param>
    public abstract void Remove(int value);

    /// <summary>
    /// Removing through IList needs a boxed int, or the unbox throws.
    /// </summary>
    void System.Collections.IList.Remove(object value)
    {
        Remove((int)value);
    }

    /// <summary>
    ///     Indicates whether an individual integer datum is
    ///     contained in the list.
    /// </summary>
    /// <returns>
    ///     True if <c>value</c> is in the list; false if not.
    /// </returns>
    /// <param name="value">
    ///     The integer datum in question.
    /// </param>
    public abstract bool Contains(int value);

    /// <summary>
    /// A non-int argument throws here instead of giving false.
    /// </summary>
    bool System.Collections.IList.Contains(object value)
    {
        return Contains((int)value);
    }

    /// <summary>
    ///     Removes all integer datums from the list.
    /// </summary>
    public abstract override void Clear();

    /// <summary>
    ///     Finds the position of an individual integer datum in the list.
    /// </summary>
    /// <returns>
    ///     The zero-based position of the first occurrence
    ///     of the value in question.  If the value cannot be
    ///     found in the list, returns -1.
    /// </returns>
    /// <param name="value">
    ///     The integer datum to be located.
    /// </param>
    public abstract int IndexOf(int value);

    /// <summary>
    /// IndexOf(object) with null throws NullReferenceException on the unbox.
    /// </summary>
    int System.Collections.IList.IndexOf(object value)
    {
        return IndexOf((int)value);
    }

    /// <summary>
    ///     Appends a new integer datum to the list.
    /// </summary>
    /// <returns>
    ///     The newly-appended datum's position within the
    ///     list (zero-based).
    /// </returns>
    /// <param name="value">
    ///     The new integer datum.
    /// </param>
    public abstract int Add(int value);

    /// <summary>
    /// Add(object) passes the typed Add's index back to the caller.
    /// </summary>
    int System.Collections.IList.Add(object value)
    {
        return Add((int)value);
    }

    /// <summary>
    ///     Indicates whether the list has a fixed size (cannot
    ///     be expanded).
    /// </summary>
    /// <value>False.</value>
    public override bool IsFixedSize => false;

    /// <summary>
    ///     Indicates whether the list is synchronized.
    /// </summary>
    /// <value>
    ///     False.  (Read only.)
    /// </value>
    public abstract override bool IsSynchronized { get; }

    /// <summary>
    ///     The number of integer datums in the list.
    /// </summary>
    /// <value>
    ///     The number of datums in the integer list.
    /// </value>
    public abstract override int Count { get; }

    /// <summary>
    ///     Copies the list of integer data into a specified
    ///     array, inserting each datum at a particular index position
    ///     within the array.
    /// </summary>
    /// <remarks>
    ///     Although parameter <c>array</c> is declared as type <see cref="System.Array">System.Array</see>,
    ///     you must pass a typesafe array of integer datum.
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
    ///     Retrieves an object that provides synchronized access to the list of integer data.
    /// </summary>
    /// <value>
    ///     An object that may be used for synchronizing access to the list of
    ///     datums.
    /// </value>
    public abstract override object SyncRoot { get; }

    /// <summary>
    ///     Returns an enumerator for the list of integer data.
    /// </summary>
    /// <returns>
    ///     A reference to an interator object, typesafe to the integer
    ///     attribute datum type.
    /// </returns>
    public abstract override System.Collections.IEnumerator GetEnumerator();
}
