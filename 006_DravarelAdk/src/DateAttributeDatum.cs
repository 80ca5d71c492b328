namespace Dravarel.Adk;


/// <summary>
///     Refers to a list of date data attached to a particular
///     object.
/// </summary>
public abstract class DateAttributeDatum : AttributeDatum, System.Collections.IList, System.Collections.ICollection,
    System.Collections.IEnumerable
{
    /// <summary>
    ///     Creates a new date attribute datum object to hold
    ///     a list of date data with a given mnemonic tag.
    /// </summary>
    /// <param name="parent">
    ///     The object this data is attached to.
    /// </param>
    /// <param name="mnemonicName">
    ///     The mnemonic tag, which must identify a date
    ///     mnemonic and must be unique among the parent
    ///     object's attributes.
    /// </param>
    public static DateAttributeDatum Create(IAttributed parent, string mnemonicName)
    {
        // Create checks both arguments here so that a null is reported under the caller's
        // parameter name before the parent is asked to build anything.
        if (parent == null)
        {
            throw new System.ArgumentNullException("parent");
        }

        if (mnemonicName == null)
        {
            throw new System.ArgumentNullException("mnemonicName");
        }

        // Every IAttributed passed in must also implement Internal.IAttributedHelper; any other
        // implementation fails this cast with InvalidCastException.
        return ((Internal.IAttributedHelper)parent).CreateDateAttributeDatum(mnemonicName);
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
    public DateAttributeDatum CopyTo(IAttributed parent)
    {
        if (parent == null)
        {
            throw new System.ArgumentNullException("parent");
        }

        // The copy is made by the new parent, not by this datum, so the target helper decides
        // whether the mnemonic name is accepted there.
        return ((Internal.IAttributedHelper)parent).CreateAttributeDatum(this);
    }

    /// <summary>
    ///     Provides a zero-based reference to an
    ///     individual date datum within a list.
    /// </summary>
    /// <value>
    ///     A reference to the specified datum.
    /// </value>
    public abstract System.DateTime this[int index] { get; set; }

    /// <summary>
    ///     Indicates whether the date list can be modified.
    /// </summary>
    /// <value>
    ///     False.  (Read only.)
    /// </value>
    public override bool IsReadOnly => false;

    /// <summary>
    /// The untyped IList indexer unboxes to System.DateTime, so a null or any other boxed type
    /// throws rather than being converted.
    /// </summary>
    object System.Collections.IList.this[int index]
    {
        get => this[index];
        // A null value fails the unbox with NullReferenceException and a boxed value of another
        // type fails with InvalidCastException; nothing is stored in either case.
        set => this[index] = (System.DateTime)value;
    }

    /// <summary>
    ///     Removes an individual date datum from a list.
    /// </summary>
    /// <param name="index">
    ///     The zero-based position within the list of the
    ///     datum to be removed.
    /// </param>
    public abstract override void RemoveAt(int index);

    /// <summary>
    ///     Inserts an individual date datum into a list.
    /// </summary>
    /// <param name="index">
    ///     The position, zero-based, within the list where
    ///     the new date datum is to be placed.
    /// </param>
    /// <param name="value">
    ///     The new date datum.
    /// </param>
    public abstract void Insert(int index, System.DateTime value);

    /// <summary>
    /// This replaces the base class's explicit Insert, which always throws, so list-style callers
    /// can insert dates through IList.
    /// </summary>
    void System.Collections.IList.Insert(int index, object value)
    {
        // Same unboxing rule as the indexer: only a boxed System.DateTime gets through.
        Insert(index, (System.DateTime)value);
    }

    /// <summary>
    ///     Removes an individual date datum from a list.
    /// </summary>
    /// <param name="value">
    ///     The date datum to be removed.
    /// </param>
    public abstract void Remove(System.DateTime value);

    /// <summary>
    /// Here the base class's always-throwing Remove is replaced so that IList callers reach the
    /// typed Remove.
    /// </summary>
    void System.Collections.IList.Remove(object value)
    {
        Remove((System.DateTime)value);
    }

    /// <summary>
    ///     Indicates whether an individual date datum is
    ///     contained in the list.
    /// </summary>
    /// <returns>
    ///     True if <c>value</c> is in the list; false if not.
    /// </returns>
    /// <param name="value">
    ///     The date datum in question.
    /// </param>
    public abstract bool Contains(System.DateTime value);

    /// <summary>
    /// Contains(object) with a null or non-date argument throws instead of returning false, unlike
    /// most IList implementations.
    /// </summary>
    bool System.Collections.IList.Contains(object value)
    {
        return Contains((System.DateTime)value);
    }

    /// <summary>
    ///     Removes all date datums from the list.
    /// </summary>
    public abstract override void Clear();

    /// <summary>
    ///     Finds the position of an individual date datum in the list.
    /// </summary>
    /// <returns>
    ///     The zero-based position of the first occurrence
    ///     of the value in question.  If the value cannot be
    ///     found in the list, returns -1.
    /// </returns>
    /// <param name="value">
    ///     The date datum to be located.
    /// </param>
    public abstract int IndexOf(System.DateTime value);

    /// <summary>
    /// IndexOf(object) also throws on null or a non-date value rather than returning -1.
    /// </summary>
    int System.Collections.IList.IndexOf(object value)
    {
        return IndexOf((System.DateTime)value);
    }

    /// <summary>
    ///     Appends a new date datum to the list.
    /// </summary>
    /// <returns>
    ///     The newly-appended datum's position within the
    ///     list (zero-based).
    /// </returns>
    /// <param name="value">
    ///     The new date datum.
    /// </param>
    public abstract int Add(System.DateTime value);

    /// <summary>
    /// Add(object) forwards the index returned by the typed Add unchanged.
    /// </summary>
    int System.Collections.IList.Add(object value)
    {
        return Add((System.DateTime)value);
    }

    /// <summary>
    ///     Indicates whether the list has a fixed size (cannot
    ///     be expanded).
    /// </summary>
    /// <value>False</value>
    public override bool IsFixedSize => false;

    /// <summary>
    ///     Indicates whether the list is synchronized.
    /// </summary>
    /// <value>
    ///     False.  (Read only.)
    /// </value>
    public abstract override bool IsSynchronized { get; }

    /// <summary>
    ///     The number of date datums in the list.
    /// </summary>
    /// <value>
    ///     The number of datums in the date list.
    /// </value>
    public abstract override int Count { get; }

    /// <summary>
    ///     Copies the list of date data into a specified array, inserting
    ///     each datum at a particular index position within the array.
    /// </summary>
    /// <remarks>
    ///     Although parameter <c>array</c> is declared as type <see cref="System.Array">System.Array</see>,
    ///     you must pass a typesafe array of date datum.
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
    ///     Retrieves an object that provides synchronized access to the list of date data.
    /// </summary>
    /// <value>
    ///     An object that may be used for synchronizing access to the list of
    ///     datums.
    /// </value>
    public abstract override object SyncRoot { get; }

    /// <summary>
    ///     Returns an enumerator for the list of date data.
    /// </summary>
    /// <returns>
    ///     A reference to an interator object, typesafe to the date attribute
    ///     datum type.
    /// </returns>
    public abstract override System.Collections.IEnumerator GetEnumerator();
}
