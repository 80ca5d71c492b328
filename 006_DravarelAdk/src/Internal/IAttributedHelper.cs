/*
 * Extends an attributed entity with a factory for each typed attribute datum, either new from a
 * mnemonic name or created from an existing datum, plus adoption of an existing datum. Each
 * create-from-existing overload returns the same concrete type it receives.
 */
namespace Dravarel.Adk.Internal
{
	internal interface IAttributedHelper : IAttributed
	{
		#region Create
		AreaAttributeDatum CreateAreaAttributeDatum( string mnemonicName );
		DateAttributeDatum CreateDateAttributeDatum( string mnemonicName );
		DoubleAttributeDatum CreateDoubleAttributeDatum( string mnemonicName );
		IntegerAttributeDatum CreateIntegerAttributeDatum( string mnemonicName );
		LengthAttributeDatum CreateLengthAttributeDatum( string mnemonicName );
		SingleAttributeDatum CreateSingleAttributeDatum( string mnemonicName );
		TextAttributeDatum CreateTextAttributeDatum( string mnemonicName );
		VolumeAttributeDatum CreateVolumeAttributeDatum( string mnemonicName );
		EnumerationAttributeDatum CreateEnumerationAttributeDatum( string mnemonicName );
		UrlAttributeDatum CreateUrlAttributeDatum( string mnemonicName );
		LinkAttributeDatum CreateLinkAttributeDatum( string mnemonicName );
		#endregion

		#region Clone=>Create
		/// <summary>
		/// C# picks this base overload only when the argument's static type is AttributeDatum; a
		/// typed argument picks the matching typed overload below.
		/// </summary>
		AttributeDatum CreateAttributeDatum( AttributeDatum existing );
		AreaAttributeDatum CreateAttributeDatum( AreaAttributeDatum existing );
		DateAttributeDatum CreateAttributeDatum( DateAttributeDatum existing );
		DoubleAttributeDatum CreateAttributeDatum( DoubleAttributeDatum existing );
		IntegerAttributeDatum CreateAttributeDatum( IntegerAttributeDatum existing );
		LengthAttributeDatum CreateAttributeDatum( LengthAttributeDatum existing );
		SingleAttributeDatum CreateAttributeDatum( SingleAttributeDatum existing );
		TextAttributeDatum CreateAttributeDatum( TextAttributeDatum existing );
		VolumeAttributeDatum CreateAttributeDatum( VolumeAttributeDatum existing );
		EnumerationAttributeDatum CreateAttributeDatum( EnumerationAttributeDatum existing );
		UrlAttributeDatum CreateAttributeDatum( UrlAttributeDatum existing );
		LinkAttributeDatum CreateAttributeDatum( LinkAttributeDatum existing );
		#endregion
		
		/// <summary>
		/// Returns nothing, unlike every create method above, each of which hands back a datum.
		/// </summary>
		void Adopt( AttributeDatum existing );
	}
}
