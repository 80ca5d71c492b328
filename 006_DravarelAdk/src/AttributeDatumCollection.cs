namespace Dravarel.Adk;


/// <summary>
///     Refers to the list of attributes (data sets) attached to a drawing
///     object.
/// </summary>
public abstract class AttributeDatumCollection : System.Collections.IEnumerable, System.Collections.ICollection
{
    /// <summary>
    ///     Finds the attribute dataset identified by a given mnemonic name
    ///     in a collection.
    /// </summary>
    /// <value>
    ///     A reference to the named attribute.  If the the collection contains
    ///     no attributed with the specified name, returns <c>null</c>.
    /// </value>
    public abstract AttributeDatum this[string mnemonicName] { get; }

    /// <summary>
    ///     Returns an enumerator that iterates over the attribute datums in
    ///     the collection.
    /// </summary>
    /// <returns>
    ///     The resulting enumerator.  This will enumerate
    ///     attribute datum objects of various classes.
    /// </returns>
    public abstract System.Collections.IEnumerator GetEnumerator();

    /// <summary>
    ///     The number of attribute datums in the collection.
    /// </summary>
    /// <value>
    ///     An <c>int</c> giving the number of entries in the collection.
    /// </value>
    public abstract int Count { get; }

    /// <summary>
    ///     Indicates whether the collection is synchronized.
    /// </summary>
    /// <value>
    ///     False.  (Read only.)
    /// </value>
    public abstract bool IsSynchronized { get; }

    /// <summary>
    ///     Retrieves an object that provides synchronized access to the collection
    /// </summary>
    /// <value>
    ///     An object that may be used for synchronizing access to the collection.
    /// </value>
    public abstract object SyncRoot { get; }

    /// <summary>
    ///     Copies the entire collection to a specified array, inserting each
    ///     datum at a particular index position within the array.
    /// </summary>
    /// <param name="array">
    ///     An array to receive the attribute datums.  This must be a one-dimensional
    ///     array with zero-based indexing (i.e. <c>CopyTo(array, index)</c> copies the
    ///     entire collection beginning at position <c>index</c> within <c>array</c>).
    /// </param>
    /// <param name="index">
    ///     The index position within <c>array</c> at which to store the first
    ///     datum.
    /// </param>
    public abstract void CopyTo(System.Array array, int index);
}
