namespace Dravarel.Adk
{
	/// <summary>
	/// FindAttribute takes a null path to mean the main institution and a null mnemonic to mean any
	/// enabled one.
	/// </summary>
	public interface IAttributed
	{
		// 1.
		Document Document { get; }

		// 2.
		bool IsDeleted { get; }

		// 3.
		AttributeDatumCollection AttributeData { get; }

		// 4.
		MnemonicApplicability MnemonicApplicability { get; }

		// 5.
		/// <summary>
		/// Finds a data institution in this attributed entity
		/// </summary>
		/// <param name="path">Semicolon-delimited sequence of data institution names, <see langword="null"/> for "main"</param>
		/// <param name="mnemonic">The mnemonic name of the attribute to be found, or <see langword="null"/> for any enabled mnemonic</param>
		/// <returns>The first matching attribute datum, or <see langword="null"/> if none found</returns>
		AttributeDatum FindAttribute( string path, string mnemonic );

	}
}
