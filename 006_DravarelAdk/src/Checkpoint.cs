using System;

namespace Dravarel.Adk
{
	/// <summary />
	public abstract class Checkpoint : IEquatable<Checkpoint>, IDisposable
	{
		/// <summary>
		/// A checkpoint records the document state. Restore undoes later operations, and Dispose
		/// releases the checkpoint without undoing.
		/// </summary>
		protected Checkpoint() {}

		/// <summary>Returns whether a checkpoint is available or not.</summary>
		/// <value><see langword="true" /> if this checkpoint can be restored.</value>
		public abstract bool Available { get; }
	
		/// <summary>
		/// Undo all of the operations against the document since this checkpoint was taken.
		/// </summary>
		public abstract void Restore();

		/// <inheritdoc />
		/// <exclude />
		public abstract override int GetHashCode();
		
		/// <summary />
		public abstract bool Equals(Checkpoint obj);
	
		/// <inheritdoc />
		/// <exclude />
		public override bool Equals(object obj)
		{
			return Equals(obj as Checkpoint);
		}

		/// <inheritdoc />
		/// <exclude />
		public static bool operator ==(Checkpoint left, Checkpoint right)
		{
			// Null-safe equality: two null checkpoints are equal, and one null never equals a live
			// checkpoint.
			if ((object)left == null)
				return (object)right == null;

			return left.Equals(right);
		}
	
		/// <inheritdoc />
		/// <exclude />
		public static bool operator !=(Checkpoint left, Checkpoint right)
		{ 
			return !(left == right);
		}
	
		/// <inheritdoc />
		/// <exclude />
		public abstract void Dispose();
	}
}
