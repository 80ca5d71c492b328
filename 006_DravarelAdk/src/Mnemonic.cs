/*
 * Declares an abstract mnemonic identified by applicability and name, with a settable definition
 * and subclass-defined equality. Creation goes through the document Helper, and the object.Equals
 * override and the == and != operators route to the typed Equals.
 */
using System;
using Dravarel.Adk.Internal;

namespace Dravarel.Adk
{
	public abstract class Mnemonic : IEquatable<Mnemonic>
	{
		#region Abstract Members

		public abstract MnemonicApplicability Applicability
		{
			get;
		}

		public abstract MnemonicDefinition Definition
		{
			get; set;
		}

		public abstract string Name
		{
			get;
		}

		public abstract bool External
		{
			get;
		}

		public abstract void Delete();

		public abstract bool Equals(Mnemonic other);

		public abstract override int GetHashCode();

		#endregion

		#region Static Members

		/// <summary>
		/// parent and definition must be non-null, but name is not checked. The Helper first
		/// creates the mnemonic from applicability and name, then the Definition setter applies the
		/// definition. If the setter throws, the Helper call has already run.
		/// </summary>
		public static Mnemonic Create(
			Document parent,
			MnemonicApplicability applicability,
			string name,
			MnemonicDefinition definition)
		{
			if (parent == null)
				throw new ArgumentNullException("parent");
			if (definition == null)
				throw new ArgumentNullException("definition");
			Mnemonic m = parent.Helper.CreateMnemonic(applicability, name);
			m.Definition = definition;
			return m;
		}

		#endregion

		#region Virtual Members

		public override bool Equals(object obj)
		{
			return Equals(obj as Mnemonic);
		}

		#endregion

		#region Operator Members

		public static bool operator ==(Mnemonic left, Mnemonic right)
		{
			// Null equals only null. Otherwise the subclass's Equals(Mnemonic) decides, including
			// when right is null.
			if ((object)left == null)
				return (object)right == null;
			return left.Equals(right);
		}

		public static bool operator !=(Mnemonic left, Mnemonic right)
		{
			return !(left == right);
		}

		#endregion
	}
}
