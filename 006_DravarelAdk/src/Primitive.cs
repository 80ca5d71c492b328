namespace Dravarel.Adk;


/// <summary>
///     Located within layers, primitives describe one-dimensional figures
///     and textual strings, and make up the lowest level "objects" in
///     a drawing.  In this context, an "object" is a drawing element
///     that has some arbitrary shape and some finite position in space.
///     It may also have finite extent (i.e. "bounding box").
///
/// </summary>
/// <remarks>
///     <para>
///         All primitives, with the exception of <see cref="XPlainString">
/// 			XPlainString</see> objects, have an underlying dimensionality
///         of one.  For the purposes of dimensioning, alignment, and
///         copying, primitives may have any actual dimensions (or, for
///         that matter, no dimensions).
///
/// 	</para>
///     <para>
///         The coordinate system for a primitive is always relative
///         to its owner object.  Within the scope of a function body,
///         owner objects are defined within the body.  Otherwise the
///         function must use the appropriate method to walk up the
///         family tree or define its own object tree.
/// 	</para>
///     <para>
///         Note that a function can gain unexpected access to primitive
///         data by making use of references to objects deep within
///         an instance object structure.  In many cases drawings will
///         have some instance structure so you should avoid creating
///         functions with unnecessary assumptions.
///     </para>
/// </remarks>
///  In a component object model, primitives aren't components.
///
/// <seealso cref="AttributeDatum">AttributeDatum</seealso>
/// <seealso cref="PlainObj">PlainObj</seealso>
/// <seealso cref="Point3dAttributeDatum">Point3dAttributeDatum</seealso>
/// <seealso cref="ArcPrimitive">ArcPrimitive</seealso>
/// <seealso cref="CircularArcPrimitive">CircularArcPrimitive</seealso>
/// <seealso cref="ConicArcPrimitive">ConicArcPrimitive</seealso>
/// <seealso cref="EllipticArcPrimitive">EllipticArcPrimitive</seealso>
/// <seealso cref="HyperbolicArcPrimitive">HyperbolicArcPrimitive</seealso>
/// <seealso cref="ParabolicArcPrimitive">ParabolicArcPrimitive</seealso>
/// <seealso cref="CircularArcPrimitive">CircularArcPrimitive</seealso>
/// <seealso cref="EllipticArcPrimitive">EllipticArcPrimitive</seealso>
/// <seealso cref="HyperbolicArcPrimitive">HyperbolicArcPrimitive</seealso>
/// <seealso cref="ParabolicArcPrimitive">ParabolicArcPrimitive</seealso>
/// <seealso cref="CurvePrimitive">CurvePrimitive</seealso>
/// <seealso cref="ArcPrimitive">ArcPrimitive</seealso>
/// <seealso cref="CircularArcPrimitive">CircularArcPrimitive</seealso>
/// <seealso cref="EllipticArcPrimitive">EllipticArcPrimitive</seealso>
/// <seealso cref="HyperbolicArcPrimitive">HyperbolicArcPrimitive</seealso>
/// <seealso cref="ParabolicArcPrimitive">ParabolicArcPrimitive</seealso>
/// <seealso cref="CircularArcPrimitive">CircularArcPrimitive</seealso>
/// <seealso cref="EllipticArcPrimitive">EllipticArcPrimitive</seealso>
/// <seealso cref="HyperbolicArcPrimitive">HyperbolicArcPrimitive</seealso>
/// <seealso cref="ParabolicArcPrimitive">ParabolicArcPrimitive</seealso>
/// <seealso cref="ElbowPrimitive">ElbowPrimitive</seealso>
/// <seealso cref="ImplementationSpecificLayout">
///     ImplementationSpecificLayout
/// </seealso>
/// <seealso cref="MarkupPrimitive">MarkupPrimitive</seealso>
/// <seealso cref="ConditionalString">ConditionalString</seealso>
/// <seealso cref="MultilineString">MultilineString</seealso>
/// <seealso cref="XPlainString">XPlainString</seealso>
/// <seealso cref="OcdString">OcdString</seealso>
/// <seealso cref="Point3dString">Point3dString</seealso>
/// <seealso cref="DimensionPrimitive">DimensionPrimitive</seealso>
/// <seealso cref="HBracketPrimitive">HBracketPrimitive</seealso>
/// <seealso cref="LinearDimensionPrimitive">LinearDimensionPrimitive</seealso>
/// <seealso cref="VBracketPrimitive">VBracketPrimitive</seealso>
/// <seealso cref="FastenerPrimitive">FastenerPrimitive</seealso>
/// <seealso cref="FlagNotePrimitive">FlagNotePrimitive</seealso>
/// <seealso cref="CurvePrimitive">CurvePrimitive</seealso>
/// <seealso cref="SplinePrimitive">SplinePrimitive</seealso>
/// <seealso cref="LinearElementPrimitive">
///     LinearElementPrimitive
/// </seealso>
/// <seealso cref="LinePrimitive">LinePrimitive</seealso>
/// <seealso cref="OrdinateDimensionPrimitive">OrdinateDimensionPrimitive</seealso>
/// <seealso cref="PointPrimitive">PointPrimitive</seealso>
/// <seealso cref="PolylinePrimitive">PolylinePrimitive</seealso>
/// <seealso cref="TableEntryPrimitive">TableEntryPrimitive</seealso>
/// <seealso cref="RaggedPrimitiveSet">RaggedPrimitiveSet</seealso>
public abstract class Primitive : IAttributed
{
    /// <summary>
    ///     References the attributes attached to a primitive.
    /// </summary>
    /// <value>
    ///     Access to the collection of all active attribute
    ///     data associated with this object (see <see cref="Dravarel.ADK.AttributeDatumCollection">
    /// 		AttributeDatumCollection</see>).
    /// </value>
    public abstract AttributeDatumCollection AttributeData { get; }

    /// <summary>
    ///     Provides reference to the document parent of a given primitive object.
    /// </summary>
    /// <value>
    ///     A reference to the enclosing <see cref="Document">Document</see>.
    /// </value>
    public abstract Document Document { get; }

    /// <summary>
    ///     Indicates whether this primitive has been deleted.
    /// </summary>
    /// <value>
    ///     True if this primitive has been deleted; false if not.
    /// </value>
    public abstract bool IsDeleted { get; }

    /// <summary>
    ///     Provides reference to the layer document parent of a given
    ///     primitive object.
    /// </summary>
    /// <value>
    ///     A reference to the enclosing <see cref="Layer">Layer</see>.
    /// </value>
    public abstract Layer Layer { get; }

    /// <summary>
    ///     Provides reference to the object parent of a given primitive.
    /// </summary>
    /// <value>
    ///     A refence to the enclosing <see cref="PlainObj">PlainObj</see>.
    /// </value>
    public abstract PlainObj Obj { get; }

    /// <summary>
    ///     The value of the color of a primitive.
    /// </summary>
    public abstract ColorDefinition ColorDefinition { get; set; }

    /// <summary>
    ///     The bounding box of a primitive.
    /// </summary>
    public abstract Extent Extent { get; }

    /// <summary>
    ///     Determines if a primitive has been mirrored.
    /// </summary>
    /// <value>
    ///     True if mirrored, false if not mirrored.
    /// </value>
    public abstract bool IsMirrored { get; }

    /// <summary>
    ///     Used within a library document, gives the link number that an
    ///     instance object would use to identify this primitive within
    ///     the library. A variable of type int that identifies the link
    ///     number.
    /// </summary>
    /// <value>This is the link number.</value>
    public abstract int LinkNumber { get; }

    /// <summary>
    ///     Finds an attribute dataset in a primitive (i.e. locates an
    ///     attribute dataset attached to the primitive).
    /// </summary>
    /// <returns>
    ///     A reference to the index-THtype attribute, where <c>t</c>,
    ///     <c>i</c>, and <c>d</c> indicate the attribute type, if
    ///     any, and the attribute's pathname, if any, the attribute's
    ///     sole data value if THtype is Xstring, Xchar, or Xbool,
    ///     and the attribute data type if THtype is Xvalue.  Returns
    ///     null if there is no attribute matching the type given by
    ///     this object's static return type.
    /// </returns>
    /// <param name="path">
    ///     The pathname used by the desired attribute.  In "V3" terms,
    ///     this is the very first column in any hexadecimal dump of
    ///     the graphics data.
    /// </param>
    /// <param name="mnemonic">
    ///     Names the desired attribute, as determined from the mnemonics
    ///     defined in a document.
    /// </param>
    public abstract AttributeDatum FindAttribute(string path, string mnemonic);

    /// <summary>
    ///     Remove a primitive object from its parent.
    /// </summary>
    /// <remarks>
    ///     After calling this function, any attempt to access the removed object
    ///     results in a <c>DeletedRecordException</c>.
    /// </remarks>
    public abstract void Delete();

    /// <summary>
    ///     Mutates a primitive by concatenating a coordinate system
    ///     transformation with its geometry.
    /// </summary>
    /// <param name="transformation">
    ///     Transformation to be applied.
    /// </param>
    public abstract void Transform(Transformation transformation);

    /// <summary>
    ///     Mutates a primitive by concatenating the inverse of a coordinate
    ///     system transformation with its geometry.
    /// </summary>
    /// <param name="transformation">
    ///     Transformation to be applied.
    /// </param>
    public abstract void InverseTransform(Transformation transformation);

    /// <summary>
    ///     A constant.  The appropriate value for a mnemonic's Applicability
    ///     for a primitive object, namely Primitive.
    /// </summary>
    /// <value>Primitive</value>
    public MnemonicApplicability MnemonicApplicability => MnemonicApplicability.Primitive;

    /// <summary>
    ///     Create a copy of a primitive object that is identical to
    ///     the original in all respects.
    /// </summary>
    /// <remarks>
    ///     The copy's position within the z-order of the new parent is
    ///     determined by parameter <c>placeBefore</c>, which specifies
    ///     another child of the same new parent or null (meaning the new
    ///     object is created above all existing children of the new parent).
    /// </remarks>
    /// <returns>
    ///     A reference to the newly-created primitive object.
    /// </returns>
    /// <param name="parent">
    ///     The parent container into which this primitive is to be copied.
    /// </param>
    /// <param name="placeBefore">
    ///     Another child of the new parent (or null).
    /// </param>
    public Primitive CopyTo(PlainObj parent, Primitive placeBefore)
    {
        // placeBefore is not checked here; the new parent checks whether it is one of its
        // children.
        if (parent == null)
        {
            throw new System.ArgumentNullException("parent");
        }

        // The parent must be a PlainObj that implements Internal.IPlainObjHelper.
        return ((Internal.IPlainObjHelper)parent).CreatePrimitive(this, placeBefore);
    }

    /// <summary>
    ///     Transfers a primitive to a new owner, censoring dimension
    ///     datasets, text strings, and attribute datasets as necessary.
    /// </summary>
    /// <remarks>
    ///     In order to remain within the bounds placed by Solid Edge's
    ///     Integrated Component Architecture (ICA), the new owner of a
    ///     <see cref="TextualPrimitive">TextualPrimitive</see> referencing text defined
    ///     in the parent document must be in the same document
    ///     as the textual primitive itself.  If the new owner is in
    ///     a different document, any links to text defined in the old
    ///     parent document are removed.
    ///     <p>
    ///         New owners of dimension primitives must be in the same
    ///         document as the dimension primitive itself.  If a move
    ///         to a difference document is requested, any dataset whose
    ///         purpose is dimensioning will be stripped from the object.
    ///     </p>
    ///
    /// </remarks>
    /// <param name="parent">
    ///     References the new owner of this object.
    /// </param>
    /// <param name="placeBefore">
    ///     Another child of the new parent (or null, indicating its to be
    ///     placed at the end among children of the new parent object).
    /// </param>
    public void MoveTo(PlainObj parent, Primitive placeBefore)
    {
        if (parent == null)
        {
            throw new System.ArgumentNullException("parent");
        }

        // placeBefore must already be a child of the target parent; one owned by another object is
        // rejected before any change is made.
        if (placeBefore != null && (object)placeBefore.Obj != (object)parent)
        {
            // The exception message names both parameters, since either one may be the wrong one.
            throw new System.ArgumentOutOfRangeException("parent placeBefore");
        }

        // Moving a primitive in front of itself does nothing, which keeps the adopting helper from
        // seeing a self-reference.
        if ((object)this == (object)placeBefore)
        {
            return;
        }

        ((Internal.IPlainObjHelper)parent).Adopt(this, placeBefore);
    }
} // Primitive
