/*
 * Declares how primitives are made and placed. Six kinds can be built from geometry, copied, or
 * built from XML, and an existing primitive can be adopted. Every member that creates or adopts a
 * primitive takes placeBefore, the primitive the result goes in front of.
 */
namespace Dravarel.Adk.Internal {
    internal interface IPlainObjHelper : IAttributedHelper {
        PrimitiveEnumHelper PrimitiveEnumHelper();

        /// <summary>
        /// The six geometry-based creators each return their own primitive type. Raster, OLE and
        /// photo primitives are located by three corners: bottom left, bottom right and top left.
        /// </summary>
        LinePrimitive CreateLinePrimitive(
            Primitive placeBefore, Polyline polyline, string linestyleName);

        TextPrimitive CreateTextPrimitive(Primitive placeBefore,
            RichString text, string charstyleName, Point origin, Justification justification);

        ClumpPrimitive CreateClumpPrimitive(Primitive placeBefore,
            Polyface pf, string materialName, string linestyleName, bool createExtraPrimitives);

        RasterPrimitive CreateRasterPrimitive(Primitive placeBefore, Path path,
            Point bottomLeft, Point bottomRight, Point topLeft, RasterTransparency transparency);

        OlePrimitive CreateOlePrimitive(
            Primitive placeBefore, Point bottomLeft, Point bottomRight, Point topLeft);

        PhotoPrimitive CreatePhotoPrimitive(
            Primitive placeBefore, Path windowDocumentPath, Path windowPath, View view,
            Point bottomLeft, Point bottomRight, Point topLeft);

        /// <summary>
        /// The overload is chosen by the static type of toCopy. A TextPrimitive held in a Primitive
        /// variable therefore binds here and comes back typed only as Primitive.
        /// </summary>
        Primitive CreatePrimitive(Primitive toCopy, Primitive placeBefore);
        ClumpPrimitive CreatePrimitive(ClumpPrimitive toCopy, Primitive placeBefore);
        LinePrimitive CreatePrimitive(LinePrimitive toCopy, Primitive placeBefore);
        OlePrimitive CreatePrimitive(OlePrimitive toCopy, Primitive placeBefore);
        PhotoPrimitive CreatePrimitive(PhotoPrimitive toCopy, Primitive placeBefore);
        RasterPrimitive CreatePrimitive(RasterPrimitive toCopy, Primitive placeBefore);
        TextPrimitive CreatePrimitive(TextPrimitive toCopy, Primitive placeBefore);

        /// <summary>
        /// The XML creators return the type their name states, whatever the xml string holds.
        /// </summary>
        ClumpPrimitive CreateXmlClumpPrimitive(Primitive placeBefore, string xml);
        LinePrimitive CreateXmlLinePrimitive(Primitive placeBefore, string xml);
        OlePrimitive CreateXmlOlePrimitive(Primitive placeBefore, string xml);
        PhotoPrimitive CreateXmlPhotoPrimitive(Primitive placeBefore, string xml);
        RasterPrimitive CreateXmlRasterPrimitive(Primitive placeBefore, string xml);
        TextPrimitive CreateXmlTextPrimitive(Primitive placeBefore, string xml);

        /// <summary>
        /// Adopt takes an existing primitive rather than making a new one, placing it before
        /// placeBefore.
        /// </summary>
        void Adopt(Primitive toAdopt, Primitive placeBefore);
    }
}
