/*
 * Declares an abstract named material whose equality and hash code come from subclasses. The
 * object.Equals override and the == and != operators all route to the typed Equals.
 */
using System;

namespace Dravarel.Adk
{
	public abstract class Material : IEquatable<Material>
	{
		#region Abstract Members

		public abstract string Name
		{
			get;
		}

		public abstract bool External
		{
			get;
		}

		public abstract void Delete();

		public abstract bool Equals(Material other);

		public abstract override int GetHashCode();

		#endregion

		#region Virtual Members

		public override bool Equals(object obj)
		{
			return Equals(obj as Material);
		}

		#endregion

		#region Operator Members

		public static bool operator ==(Material left, Material right)
		{
			// Null equals only null. Otherwise the subclass's Equals(Material) decides, including
			// when right is null.
			if ((object)left == null)
				return (object)right == null;
			return left.Equals(right);
		}

		public static bool operator !=(Material left, Material right)
		{
			return !(left == right);
		}

		#endregion
	}
}
