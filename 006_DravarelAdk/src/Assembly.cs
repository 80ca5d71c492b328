using System;
using System.Collections.Generic;

namespace Dravarel.Adk
{
	/// <summary>
	/// A grouping of objects in a user defined coordinate system.
	/// </summary>
    public abstract class Assembly : Obj, ILayerLike, IAttributed, IObjSet, IPrimitiveSet
    {
		/// <summary>
		/// Gets a recursive collection of all the primitives in the objects contained within an object.
		/// </summary>
		/// <typeparam name="P">The primitive type.</typeparam>
		public override IEnumerable<P> GetPrimitives<P>()
		{
			// Only plain objects hold primitives. Nested assemblies are reached through the
			// descendant walk, not by recursing here.
			foreach (PlainObj obj in GetObjs<PlainObj>())
				foreach (P prim in obj.GetPrimitives<P>())
					yield return prim;
		}

		/// <summary>
		/// Returns the immediate descendants of this object.
		/// </summary>
		/// <typeparam name="O">The object type to find.</typeparam>
		/// <returns>A sequence of objects of type <typeparamref name="O" />.</returns>
		public IEnumerable<O> GetObjs<O>() where O : Obj
		{
			// Asking for Instance switches the search to instance mode, so instances are returned
			// as themselves rather than being expanded.
			return Layer.InternalGetObjs<O>(this, Internal.ObjSelectionMode.Descendant, typeof(O) == typeof(Instance) ? Internal.ObjInstanceMode.Instance : Internal.ObjInstanceMode.Primitive);
		}

		/// <summary>
		/// Collection of the child objects of this object.
		/// </summary>
		public ObjCollection Objs
		{
			get {return new ObjCollection(this.Layer, this);}
		}

		/// <summary>
		/// Factory method for creating an assembly.
		/// </summary>
		/// <param name="parent">
		/// The layer-like to create the assembly within.
		/// </param>
		/// <param name="placeBefore">
		/// The object to insert the new assembly before, or <see langword="null" /> to insert it at the end of the layer's object list.
		/// </param>
		/// <param name="ocd">
		/// The name of the object class.
		/// </param>
		/// <returns>
		/// The initialized assembly.
		/// </returns>
		public static Assembly Create(ILayerLike parent, Obj placeBefore, string ocd)
		{
			if (parent == null)
				throw new ArgumentNullException("parent");
	
			return ((Internal.ILayerLikeHelper)parent).CreateAssembly(placeBefore, ocd);
		}

		/// <summary>
		/// Copies this assembly into a new layer-like with a new handle.
		/// </summary>
		/// <param name="parent">
		/// The layer-like this object is being copied into.
		/// </param>
		/// <param name="placeBefore">
		/// The object to insert the new copy before, or <see langword="null" /> to insert it at the end of the layer's object list.
		/// </param>
		/// <remarks>
		/// This method performs a deep copy, including all attributes and descendent objects.
		/// </remarks>
		/// <returns>The new copied assembly.</returns>
		public Assembly CopyTo(ILayerLike parent, Obj placeBefore)
		{
			if (parent == null)
				throw new ArgumentNullException("parent");
	
            return ((Internal.ILayerLikeHelper)parent).CreateObj(placeBefore, this);
		}
		
		/// <summary>
		/// Applies the forward transformation to this assembly as a compound transformation.
		/// </summary>
		/// <remarks>
		/// <para>
		/// Assemblies are the only objects that may be compound transformed, because they are the only objects
		/// that determine their own coordinate systems, on which descendant objects depend.   This method
		/// may be used to transform this assembly's coordinate system, and all descendant objects, by the
		/// supplied transformation as if the transformation had been applied to each descendant as well.
		/// </para>
		/// </remarks>
		/// <param name="transformation">
		/// The <see cref="Adk.Transformation" /> to apply.
		/// </param>
		/// <seealso cref="Adk.Transformation" />
		public override void Transform(Transformation transformation)
		{
			// The checkpoint lets a failure partway through undo the axes and primitives already
			// changed, so the assembly is never left half transformed.
			using (Checkpoint cp = Document.GetCheckpoint())
			{
				try
				{
					// The assembly's own axes are transformed first, then every descendant, so the
					// whole tree keeps its relative placement.
					this.Axes = this.Axes * transformation;
					// Instance mode visits instances as objects, which transforms their axes
					// without reaching into shared content.
					foreach (Obj obj in Layer.InternalGetObjs<Obj>(this, Internal.ObjSelectionMode.Descendant, Internal.ObjInstanceMode.Instance))
					{
						obj.Axes = obj.Axes * transformation;
						PlainObj plain = obj as PlainObj;
						if (plain != null)
						{
							foreach (Primitive prim in plain.Primitives)
								prim.Transform(transformation);
						}
					}
				}
				catch
				{
					// Only a failure restores. On success the checkpoint is just disposed and the
					// changes stay.
					cp.Restore();
					throw;
				}
			}
		}
    }
}
