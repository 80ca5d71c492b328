namespace Dravarel.Adk;

/// <summary>
///     Refers to a collection of Solid Edge documents.  Read-only.
/// </summary>
[System.ComponentModel.TypeConverter(typeof(System.ComponentModel.CollectionConverter))]
public abstract class DocumentCollection : System.Collections.IEnumerable, System.Collections.ICollection
{
    /// <summary>
    ///     Indexes into a collection of documents.
    /// </summary>
    /// <value>
    ///     The specified document.
    /// </value>
    public abstract Document this[int docIndex] { get; }

    /// <summary>
    ///     Finds a document in a collection by document name.
    /// </summary>
    /// <value>
    ///     The specified document.
    /// </value>
    public abstract Document this[string docName] { get; }

    /// <summary>
    ///     Returns an enumerator for the collection of documents.
    /// </summary>
    /// <returns>
    ///     A reference to an interator object, typesafe to the document
    ///     object type.
    /// </returns>
    public abstract System.Collections.IEnumerator GetEnumerator();

    /// <summary>
    ///     The number of documents in the collection.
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
    ///     Retrieves an object that provides synchronized access to the collection of documents.
    /// </summary>
    /// <value>
    ///     An object that may be used for synchronizing access to the
    ///     collection of document objects.
    /// </value>
    public abstract object SyncRoot { get; }

    /// <summary>
    ///     Copies the entire collection of documents to a specified
    ///     array, inserting each document at a particular index
    ///     position within the array.
    /// </summary>
    /// <param name="array">
    ///     An array to receive the documents. This must be a one-dimensional
    ///     array with zero-based indexing (i.e.  <c>CopyTo(array, index)</c>
    ///     copies the entire collection beginning at position <c>index</c>
    ///     within <c>array</c>).
    /// </param>
    /// <param name="index">
    ///     The index position within <c>array</c> at which to store the first
    ///     document.
    /// </param>
    public abstract void CopyTo(System.Array array, int index);
}
