namespace Dravarel.Adk;

/// <summary>
///     A document's map between color palette indices and color
///     definitions.
/// </summary>
/// <seealso cref="ColorDefinition">ColorDefinition</seealso>
/// <seealso cref="MnemonicValueInfo.Datatype">MnemonicValueInfo.Datatype</seealso>
public abstract class ColorMap
{
    /// <summary>
    ///     Provides the color definition assigned to a given color
    ///     palette index in the parent document.
    /// </summary>
    /// <remarks>
    ///     Setting this property to a color definition not already
    ///     present in the document's color palette automatically
    ///     adds it to the document's color palette.
    /// </remarks>
    /// <value>
    ///     The color definition corresponding to the specified color
    ///     palette index.
    /// </value>
    /// <param name="index">
    ///     A color palette index.  For VPF files, which are limited
    ///     to 256 colors, this parameter must be in the range
    ///     [0-255].  There is no upper limit for Solid Edge documents.
    ///     In both cases the lower limit is zero.
    /// </param>
    public abstract ColorDefinition this[int index] { get; set; }

    /// <summary>
    ///     Provides the color palette index assigned to a given color
    ///     definition.
    /// </summary>
    /// <value>
    ///     The color palette index associated with the specified color
    ///     definition.  If the color definition cannot be located in
    ///     the document's color palette, -1 is returned.
    /// </value>
    /// <param name="colorDefinition">
    ///     The color definition whose color palette index is desired.
    /// </param>
    public abstract int this[ColorDefinition colorDefinition] { get; }
}
