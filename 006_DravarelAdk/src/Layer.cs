/*
 * Defines an abstract drawing layer. Concrete subclasses supply its identity, state, attributes
 * and persistence, and the shared code here checks arguments and passes creation, opening, copying
 * and moving to the parent document's Helper. Object and primitive enumeration casts the layer
 * itself to ILayerHelper, walks its Ocd entries and then each Ocd's object enumerator, so any
 * subclass must also implement ILayerHelper or these members throw InvalidCastException. Every
 * enumeration here is a lazy iterator, so nothing is read until the caller starts iterating.
 */
using System;
using System.Collections.Generic;
using System.IO;
using Dravarel.Adk.Internal;

namespace Dravarel.Adk
{
	public abstract class Layer : IAttributed, ILayerLike, IObjSet, IPrimitiveSet
	{
		#region Abstract Members

		public abstract Document Document
		{
			get;
		}

		public abstract bool IsDeleted
		{
			get;
		}

		public abstract AttributeDatumCollection AttributeData
		{
			get;
		}

		public abstract AttributeDatum FindAttribute(string path, string mnemonic);

		public abstract Extent Extent
		{
			get;
		}

		public abstract FileState FileState
		{
			get;
		}

		public abstract bool IsModified
		{
			get;
		}

		public abstract bool IsTemporary
		{
			get;
		}

		public abstract string Label
		{
			get; set;
		}

		public abstract int LinkNumber
		{
			get;
		}

		public abstract string Name
		{
			get; set;
		}

		public abstract int HighestObjLinkNumber
		{
			get;
		}

		public abstract void Delete();

		public abstract void Disown();

		public abstract void Own();

		public abstract void PasteFrom(Stream stream, string basePathOrUri);

		public abstract void Save();

		#endregion

		#region Virtual Members

		/// <summary>
		/// Default implementation flattens two lazy loops: each PlainObj from GetObjs (instances
		/// are excluded because PlainObj is not Instance), then that object's primitives of type P.
		/// A layer with no plain objects yields nothing.
		/// </summary>
		public virtual IEnumerable<P> GetPrimitives<P>()
			where P : Primitive
		{
			foreach (PlainObj obj in GetObjs<PlainObj>())
				foreach (P pri in obj.GetPrimitives<P>())
					yield return pri;
		}

		#endregion

		#region Static Members

		/// <summary>
		/// Null parent or name throws ArgumentNullException before anything is created; the
		/// document's Helper builds the layer.
		/// </summary>
		public static Layer Create(Document parent, string name)
		{
			if (parent == null)
				throw new ArgumentNullException("parent");
			if (name == null)
				throw new ArgumentNullException("name");
			return parent.Helper.CreateLayer(name);
		}

		/// <summary>
		/// Only parent is checked; linkNumber and requiredState are passed unchanged to the Helper.
		/// </summary>
		public static Layer Open(Document parent, int linkNumber, RequiredFileState requiredState)
		{
			if (parent == null)
				throw new ArgumentNullException("parent");
			return parent.Helper.OpenLayer(linkNumber, requiredState);
		}

		#endregion

		#region Non-Virtual Members

		/// <summary>
		/// The outer loop walks the layer's Ocd entries and the inner loop walks the objects each
		/// Ocd offers for the given owner and modes. The as-cast silently skips objects that are
		/// not of type O.
		/// </summary>
		internal IEnumerable<O> InternalGetObjs<O>(ILayerLike owner, ObjSelectionMode selectionMode, ObjInstanceMode instanceMode)
			where O : Obj
		{
			ILayerHelper layerHelper = (ILayerHelper)this;
			OcdEnumerator ocdEnum = layerHelper.OcdEnumerator();
			for (Ocd ocd = ocdEnum.Ocd; ocd != null; )
			{
				IOcdHelper ocdHelper = (IOcdHelper)ocd;
				ObjEnumHelper objEnum = ocdHelper.ObjEnumHelper(owner, selectionMode, instanceMode);
				for (Obj obj = objEnum.Obj; obj != null; )
				{
					O o = obj as O;
					// The enumerator is advanced before yielding, so when the caller resumes, the
					// next object is already held and the loop only has to test it.
					obj = objEnum.NextObj();
					if (o != null)
						yield return o;
				}
				ocd = ocdEnum.NextOcd();
			}
		}

		public IEnumerable<O> GetObjs<O>()
			where O : Obj
		{
			// Instances are requested only when O is exactly Instance; any other O, Obj included,
			// uses ExcludeInstances. The owner is passed as null with All selection.
			return InternalGetObjs<O>(null,
																ObjSelectionMode.All,
																typeof(O) == typeof(Instance) ? ObjInstanceMode.IncludeInstances : ObjInstanceMode.ExcludeInstances);
		}

		public MnemonicApplicability MnemonicApplicability
		{
			get
			{
				return MnemonicApplicability.Layer;
			}
		}

		Layer ILayerLike.Layer
		{
			get
			{
				return this;
			}
		}

		public ObjCollection Objs
		{
			get
			{
				// Each read builds a new ObjCollection with this layer as both arguments, so two
				// reads give two distinct collection objects.
				return new ObjCollection(this, this);
			}
		}

		public IEnumerable<Ocd> Ocds
		{
			get
			{
				// Same Ocd walk as the outer loop of InternalGetObjs, yielding each entry until
				// the enumerator reports null.
				ILayerHelper layHelper = (ILayerHelper)this;
				OcdEnumerator ocdEnum = layHelper.OcdEnumerator();
				for (Ocd ocd = ocdEnum.Ocd; ocd != null; )
				{
					yield return ocd;
					ocd = ocdEnum.NextOcd();
				}
			}
		}

		/// <summary>
		/// Unlike MoveTo, this returns a new layer, built by the target document's CreateLayer
		/// overload that takes this layer as its source.
		/// </summary>
		public Layer CopyTo(Document parent)
		{
			if (parent == null)
				throw new ArgumentNullException("parent");
			return parent.Helper.CreateLayer(this);
		}

		/// <summary>
		/// Hands this layer to the target document's Adopt and returns nothing, so callers keep
		/// using the same reference.
		/// </summary>
		public void MoveTo(Document parent)
		{
			if (parent == null)
				throw new ArgumentNullException("parent");
			parent.Helper.Adopt(this);
		}

		#endregion
	}
}
