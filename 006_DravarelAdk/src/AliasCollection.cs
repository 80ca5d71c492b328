using System.Collections.Generic;
using System.Collections;

namespace Dravarel.Adk
{
	/// <summary>
	/// A collection of alias table entries.
	/// </summary>
	public class AliasCollection : IEnumerable<Alias>
	{
		internal Document m_document;
		internal int m_aliasType;
		internal bool m_alwaysEmpty;
		
		/// <summary>
		/// The alias type selects which table every call goes to. When alwaysEmpty is true,
		/// enumeration yields nothing and Alias.Create throws.
		/// </summary>
		internal AliasCollection(Document document, int aliasType, bool alwaysEmpty)
		{
			m_document = document;
			m_aliasType = aliasType;
			m_alwaysEmpty = alwaysEmpty;
		}

		/// <summary>
		/// Indexer that retrieves entries by name.
		/// </summary>
		/// <param name="aliasName">The alias name to look up.</param>
		/// <returns>An <see cref="Alias" /> object or null.</returns>
		public Alias this[string aliasName] { get { return m_document.Helper.GetAlias(m_aliasType, aliasName); } }

		/// <summary>
		/// Resolve the file system path given a relative path.
		/// </summary>
		/// <param name="path">The <see cref="Path" /> object containing the filename, alias hint and hint directories.</param>
		/// <returns>A file system path or null.</returns>
		public string Resolve(Path path)
		{
			return m_document.Helper.ResolvePath(m_aliasType, path);
		}
	
		/// <summary>
		/// Takes a fully qualified or relative filename and returns the corresponding relative path within the alias table.
		/// </summary>
		/// <param name="filename">A fully qualified or relative filename.</param>
		/// <param name="aliasHint">An alias hint, or null.</param>
		/// <returns>A <see cref="Path" /> object.</returns>
		public Path GetPath(string filename, string aliasHint)
		{
			return m_document.Helper.GetPath(m_aliasType, filename, aliasHint);
		}
		
		#region IEnumerable<Alias> Members
        /// <summary>
        /// Enumerator for this collection.
        /// </summary>
        /// <returns>An <see cref="Alias"/> enumerator object.</returns>
		public IEnumerator<Alias> GetEnumerator()
		{
			// An always-empty collection stops here without calling the helper at all.
			if (m_alwaysEmpty)
				yield break;
		
			// The helper is asked again on every enumeration, so each pass sees the table as it is
			// at that moment.
			foreach (Alias a in m_document.Helper.GetAliases(m_aliasType))
				yield return a;
		}

		#endregion

		#region IEnumerable Members

		/// <summary>
		/// The non-generic enumerator reuses the generic one, so the empty-table rule applies to
		/// both.
		/// </summary>
		IEnumerator IEnumerable.GetEnumerator()
		{
			return GetEnumerator();
		}

		#endregion
	}
}
