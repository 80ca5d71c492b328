/*
 * Wraps a raw native selection pointer and a viewer window handle into a public Selection.
 */
using System;
using Dravarel.Adk;
using Dravarel.Adk.Internal;

namespace Dravarel.AdkImp
{
	/// <summary>
	/// Summary description for SelectionUtilities.
	/// </summary>
	internal class SelectionUtilities
	{
		public static unsafe Dravarel.Adk.Selection MutableWrapperToSelection(IDocumentHelper doc, IntPtr krSelection, void* hwndViewer)
		{
            // The pointer is shared through AdkNative.ShareSelection before AdkMutableSelection
            // receives it.
            return new Dravarel.Adk.Selection(new AdkMutableSelection(doc, AdkNative.ShareSelection((Selection*)krSelection.ToPointer()), (HWND__*)hwndViewer));
		}
	}
}
