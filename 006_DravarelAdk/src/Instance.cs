namespace Dravarel.Adk;


/// <summary>
///     An object of this type is an instance of another object defined
///     in a library document.  An instance object locates the source
///     object definition with:
/// <list type="bullet">
///             <item>
///                 <description>the alias, path, and name of the containing library;</description>
///             </item>
///             <item>
///                 <description>the name of the layer object within the
///document that actually contains the source
///object;</description>
///             </item>
///             <item>
///                 <description>the link number of the library document's
///layer object (in case there are multiple
///layers with the same name); and
/// </description>
///             </item>
///             <item>
///                 <description>the link number of the source object
///itself since names of objects are not
///unique within a document.</description>
///             </item>
///         </list>
///     <p>
///         If the location cannot be resolved, the context of the query
///         (<see cref="Dravarel.ADK.GeneralObj.Obj">GeneralObj.Obj</see>()
///         or <see cref="Dravarel.ADK.GeneralObj.GetPrimitives">GeneralObj.GetPrimitives</see>())
///         determines whether a list or enumerator exception
///         will result.
///
///     </p>
/// </summary>
/// <remarks>
///     <p>
///         Documents and folios can create instances objects, but the
///         functions to do so require that the objects used to specify
///         the parent document and the source document come from
///         the same session.
///
///     </p>
///     <p>
///         Note that any object principal can be the source object
///         of an instance object.  The term "principal" refers to
///         anything that can be the source of a copy-paste operation,
///         and includes raster objects and reference objects as well
///         as "instance" and "const" objects defined in class
///         <see cref="Dravarel.ADK.PlainObj">PlainObj</see>.  However,
///         instance objects themselves cannot serve as the source of
///         an instance.
///
///     </p>
///     <p>
///         Note that instance objects of all types have no direct
///         primitive members.  The function class that defines the
///         corresponding member functions is noted below along with
///         other documentation.
///     </p>
/// </remarks>
/// <seealso cref="GeneralObj">GeneralObj</seealso>
public abstract class Instance : Obj
{
    /// <summary>
    ///     The pathname of the library containing the source object.
    /// </summary>
    /// <value>
    ///     A pathname and alias component.
    /// </value>
    public abstract Path LibraryObjDocumentPath { get; set; }

    /// <summary>
    ///     The link number of the layer containing the source object.
    /// </summary>
    /// <value>
    ///     A 32-bit signed integer.  The value zero is not legal and
    ///     will cause any effort to link with the instance's referent
    ///     to fail.  The value -1 is legal but its use is strongly
    ///     discouraged.
    /// </value>
    public abstract int LibraryObjLayerLinkNumber { get; set; }

    /// <summary>
    ///     The ICA name of the layer containing the source object.
    /// </summary>
    /// <value>
    ///     An ICA name, possibly empty but not null.
    /// </value>
    public abstract string LibraryObjLayerName { get; set; }

    /// <summary>
    ///     The link number of the source object's definition in the
    ///     library document containing it.
    /// </summary>
    /// <value>
    ///     A 32-bit signed integer.  The value zero is not legal and
    ///     will cause any effort to link with the instance's referent
    ///     to fail.  The value -1 is legal but its use is strongly
    ///     discouraged because it prevents the SHOWINSTANCE command
    ///     from distinguishing between multiple source objects with
    ///     the same name.
    /// </value>
    public abstract int LibraryObjLinkNumber { get; set; }

    /// <summary>
    ///     The ICA name of the source object.
    /// </summary>
    /// <value>
    ///     An ICA name.  Must not be null.
    /// </value>
    public abstract string LibraryObjOcdName { get; set; }

    /// <summary>
    ///     Retrieves the definition of the instance's source object.
    /// </summary>
    /// <remarks>
    ///     If the source cannot be located or has no definition in
    ///     corresponding library document, the result is an null
    ///     list.
    /// </remarks>
    /// <returns>
    ///     The source object (if any).
    /// </returns>
    public abstract Obj LibraryObj();

    /// <summary>
    ///     Retrieves the transformed components of the instance's
    ///     source object.
    /// </summary>
    /// <remarks>
    ///     Produces an ordered list of primitives and the ordered
    ///     list of the primitives' owners (in the family tree of
    ///     the source object).  Primitives are returned with respect
    ///     to the coordinate systems of their owners.  Therefore,
    ///     getting and setting the AxesTransformation of a primitive's
    ///     owner with refer to the same coordinate system used by
    ///     the primitive.
    /// </remarks>
    /// <returns>
    ///     The source object (if any).
    /// </returns>
    public abstract Obj Obj();

    /// <summary>
    ///     Retrieves an enumerator for the collection of primitives
    ///     within the source object.
    /// </summary>
    /// <remarks>
    ///     When an instance's source contains nested instances,
    ///     the enumerator will traverse the entire structure and
    ///     cache informaton about all the primitives encountered.
    ///     When the enumerator is positioned on a primitive, parent
    ///     instance's transformation is used to position the
    ///     primitive properly on the display.
    /// </remarks>
    /// <returns>
    ///     A reference to an object that implements
    ///     <c>System.Collections.IEnumerator</c>.  The object returned
    ///     may be safely cast to the static return type given by the
    ///     type parameter.
    /// </returns>
    public override System.Collections.Generic.IEnumerable<P> GetPrimitives<P>()
    {
        // Enumerating goes through the resolved source object, so when Obj() cannot locate a
        // source the failure comes from Obj() and no primitives are returned.
        return Obj().GetPrimitives<P>();
    }

    /// <summary>
    ///     Creates a new OLE-coded instance object.
    /// </summary>
    /// <returns>
    ///     A reference to the newly-created object.
    /// </returns>
    /// <param name="parent">
    ///     The parent layer on which the instance is to be created.
    /// </param>
    /// <param name="placeBefore">
    ///     Where to put the instance in the z-order of the parent layer.
    ///     If null, the instance is placed at the end (i.e. above all
    ///     other objects) of the parent layer but below any raster
    ///     overlay in the parent layer.
    /// </param>
    /// <param name="libraryObjDocumentPath">
    ///     The pathname of the library containing the source object.
    /// </param>
    /// <param name="libraryObjLayerName">
    ///     The name of the layer containing the source object.
    /// </param>
    /// <param name="libraryObjOcdName">
    ///     The name of the source object.
    /// </param>
    /// <param name="libraryObjLayerLinkNumber">
    ///     The link number of the layer containing the source object.  See
    ///     <see cref="Dravarel.ADK.Instance.LibraryObjLayerLinkNumber">
    /// 		LibraryObjLayerLinkNumber</see>.
    /// </param>
    /// <param name="libraryObjLinkNumber">
    ///     The link number of the source object.  See <see cref="Dravarel.ADK.Instance.LibraryObjLinkNumber">
    /// 		LibraryObjLinkNumber</see>.
    /// </param>
    /// <param name="instanceAxes">
    ///     Describes the coordinate transformation from the coordinate
    ///     system of its parent layer the the coordinate system inside
    ///     the instance object.
    /// </param>
    public static Instance Create(ILayerLike parent, Obj placeBefore, Path libraryObjDocumentPath,
        string libraryObjLayerName, string libraryObjOcdName, int libraryObjLayerLinkNumber, int libraryObjLinkNumber,
        Axes instanceAxes)
    {
        // The path, layer name and object name must not be null; the two link numbers and the axes
        // are not checked here.
        if (parent == null)
        {
            throw new System.ArgumentNullException("parent");
        }

        if (libraryObjDocumentPath == null)
        {
            throw new System.ArgumentNullException("libraryObjDocumentPath");
        }

        if (libraryObjLayerName == null)
        {
            throw new System.ArgumentNullException("libraryObjLayerName");
        }

        if (libraryObjOcdName == null)
        {
            throw new System.ArgumentNullException("libraryObjOcdName");
        }

        // placeBefore may be null and is passed on as it is; the parent must implement
        // Internal.ILayerLikeHelper.
        return ((Internal.ILayerLikeHelper)parent).CreateInstance(placeBefore, libraryObjDocumentPath, libraryObjLayerName, libraryObjOcdName,
            libraryObjLayerLinkNumber, libraryObjLinkNumber, instanceAxes);
    }

    /// <summary>
    ///     Create a copy of an instance object that is identical
    ///     to the original in all respects.
    /// </summary>
    /// <returns>
    ///     A reference to the newly-created instance object.
    /// </returns>
    /// <param name="parent">The parent layer to which the object is to be copied.
    /// </param>
    /// <param name="placeBefore">
    ///     Where to put the copy in the z-order of the parent layer.  If null,
    ///     the copied object is placed above all other objects on the parent
    ///     layer.
    /// </param>
    public Instance CopyTo(ILayerLike parent, Obj placeBefore)
    {
        if (parent == null)
        {
            throw new System.ArgumentNullException("parent");
        }

        // The parent layer makes the copy through CreateObj, the same call used for other objects.
        return ((Internal.ILayerLikeHelper)parent).CreateObj(placeBefore, this);
    }

    /// <summary>
    ///     Mutates an instance object by concatenating a coordinate
    ///     system transformation onto its AxesTransformation.
    /// </summary>
    /// <remarks>
    /// 	<p>
    ///         Note that when instances are moved around within one
    ///         document, or between documents, paths contained in
    ///         instance objects get rewritten.
    /// 	</p>
    /// </remarks>
    /// <param name="transformation">Transformation to be applied.
    /// </param>
    public override void Transform(Transformation transformation)
    {
        // The new transformation is applied after the existing axes, in the order of the *
        // operator on Axes and Transformation.
        Axes = Axes * transformation;
    }
}
