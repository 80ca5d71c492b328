/*
 * Extends the internal document with creation, adoption and opening of layers and windows, alias
 * and path resolution keyed by an integer alias type, lookup, enumeration and creation of styles,
 * materials, mnemonics and schemas, and conversion of native addresses and handles into windows,
 * objs and hits. Opening a layer or window takes a RequiredFileState, so the caller states whether
 * it needs ownership, wants it if possible, or accepts read-only.
 */
using System;
using System.Collections.Generic;
namespace Dravarel.Adk.Internal
{
	/// <summary>
	/// Finding and creating a mnemonic both need a MnemonicApplicability as well as the name.
	/// </summary>
	internal interface IDocumentHelper
		: IDocument
	{
	
		/// <summary>
		/// Enumerators are returned as named types here, whereas GetAliases returns IEnumerable.
		/// </summary>
		LayerEnumerator LayerEnumerator();
		WindowEnumerator WindowEnumerator();

		// 1.
		void Adopt( Layer existing );

		// 2.
		void Adopt( Window existing );

		// 3.
		Layer CreateLayer( string name );

		// 4.
		Layer CreateLayer( Layer existing );

		// 5.
		Window CreateWindow( string name );

		// 6.
		Window CreateWindow( string name, System.IO.Stream stream );

		// 7.
		Window CreateWindow( string name, Window existing );

		// 8.
		IEnumerable<Alias> GetAliases( int aliasType );

		// 9.
		IEnumerable<Alias> GetAliases( int aliasType, string aliasSearchPattern );

		// 10.
		Alias CreateAlias( int aliasType, string name, string pathOrUri, bool Expandable );

		// 11.
		string ResolvePath( int aliasType, Path path );

		// 12.
		Path GetPath( int aliasType, string filename, string aliasHint );

		// 13.
		Alias GetAlias( int aliasType, string name );

		// 14.
		Layer OpenLayer( int linkNumber, RequiredFileState requiredState );

		// 15.
		Window OpenWindow( string name, RequiredFileState requiredState );

		// 16.
		CharstyleEnumerator CharstyleEnumerator();

		// 17.
		Charstyle FindCharstyle( string name );

		// 18.
		LightstyleEnumerator LightstyleEnumerator();

		// 19.
		Lightstyle FindLightstyle( string name );

		// 20.
		LinestyleEnumerator LinestyleEnumerator();

		// 21.
		Linestyle FindLinestyle( string name );

		// 22.
		MaterialEnumerator MaterialEnumerator();

		// 23.
		Material FindMaterial( string name );

		// 24.
		MnemonicEnumerator MnemonicEnumerator();

		// 25.
		Mnemonic FindMnemonic( MnemonicApplicability applicability, string name );

		// 26.
		SchemaEnumerator SchemaEnumerator();

		// 27.
		Schema FindSchema( string name );

		// 28.
		Window GetWindow( UInt64 drgAddr );

		// 29.
		Obj GetObj( UInt64 objAddr );

		// 30.
		Dravarel.Adk.UI.Hit GetHit( IntPtr link );

		// 31.
		Linestyle CreateLinestyle( string name );

		// 32.
		Charstyle CreateCharstyle( string name );

		// 33.
		Mnemonic CreateMnemonic( Dravarel.Adk.MnemonicApplicability applicability, string name );

		// 34
		ISelection CreateSelection();

	}
}
