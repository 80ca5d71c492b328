namespace Dravarel.Adk;


/// <summary>
///     Refers to a generic list of arbitrary data attached to a particular
///     object.  Interface <c>IList</c> is read-only and fixed-size,
///     so the list cannot be modified in any way by the user.  The
///     instances of this abstract type are typesafe.
/// </summary>
/// <seealso cref="BooleanAttributeDatum">
///     BooleanAttributeDatum
/// </seealso>
/// <seealso cref="CharacterAttributeDatum">
///     CharacterAttributeDatum
/// </seealso>
/// <seealso cref="DateAttributeDatum">DateAttributeDatum</seealso>
/// <seealso cref="DoubleAttributeDatum">DoubleAttributeDatum</seealso>
/// <seealso cref="IntegerAttributeDatum">IntegerAttributeDatum</seealso>
/// <seealso cref="StringAttributeDatum">StringAttributeDatum</seealso>
/// <seealso cref="TextAttributeDatum">TextAttributeDatum</seealso>
/// <seealso cref="Point3dAttributeDatum">Point3dAttributeDatum</seealso>
/// <seealso cref="MnemonicDatatype">MnemonicDatatype</seealso>
/// <seealso cref="IAttributed">IAttributed</seealso>
public abstract class AttributeDatum : System.Collections.IList, System.Collections.ICollection,
    System.Collections.IEnumerable
{
    /// <summary>
    ///     Provides reference to the object parent of a given attribute datum.
    /// </summary>
    /// <value>
    ///     A reference to the parent.
    /// </value>
    public abstract IAttributed Attributed { get; }

    /// <summary>
    ///     Provides reference to the document parent of a given attribute datum.
    /// </summary>
    /// <value>
    ///     A reference to the parent.
    /// </value>
    public abstract Document Document { get; }

    /// <summary>
    ///     Indicates whether the attribute datum has been deleted and the parent
    ///     document closed.
    /// </summary>
    /// <value>
    ///     <c>true</c> if the datum has been deleted or the parent
    ///     document has been closed.
    /// </value>
    public abstract bool IsDeleted { get; }

    /// <summary>
    ///     Reports a given datum's mnemonic descriptor.  This implicitly
    ///     references a mnemonic definition that must be available in the
    ///     document's mnemonic dictionary.
    /// </summary>
    /// <value>
    ///     A <c>string</c> giving the tag.
    /// </value>
    public abstract string MnemonicName { get; }

    /// <summary>
    ///     Removes all attribute data from a given object.
    /// </summary>
    public abstract void Delete();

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
    public AttributeDatum CopyTo(IAttributed parent)
    {
        // The new parent builds the copy from this datum; the type of the result depends on that
        // helper.
        if (parent == null)
        {
            throw new System.ArgumentNullException("parent");
        }

        return ((Internal.IAttributedHelper)parent).CreateAttributeDatum(this);
    }

    /// <summary>
    ///     Transfers an attribute datum to a new owner.
    /// </summary>
    /// <remarks>
    ///     This function maintains the existing mnemonic name for the moved
    ///     datum.  If the datum is moved to an object in the same document,
    ///     the mnemonic name must not conflict with any existing mnemonic
    ///     names for the new owner.
    /// </remarks>
    /// <param name="parent">
    ///     The new datum's owner.
    /// </param>
    public void MoveTo(IAttributed parent)
    {
        // MoveTo checks only for null. Name clashes and document checks are left to the adopting
        // helper.
        if (parent == null)
        {
            throw new System.ArgumentNullException("parent");
        }

        ((Internal.IAttributedHelper)parent).Adopt(this);
    }

    /// <summary>
    /// At this level every IList member that takes or returns object throws; the typed subclasses
    /// replace these with working versions.
    /// </summary>
    object System.Collections.IList.this[int index]
    {
        get => throw new System.NotSupportedException();
        set => throw new System.NotSupportedException();
    }

    /// <summary>
    ///     Indicates wether the list can be modified.
    /// </summary>
    /// <value>
    ///     True if the list cannot be modified, false if
    ///     not.  (Read only.)
    /// </value>
    public abstract bool IsReadOnly { get; }

    /// <summary>
    ///     Removes the datum at a given position from the list.
    /// </summary>
    /// <param name="index">
    ///     Index of item being removed.
    /// </param>
    public abstract void RemoveAt(int index);

    /// <summary>
    /// Inserting through IList is never supported by the base class.
    /// </summary>
    void System.Collections.IList.Insert(int index, object value)
    {
        throw new System.NotSupportedException();
    }

    void System.Collections.IList.Remove(object value)
    {
        throw new System.NotSupportedException();
    }

    /// <summary>
    /// Even queries such as Contains and IndexOf throw at this level instead of returning a result.
    /// </summary>
    bool System.Collections.IList.Contains(object value)
    {
        throw new System.NotSupportedException();
    }

    /// <summary>
    ///     Removes all data from the list.
    /// </summary>
    public abstract void Clear();

    int System.Collections.IList.IndexOf(object value)
    {
        throw new System.NotSupportedException();
    }

    /// <summary>
    /// Adding through the untyped interface always throws here.
    /// </summary>
    int System.Collections.IList.Add(object value)
    {
        throw new System.NotSupportedException();
    }

    /// <summary>
    ///     Indicates whether the list has a fixed size (cannot
    ///     be expanded).
    /// </summary>
    /// <value>
    ///     True if the list has a fixed size, false if not.
    /// </value>
    public abstract bool IsFixedSize { get; }

    /// <summary>
    ///     Indicates whether the list is synchronized.
    /// </summary>
    /// <value>
    ///     True if the list is synchronized, false if not.
    ///     This must be false for objects of this type.
    /// </value>
    public abstract bool IsSynchronized { get; }

    /// <summary>
    ///     Copies the entire homogeneous list into a specified
    ///     array, inserting each datum at a particular index
    ///     position within the array.
    /// </summary>
    /// <remarks>
    ///     Although parameter <c>array</c> is declared as type <see cref="System.Array">System.Array</see>,
    ///     you must pass a typesafe array of datums.
    /// </remarks>
    /// <param name="array">
    ///     An array to receive the datums. This must be a one-dimensional
    ///     array with zero-based indexing (i.e. <c>CopyTo(array, index)</c>
    ///     copies the entire collection beginning at position <c>index</c>
    ///     within <c>array</c>).
    /// </param>
    /// <param name="index">
    ///     The index position within <c>array</c> at which to store the first
    ///     datum.
    /// </param>
    public abstract void CopyTo(System.Array array, int index);

    /// <summary>
    ///     The number of data in the list.
    /// </summary>
    /// <value>
    ///     The number of attribute data in the list.
    /// </value>
    public abstract int Count { get; }

    /// <summary>
    ///     Retrieves an object that provides synchronized access to the list.
    /// </summary>
    /// <value>
    ///     An object that may be used for synchronizing access to the collection.
    /// </value>
    public abstract object SyncRoot { get; }

    /// <summary>
    ///     Returns an enumerator for the list of attribute datums.
    /// </summary>
    /// <returns>
    ///     A reference to an interator object, typesafe to the specific attribute
    ///     datum object type.
    /// </returns>
    public abstract System.Collections.IEnumerator GetEnumerator();
}
