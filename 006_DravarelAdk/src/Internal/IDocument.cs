/*
 * Declares the internal side of a document: identity, file state, modification flag, number and
 * dimension display settings, the principal window, layer descriptors found by alias and name
 * patterns or by link number, stream copy and paste, checkpoints and saving. It is disposable and
 * raises Disposed, so holders can react when it is disposed. The Description and Category
 * attributes let a property grid show and group the display settings.
 */
using System;
using System.ComponentModel;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Windows.Forms;

namespace Dravarel.Adk.Internal
{
	/// <summary>
	/// The second CopyTo overload takes the selection as an untyped IEnumerable, so any enumerable
	/// collection can be passed as it stands.
	/// </summary>
	internal interface IDocument
		: IDisposable
	{

		// 1.
		event EventHandler Disposed;

		// 2.
		ColorMap ColorMap { get; }

		// 3.
		Document Document { get; set; }

		// 4.
		string DocumentLabel { get; set; }

		// 5.
		FileState FileState { get; }

		// 6.
		Guid Guid { get; }

		// 7.
		int HighestLayerLinkNumber { get; }

		// 8.
		bool IsModified { get; }

		// 9.
		bool IsProject { get; }

		// 10.
		string Name { get; set; }

		// 11.
		Point Origin { get; set; }

		// 12.
		Window PrincipalWindow { get; }

		// 13.
		string ProjectWorkspaceLabel { get; set; }

		// 14.
		ISession Session { get; }

		// 15.
		[
		Description( "Controls whether dimensions use your Windows locale's thousands separator" ),
		Category( "Behavior" )
		]
		bool ShowThousandsSeparator { get; set; }

		// 16.
		[
		Description( "Controls whether numbers show trailing zeros to their specified precision" ),
		Category( "Behavior" )
		]
		bool ShowTrailingZeros { get; set; }

		// 17.
		string StylePath { get; set; }

		// 18.
		[
		Description( "Controls whether length dimensions use their object's own scale" ),
		Category( "Behavior" )
		]
		bool UseObjectScale { get; set; }

		// 19.
		void CopyTo( Stream stream, string basePathOrUri );

		// 20.
		void CopyTo( Stream stream, string basePathOrUri, System.Collections.IEnumerable selection );

		// 21.
		Checkpoint GetCheckpoint();

		// 22.
		IEnumerable<LayerDescriptor> GetLayerDescriptors( string aliasSearchPattern, string nameSearchPattern );

		// 23.
		LayerDescriptor GetLayerDescriptor( int linkNumber );

		// 24.
		void PasteFrom( Stream stream, string basePathOrUri );

		// 25.
		void Save();

		// 26.
		void SaveAs( string pathname );

		// 27.
		void SetPrincipalWindow( Window existing );

	}
}
