/*
 * Presents a document's mnemonics as a lazy sequence drawn from the Helper's MnemonicEnumerator.
 * Lookup needs both an applicability and a name and is passed to the Helper's FindMnemonic.
 */
using System.Collections;
using System.Collections.Generic;
using Dravarel.Adk.Internal;

namespace Dravarel.Adk
{
	public class MnemonicCollection : IEnumerable<Mnemonic>
	{
		private Document m_document;

		internal MnemonicCollection(Document doc)
		{
			m_document = doc;
		}

		#region IEnumerable Members

		public IEnumerator<Mnemonic> GetEnumerator()
		{
			MnemonicEnumerator mnemEnum = m_document.Helper.MnemonicEnumerator();
			for (Mnemonic mnem = mnemEnum.Mnemonic; mnem != null; )
			{
				Mnemonic m = mnem;
				// Advances before yielding, so the enumerator already holds the next mnemonic when
				// the caller resumes.
				mnem = mnemEnum.Next();
				yield return m;
			}
		}

		IEnumerator IEnumerable.GetEnumerator()
		{
			return GetEnumerator();
		}

		#endregion

		#region Indexer Members

		/// <summary>
		/// Both keys go to the Helper, so a name alone is not enough to find a mnemonic.
		/// </summary>
		public Mnemonic this[MnemonicApplicability applicability, string name]
		{
			get
			{
				return m_document.Helper.FindMnemonic(applicability, name);
			}
		}

		#endregion
	}
}
