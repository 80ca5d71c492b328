/*
 * Creates objs in layer-like containers, each call taking a placeBefore obj, either new from an
 * OCD name, as a library instance, or from an existing obj.
 */
namespace Dravarel.Adk.Internal
{
	internal interface ILayerLikeHelper
		: IAttributedHelper
	{
		PlainObj CreatePlainObj( Obj placeBefore, string ocd );

		Assembly CreateAssembly( Obj placeBefore, string ocd );

		Instance CreateInstance( Obj placeBefore, Path libraryObjDocumentPath, string libraryObjLayerName, string libraryObjOcdName, int libraryObjLayerLinkNumber, int libraryObjLinkNumber, Axes instanceAxes );

		Obj CreateObj( Obj placeBefore, Obj existing );

		PlainObj CreateObj( Obj placeBefore, PlainObj existing );

		Instance CreateObj( Obj placeBefore, Instance existing );

		Assembly CreateObj( Obj placeBefore, Assembly existing );
	}
}
