/*
 * Declares an abstract named lightstyle whose equality and hash code come from subclasses. The
 * object.Equals override and the == and != operators all route to the typed Equals.
 */
using System;

namespace Dravarel.Adk
{
	public abstract class Lightstyle : IEquatable<Lightstyle>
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

		public abstract bool Equals(Lightstyle other);

		public abstract override int GetHashCode();

		#endregion

		#region Virtual Members

		public override bool Equals(object obj)
		{
			return Equals(obj as Lightstyle);
		}

		#endregion

		#region Operator Members

		/// <summary>
		/// Null equals only null. For a non-null left, the subclass's Equals(Lightstyle) decides,
		/// including when right is null, because object.Equals passes a non-Lightstyle argument
		/// through as null.
		/// </summary>
		public static bool operator ==(Lightstyle left, Lightstyle right)
		{
			if ((object)left == null)
				return (object)right == null;
			return left.Equals(right);
		}

		public static bool operator !=(Lightstyle left, Lightstyle right)
		{
			return !(left == right);
		}

		#endregion
	}
}
