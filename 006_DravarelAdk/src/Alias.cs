using System;

namespace Dravarel.Adk
{
	/// <summary>
	/// An alias table record.
	/// </summary>
	public abstract class Alias
	{
		protected Alias() {}

		/// <summary>
		/// Delete this alias table entry.
		/// </summary>
		public abstract void Delete();

		/// <summary>
		/// The name of the alias.
		/// </summary>
		public abstract string Name {get; set;}
		/// <summary>
		/// The file system path or URI aliased by the alias.
		/// </summary>
		public abstract string PathOrUri {get; set;}
		/// <summary>
		/// Whether or not this alias expands other aliasses.
		/// </summary>
		public abstract bool Expandable {get; set;}
	
		/// <summary>
		/// Factory method for creating an alias table entry.
		/// </summary>
		/// <param name="aliases">The <see cref="AliasCollection" /> you want to create the alias in.</param>
		/// <param name="name">The name of the alias.</param>
		/// <param name="pathOrUri">The aliased path or URI.</param>
		/// <param name="expandable"><see langword="true" /> to make this alias expandable.</param>
		/// <returns>The initialized alias.</returns>
		public static Alias Create(AliasCollection aliases, string name, string pathOrUri, bool expandable)
		{
			// A collection built as always empty stands for a single-user table, so nothing may be
			// added to it.
			if (aliases.m_alwaysEmpty)
				throw new ArgumentException("single-user alias table");
		
			// The entry is created by the document helper for this collection's alias type, so it
			// lands in the table the collection reads from.
			return aliases.m_document.Helper.CreateAlias(aliases.m_aliasType, name, pathOrUri, expandable);
		}
	}
}
