/*
 * Declares an abstract named linestyle with a settable definition and subclass-defined equality.
 * Creation is passed to the document Helper, and the object.Equals override and the == and !=
 * operators route to the typed Equals.
 */
using System;
using Dravarel.Adk.Internal;

namespace Dravarel.Adk
{
	public abstract class Linestyle : IEquatable<Linestyle>
	{
		#region Abstract Members

		public abstract string Name
		{
			get;
		}

		public abstract LinestyleDefinition Definition
		{
			get; set;
		}

		public abstract bool External
		{
			get;
		}

		public abstract void Delete();

		public abstract bool Equals(Linestyle other);

		public abstract override int GetHashCode();

		#endregion

		#region Static Members

		/// <summary>
		/// Creation happens in two steps: the Helper first creates a linestyle from the name, then
		/// the Definition setter applies the definition. If the setter throws, the exception
		/// surfaces after the Helper call has already run. Neither name nor definition is
		/// null-checked here.
		/// </summary>
		public static Linestyle Create(Document parent, string name, LinestyleDefinition definition)
		{
			if (parent == null)
				throw new ArgumentNullException("parent");
			Linestyle l = parent.Helper.CreateLinestyle(name);
			l.Definition = definition;
			return l;
		}

		#endregion

		#region Virtual Members

		public override bool Equals(object obj)
		{
			return Equals(obj as Linestyle);
		}

		#endregion

		#region Operator Members

		/// <summary>
		/// Null equals only null. Otherwise the subclass's Equals(Linestyle) decides, including
		/// when right is null.
		/// </summary>
		public static bool operator ==(Linestyle left, Linestyle right)
		{
			if ((object)left == null)
				return (object)right == null;
			return left.Equals(right);
		}

		public static bool operator !=(Linestyle left, Linestyle right)
		{
			return !(left == right);
		}

		#endregion
	}
}
