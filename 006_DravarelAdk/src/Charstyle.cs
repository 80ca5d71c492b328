using System;

namespace Dravarel.Adk
{
	/// <summary>
	/// A style of characters.
	/// </summary>
	public abstract class Charstyle : IEquatable<Charstyle>
	{
        /// <summary>
        /// The charstyle's name.
        /// </summary>
        public abstract string Name { get; }

		/// <summary>
		/// Charstyle definition
		/// </summary>
		public abstract CharstyleDefinition Definition { get; set; }
	
		/// <summary />
		public abstract bool External { get; }

        /// <summary>Deletes this style.</summary>
		public abstract void Delete();

		/// <summary>
		/// Factory method for creating a charstyle.
		/// </summary>
		/// <param name="parent">The document to create the charstyle within.</param>
		/// <param name="name">The name of the charstyle.</param>
		/// <param name="definition">A <see cref="CharstyleDefinition" /> which defines the charstyle.</param>
		/// <returns>The initialized <see cref="Charstyle" />.</returns>
		public static Charstyle Create(Document parent, string name, CharstyleDefinition definition)
		{
			if (parent == null)
				throw new ArgumentNullException("parent");

			// The charstyle is created by name first, then given its definition. If the definition
			// setter throws, a charstyle with no definition is left in the document.
			Charstyle charstyle = parent.Helper.CreateCharstyle(name);
			charstyle.Definition = definition;
			return charstyle;
		}
		
		/// <summary>Compares two instances of this object for equality.</summary>
		/// <param name="other">The other Charstyle to compare with this one.</param>
		/// <returns><see langword="true" /> if charstyles are equal</returns>
		public abstract bool Equals(Charstyle other);
	
		/// <inheritdoc />
		/// <exclude />
		public abstract override int GetHashCode();

		/// <inheritdoc />
		/// <exclude />
		public override bool Equals(object obj)
		{
			// A non-Charstyle argument becomes null, which the abstract Equals must treat as
			// unequal.
			return Equals(obj as Charstyle);
		}

        /// <summary>
        /// Tests the equality of two charstyle objects.
        /// </summary>
        /// <param name="left">A second <see cref="Charstyle" /> object.</param>
        /// <param name="right">A first <see cref="Charstyle" /> object.</param>
        public static bool operator ==(Charstyle left, Charstyle right)
        {
            // The null test uses a cast to object, so it does not call this operator again. Two
            // nulls count as equal.
            if ((object)left == null)
                return (object)right == null;
            return left.Equals(right);
        }

        /// <summary>
        /// Tests for inequality of two charstyles.
        /// </summary>
        /// <param name="left">A second <see cref="Charstyle" /> object.</param>
        /// <param name="right">A first <see cref="Charstyle" /> object.</param>
        public static bool operator !=(Charstyle left, Charstyle right)
        {
            return !(left == right);
        }
	}
}
