/*
 * Implements the record-backed members of the object wrappers (plain objects, assemblies,
 * instances, classes) and the enumerators over objects, classes and primitives, all by reading and
 * writing named properties on records of an AdkDocument. ObjParts holds what the three object
 * wrappers share: axes packed as 13 numbers, the class an object sits in (its parent Ocd record,
 * found or made by name within the owner), and moves between owners or documents that also keep
 * link numbers unique within a layer. Each wrapper keeps a document, a record and a parent, and
 * MoveTo replaces all three because a move into another document gives the object a new record.
 * The enumerators gather record numbers when built and wrap each one only when it is reached.
 */
using System;
using System.Collections.Generic;
using AdkKernel;
using Dravarel.Adk;
using Dravarel.Adk.Internal;

namespace Dravarel.AdkImp
{
	/// <summary>
	/// What object records share: axes (origin, scale, x, y and z axes: 13 numbers), their class
	/// (the Ocd record they sit under, by name, within their owner) and moves between owners.
	/// </summary>
	internal static class ObjParts
	{
		/// <summary>
		/// Reads the 13 numbers in the order origin x y z, scale, then the x, y and z axes with
		/// three numbers each. A record with fewer than 13, such as one whose axes were never set,
		/// gives a default Axes instead of failing on a short array.
		/// </summary>
		internal static Axes GetAxes(AdkDocument document, ulong rec)
		{
			double[] a = document.GetNumbers(rec, "axes");
			return a.Length < 13 ? new Axes() : new Axes(new Point(a[0], a[1], a[2]), a[3],
				new Vector(a[4], a[5], a[6]), new Vector(a[7], a[8], a[9]), new Vector(a[10], a[11], a[12]));
		}

		/// <summary>
		/// Writes in the same order GetAxes reads, so a[3] is always the scale. A null value throws
		/// before anything is written.
		/// </summary>
		internal static void SetAxes(AdkDocument document, ulong rec, Axes x)
		{
			if (x == null)
				throw new ArgumentNullException("value");
			document.SetNumbers(rec, "axes", x.Origin.X, x.Origin.Y, x.Origin.Z, x.Scale, x.XAxis.X, x.XAxis.Y, x.XAxis.Z,
				x.YAxis.X, x.YAxis.Y, x.YAxis.Z, x.ZAxis.X, x.ZAxis.Y, x.ZAxis.Z);
		}

		/// <summary>
		/// The class name is the name of the parent Ocd record. A parent without a name gives an
		/// empty string, never null.
		/// </summary>
		internal static string OcdName(AdkDocument document, ulong rec)
		{
			return document.GetText(document.ParentOf(rec), "name") ?? "";
		}

		/// <summary>The class record of this name under the owner record, made when missing.</summary>
		internal static ulong OcdRecord(AdkDocument document, ulong ownerRec, string name)
		{
			if (name == null)
				throw new ArgumentNullException("value");
			// FindChild answers ulong.MaxValue when no child matches, and a class is made only on
			// that answer. A second call with the same name finds the first record, so no
			// duplicate is made. The new class record is placed with position 0, after the owner's
			// other classes.
			ulong rec = document.FindChild(ownerRec, RecKind.Ocd, "name", name);
			if (rec == ulong.MaxValue)
			{
				rec = document.NewRecord(ownerRec, RecKind.Ocd, 0);
				document.SetText(rec, "name", name);
			}
			return rec;
		}

		/// <summary>Puts the object under the class of this name within its owner.</summary>
		internal static void SetOcdName(AdkDocument document, ulong rec, string name)
		{
			// The owner is the grandparent: the object's parent is its Ocd record, and that
			// record's parent is the layer or assembly. The object goes last in the class of the
			// new name, and the class record it leaves is not removed here.
			document.MoveRecord(rec, OcdRecord(document, document.ParentOf(document.ParentOf(rec)), name), 0);
		}

		/// <summary>The class of the object: the layer's Ocd record of its name, else its own.</summary>
		internal static Ocd Ocd(AdkDocument document, Obj obj, ulong rec)
		{
			AdkLayer layer = (AdkLayer)obj.Layer;
			// Objects inside assemblies sit under Ocd records of their assembly, so the class is
			// first looked up by name in the layer; every object of that name then shares the
			// layer's class. The object's own parent record serves only when the layer has no
			// class of that name.
			ulong ocd = document.FindChild(layer.m_rec, RecKind.Ocd, "name", OcdName(document, rec));
			return new AdkOcd(document, layer, ocd == ulong.MaxValue ? document.ParentOf(rec) : ocd);
		}

		/// <summary>
		/// Moves the object under the parent (a layer or an assembly), in its class there, before
		/// placeBefore; into another document it goes as a copy and the original is deleted. A move to
		/// another layer gives it the next link number there. Returns the record it now has.
		/// </summary>
		internal static ulong MoveTo(AdkDocument document, ulong rec, ILayerLike parent, Obj placeBefore)
		{
			if (parent == null)
				throw new ArgumentNullException("parent");
			IDocObject owner = (IDocObject)parent;
			AdkDocument target = owner.AdkDocument;
			// A record is not moved across documents. Instead the object is copied under the owner
			// in the target, and ObjRecords.Copy gives the copy the next link number of the target
			// layer. Then the source record is deleted, and the wrapper is handed with the new
			// record to the target's Keep.
			if (target != document)
			{
				Obj moved = RecordWrappers.Obj(document, rec);
				ulong copy = ObjRecords.Copy(target, owner.Rec, placeBefore, moved);
				document.DeleteRecord(rec);
				target.Keep(copy, moved);
				return copy;
			}
			// Walks from the new owner up through its parents to the root (0). Meeting the
			// object's own record means the owner is the object itself or lies inside it, as when
			// an assembly would move into one of its own assemblies.
			for (ulong up = owner.Rec; up != 0; up = document.ParentOf(up))
				if (up == rec)
					throw new ArgumentOutOfRangeException("parent", "an object cannot move into itself");
			// The source layer is read before the move, while the record still sits under it.
			AdkLayer fromLayer = (AdkLayer)RecordWrappers.Obj(document, rec).Layer;
			IDocObject before = placeBefore as IDocObject;
			// A placeBefore from another document, or the object itself, cannot serve as an
			// anchor, so 0 places the object last in its class under the new owner.
			document.MoveRecord(rec, OcdRecord(document, owner.Rec, OcdName(document, rec)),
				before != null && before.AdkDocument == document && before.Rec != rec ? before.Rec : 0);
			AdkLayer toLayer = (AdkLayer)parent.Layer;
			// Link numbers are unique per layer, so only a move to another layer renumbers, and
			// only this record is renumbered: objects inside a moved assembly keep their links.
			// The move is already done, so the object's own old link counts in HighestLink. For
			// example, a layer whose highest link is 7 that receives an object numbered 12 gives
			// it 13.
			if (toLayer.m_rec != fromLayer.m_rec)
				document.SetNumber(rec, "link", ObjRecords.HighestLink(document, toLayer.m_rec) + 1);
			return rec;
		}

		/// <summary>
		/// Two wrappers are equal when they have the same runtime type, the same document and the
		/// same record, so two wrappers made separately for one record compare equal.
		/// </summary>
		internal static bool SameRecord(IDocObject a, object b)
		{
			IDocObject other = b as IDocObject;
			return other != null && other.GetType() == a.GetType() && other.AdkDocument == a.AdkDocument && other.Rec == a.Rec;
		}
	}

	internal partial class AdkPlainObj
	{
		public override Document Document { get { return m_document.Document; } }
		public override bool IsDeleted { get { return m_document.IsDeletedRecord(m_rec); } }
		public override Extent Extent { get { return m_document.RecordExtent(m_rec); } }
		public override ILayerLike LayerLike { get { return m_parent; } }
		/// <summary>
		/// A record with no link number reads as 0.
		/// </summary>
		public override int LinkNumber { get { return (int)m_document.GetNumber(m_rec, "link", 0); } }
		public override bool IsVirtual { get { return false; } }
		public override Dravarel.Adk.Instance Progenitor { get { return null; } }

		public override Axes Axes
		{
			get { return ObjParts.GetAxes(m_document, m_rec); }
			set { ObjParts.SetAxes(m_document, m_rec, value); }
		}

		public override string OcdName
		{
			get { return ObjParts.OcdName(m_document, m_rec); }
			set { ObjParts.SetOcdName(m_document, m_rec, value); }
		}

		public override string ObjStyleName
		{
			get { return m_document.GetText(m_rec, "objStyle") ?? ""; }
			set { m_document.SetText(m_rec, "objStyle", value); }
		}

		public override bool ContainsItems
		{
			get { return m_document.GetFlag(m_rec, "items", false); }
			set { m_document.SetFlag(m_rec, "items", value); }
		}

		public override int HighestPrimitiveLinkNumber
		{
			get
			{
				// Only direct Primitive children count, and the result is 0 when there are none,
				// so PrimitiveRecords.New gives an object's first primitive link 1.
				int highest = 0;
				foreach (ulong rec in m_document.Children(m_rec, RecKind.Primitive))
					highest = Math.Max(highest, (int)m_document.GetNumber(rec, "link", 0));
				return highest;
			}
		}

		public override string LightstyleName
		{
			get { return m_document.GetText(m_rec, "lightstyle") ?? ""; }
			set { m_document.SetText(m_rec, "lightstyle", value); }
		}

		public override void Delete() { m_document.DeleteRecord(m_rec); }

		public override AttributeDatum FindAttribute(string path, string mnemonic)
		{
			// Hands AttributeRecords.Find the object, its class and its layer, each tagged with a
			// letter. Primitives use the same call starting from 'P'.
			return AttributeRecords.Find(path, mnemonic, 'O', this, 'C', Ocd(), 'L', Layer);
		}

		public override void MoveTo(ILayerLike parent, Obj placeBefore)
		{
			// ObjParts.MoveTo has to run with the old document. Its result replaces m_rec because
			// a move into another document yields a new record, and the document and parent are
			// then taken from the new owner.
			m_rec = ObjParts.MoveTo(m_document, m_rec, parent, placeBefore);
			m_document = ((IDocObject)parent).AdkDocument;
			m_parent = parent;
		}

		public override Ocd Ocd() { return ObjParts.Ocd(m_document, this, m_rec); }

		public override bool Equals(object obj) { return ObjParts.SameRecord(this, obj); }

		/// <summary>Nothing native is held per wrapper: the record stays in its drawing.</summary>
		internal void release() { }
	}

	partial class AdkAssembly
	{
		public override Dravarel.Adk.Document Document { get { return m_document.Document; } }
		public override bool IsDeleted { get { return m_document.IsDeletedRecord(m_rec); } }
		public override Dravarel.Adk.Extent Extent { get { return m_document.RecordExtent(m_rec); } }
		public override Dravarel.Adk.ILayerLike LayerLike { get { return m_parent; } }
		public override int LinkNumber { get { return (int)m_document.GetNumber(m_rec, "link", 0); } }
		public override bool IsVirtual { get { return false; } }
		public override Dravarel.Adk.Instance Progenitor { get { return null; } }

		public override Dravarel.Adk.Axes Axes
		{
			get { return ObjParts.GetAxes(m_document, m_rec); }
			set { ObjParts.SetAxes(m_document, m_rec, value); }
		}

		public override string OcdName
		{
			get { return ObjParts.OcdName(m_document, m_rec); }
			set { ObjParts.SetOcdName(m_document, m_rec, value); }
		}

		public override string ObjStyleName
		{
			get { return m_document.GetText(m_rec, "objStyle") ?? ""; }
			set { m_document.SetText(m_rec, "objStyle", value); }
		}

		public override void Delete() { m_document.DeleteRecord(m_rec); }

		public override Dravarel.Adk.AttributeDatum FindAttribute(string path, string mnemonic)
		{
			return AttributeRecords.Find(path, mnemonic, 'O', this, 'C', Ocd(), 'L', Layer);
		}

		public override void MoveTo(Dravarel.Adk.ILayerLike parent, Dravarel.Adk.Obj placeBefore)
		{
			m_rec = ObjParts.MoveTo(m_document, m_rec, parent, placeBefore);
			m_document = ((IDocObject)parent).AdkDocument;
			m_parent = parent;
		}

		public override Dravarel.Adk.Ocd Ocd() { return ObjParts.Ocd(m_document, this, m_rec); }

		public override bool Equals(object obj) { return ObjParts.SameRecord(this, obj); }

		public virtual Dravarel.Adk.PlainObj CreatePlainObj(Dravarel.Adk.Obj placeBefore, string ocd)
		{
			// The new record goes under this assembly's record, in its class of that name (made
			// when missing), with the next link number of the layer that holds the assembly. A
			// null class name throws.
			return new AdkPlainObj(m_document, this, ObjRecords.New(m_document, m_rec, placeBefore, ocd, "plain"));
		}

		public virtual Dravarel.Adk.Assembly CreateAssembly(Dravarel.Adk.Obj placeBefore, string ocd)
		{
			return new AdkAssembly(m_document, this, ObjRecords.New(m_document, m_rec, placeBefore, ocd, "assembly"));
		}

		public virtual Dravarel.Adk.Instance CreateInstance(Dravarel.Adk.Obj placeBefore, Dravarel.Adk.Path libraryObjDocumentPath, string libraryObjLayerName, string libraryObjOcdName, int libraryObjLayerLinkNumber, int libraryObjLinkNumber, Dravarel.Adk.Axes instanceAxes)
		{
			// The instance's class is the library object's class name, matching how
			// LibraryObjOcdName reads the instance's own class. The library references and axes
			// are then written through the wrapper's setters, and null axes give default axes.
			ulong rec = ObjRecords.New(m_document, m_rec, placeBefore, libraryObjOcdName, "instance");
			AdkInstance instance = new AdkInstance(m_document, this, rec);
			instance.LibraryObjDocumentPath = libraryObjDocumentPath;
			instance.LibraryObjLayerName = libraryObjLayerName;
			instance.LibraryObjLayerLinkNumber = libraryObjLayerLinkNumber;
			instance.LibraryObjLinkNumber = libraryObjLinkNumber;
			instance.Axes = instanceAxes ?? new Dravarel.Adk.Axes();
			return instance;
		}

		public virtual Dravarel.Adk.PlainObj CreateObj(Dravarel.Adk.Obj placeBefore, Dravarel.Adk.PlainObj existing)
		{
			// Copies an object of this or another document into this assembly, under the class
			// name of its source, with the next link number of this layer.
			return new AdkPlainObj(m_document, this, ObjRecords.Copy(m_document, m_rec, placeBefore, existing));
		}

		public virtual Dravarel.Adk.Instance CreateObj(Dravarel.Adk.Obj placeBefore, Dravarel.Adk.Instance existing)
		{
			return new AdkInstance(m_document, this, ObjRecords.Copy(m_document, m_rec, placeBefore, existing));
		}

		public virtual Dravarel.Adk.Assembly CreateObj(Dravarel.Adk.Obj placeBefore, Dravarel.Adk.Assembly existing)
		{
			return new AdkAssembly(m_document, this, ObjRecords.Copy(m_document, m_rec, placeBefore, existing));
		}

		/// <summary>Nothing native is held per wrapper: the record stays in its drawing.</summary>
		internal void FinalizeNative() { }
	}

	internal partial class AdkInstance
	{
		public override Document Document { get { return m_document.Document; } }
		public override bool IsDeleted { get { return m_document.IsDeletedRecord(m_rec); } }
		public override Extent Extent { get { return m_document.RecordExtent(m_rec); } }
		public override ILayerLike LayerLike { get { return m_parent; } }
		public override int LinkNumber { get { return (int)m_document.GetNumber(m_rec, "link", 0); } }

		public override Axes Axes
		{
			get { return ObjParts.GetAxes(m_document, m_rec); }
			set { ObjParts.SetAxes(m_document, m_rec, value); }
		}

		public override string ObjStyleName
		{
			get { return m_document.GetText(m_rec, "objStyle") ?? ""; }
			set { m_document.SetText(m_rec, "objStyle", value); }
		}

		public override Path LibraryObjDocumentPath
		{
			// The library path is stored as two texts, the alias and the file path. A missing text
			// reads as empty.
			get { return new Path(m_document.GetText(m_rec, "libraryAlias") ?? "", m_document.GetText(m_rec, "libraryPath") ?? ""); }
			set
			{
				m_document.SetText(m_rec, "libraryAlias", value.Alias);
				m_document.SetText(m_rec, "libraryPath", value.FilePath);
			}
		}

		public override string LibraryObjLayerName
		{
			get { return m_document.GetText(m_rec, "libraryLayer") ?? ""; }
			set { m_document.SetText(m_rec, "libraryLayer", value); }
		}

		public override int LibraryObjLayerLinkNumber
		{
			get { return (int)m_document.GetNumber(m_rec, "libraryLayerLink", 0); }
			set { m_document.SetNumber(m_rec, "libraryLayerLink", value); }
		}

		public override int LibraryObjLinkNumber
		{
			get { return (int)m_document.GetNumber(m_rec, "libraryObjLink", 0); }
			set { m_document.SetNumber(m_rec, "libraryObjLink", value); }
		}

		/// <summary>The library object's class is the instance's own class.</summary>
		public override string LibraryObjOcdName
		{
			get { return OcdName; }
			// Setting the library class moves the instance into the class of that name within its
			// owner.
			set { ObjParts.SetOcdName(m_document, m_rec, value); }
		}

		public override void Delete() { m_document.DeleteRecord(m_rec); }

		public override AttributeDatum FindAttribute(string path, string mnemonic)
		{
			return AttributeRecords.Find(path, mnemonic, 'O', this, 'C', Ocd(), 'L', Layer);
		}

		public override void MoveTo(ILayerLike parent, Obj placeBefore)
		{
			m_rec = ObjParts.MoveTo(m_document, m_rec, parent, placeBefore);
			m_document = ((IDocObject)parent).AdkDocument;
			m_parent = parent;
		}

		public override Ocd Ocd() { return ObjParts.Ocd(m_document, this, m_rec); }

		/// <summary>
		/// The library object the instance stands for, when the library is this document (no path,
		/// or this document's own file): the object of the library link number in the library layer
		/// (by link number, else by name).
		/// </summary>
		public override unsafe Obj Obj()
		{
			// An empty file path means the library is this document. Otherwise the path is
			// resolved through the library file class of the alias table and made absolute.
			Path path = LibraryObjDocumentPath;
			string file = string.IsNullOrEmpty(path.FilePath) ? null
				: System.IO.Path.GetFullPath(m_document.ResolvePath((int)AliasTable.FileClass.Library, path));
			string own;
			// The document's own path is read from the kernel document, held through a
			// DocInterlock only for that one call.
			using (DocInterlock l = new DocInterlock(m_document, false, false))
				own = AdkNative.PathOf(l.adkDoc());
			// The library must be this very document. Paths are compared as full paths ignoring
			// case, and a document with no path of its own matches no library file, so both a
			// different file and an unsaved document throw.
			if (file != null && (string.IsNullOrEmpty(own) || !string.Equals(file, System.IO.Path.GetFullPath(own), StringComparison.OrdinalIgnoreCase)))
				throw new InvalidOperationException("the library document " + file + " is not this document");
			// Layers are found by link number first. Failing that, the top-level layer records are
			// searched by name, reusing a live wrapper when one exists. The search does not stop
			// at a match, so among layers sharing a name the last one wins.
			AdkLayer layer = m_document.layerOfLink(LibraryObjLayerLinkNumber);
			if (layer == null)
				foreach (ulong rec in m_document.Children(0, RecKind.Layer))
					if (m_document.GetText(rec, "name") == LibraryObjLayerName)
						layer = m_document.Live<AdkLayer>(rec) ?? new AdkLayer(m_document, m_document, rec);
			// Objs is indexed by link number. Having no layer, or no object of that number in it,
			// throws instead of returning null.
			Obj found = layer == null ? null : layer.Objs[LibraryObjLinkNumber];
			if (found == null)
				throw new InvalidOperationException("the library object of this instance is not found");
			return found;
		}

		public override bool Equals(object obj) { return ObjParts.SameRecord(this, obj); }

		/// <summary>Nothing native is held per wrapper: the record stays in its drawing.</summary>
		internal void release() { }
	}

	internal partial class AdkOcd
	{
		public override Document Document { get { return m_document.Document; } }
		public override bool IsDeleted { get { return m_document.IsDeletedRecord(m_rec); } }
		public override string Name { get { return m_document.GetText(m_rec, "name") ?? ""; } }

		public override AttributeDatum FindAttribute(string path, string mnemonic)
		{
			return AttributeRecords.Find(path, mnemonic, 'C', this, 'L', Layer);
		}

		/// <summary>Moves the class before another class of its layer (null: to the end).</summary>
		public override void MoveTo(Ocd placeBefore)
		{
			// Only a class of this document is accepted as an anchor, and any other non-null
			// placeBefore throws. Moving a class before itself does nothing. The class stays under
			// its current parent, placed before the anchor, or last when there is no anchor.
			AdkOcd before = placeBefore as AdkOcd;
			if (placeBefore != null && (before == null || before.m_document != m_document))
				throw new ArgumentOutOfRangeException("placeBefore");
			if (before != null && before.m_rec == m_rec)
				return;
			m_document.MoveRecord(m_rec, m_document.ParentOf(m_rec), before == null ? 0 : before.m_rec);
		}

		public override bool Equals(object obj) { return ObjParts.SameRecord(this, obj); }

		/// <summary>Nothing native is held per wrapper: the record stays in its drawing.</summary>
		internal void release() { }
	}

	/// <summary>
	/// The objects of one class: in the owner only (Child), in the owner and the assemblies within
	/// it (Descendant), or anywhere in the layer (All). Instances are left out unless asked for.
	/// </summary>
	internal sealed partial class ObjEnumerator
	{
		/// <summary>
		/// Record numbers are gathered once by the constructor. m_index is the position of the
		/// current one and starts at -1, so the first NextObj lands on 0.
		/// </summary>
		private readonly List<ulong> m_recs = new List<ulong>();
		private int m_index;
		private AdkDocument m_document;

		internal unsafe ObjEnumerator(AdkOcd ocd, ILayerLike parent, ObjSelectionMode selectionMode, ObjInstanceMode instanceMode)
		{
			m_parent = parent;
			m_selectionMode = selectionMode;
			m_instanceMode = instanceMode;
			m_document = ocd.m_document;
			// With All, or with no parent given, the search starts at the record of the class's
			// layer; otherwise it starts at the parent's own record. Every mode except Child also
			// descends into assemblies.
			ulong owner = parent == null || selectionMode == ObjSelectionMode.All ? ocd.m_parent.m_rec : ((IDocObject)parent).Rec;
			collect(owner, ocd.Name, selectionMode != ObjSelectionMode.Child);
			m_index = -1;
			// NextObj is called once so the enumerator stands on the first matching object, or on
			// null when there is none.
			NextObj();
		}

		void collect(ulong owner, string name, bool deep)
		{
			// Visits each class record under the owner and each object in it. An object is kept
			// only when its class carries the wanted name, but when deep, assemblies are searched
			// whatever their class, so a match nested in an assembly of another class is still
			// found. The order is depth first: an assembly's nested matches follow the assembly
			// itself.
			foreach (ulong ocdRec in m_document.Children(owner, RecKind.Ocd))
				foreach (ulong rec in m_document.Children(ocdRec, RecKind.Obj))
				{
					if (m_document.GetText(ocdRec, "name") == name)
						m_recs.Add(rec);
					if (deep && m_document.GetText(rec, "type") == "assembly")
						collect(rec, name, true);
				}
		}

		public override unsafe Obj NextObj()
		{
			m_obj = null;
			// Skips records deleted since collection, records skipProxy rejects, and records of
			// type instance unless instances are asked for. Past the end the current object is
			// null and stays null on later calls.
			while (m_obj == null && ++m_index < m_recs.Count)
			{
				ulong rec = m_recs[m_index];
				if (m_document.IsDeletedRecord(rec) || skipProxy((EquationLayout*)rec))
					continue;
				if (m_instanceMode != ObjInstanceMode.Instance && m_document.GetText(rec, "type") == "instance")
					continue;
				m_obj = RecordWrappers.Obj(m_document, rec);
			}
			return m_obj;
		}
	}

	/// <summary>
	/// The classes of a layer: its own Ocd records, then the classes used only within its
	/// assemblies (one record each, the first found).
	/// </summary>
	internal sealed partial class OcdEnumerator
	{
		private readonly List<ulong> m_recs = new List<ulong>();
		private int m_index;

		internal OcdEnumerator(AdkLayer layer)
		{
			m_layer = layer;
			// Holds the class names seen so far. A class whose name is already in the set is
			// dropped, so each name appears once, and a missing name counts as empty.
			var names = new HashSet<string>();
			// The first pass takes only the layer's own classes, so they come first in their
			// stored order. The second pass walks the whole tree and adds only names not yet seen,
			// using the first record found for each.
			collect(layer.m_document, layer.m_rec, names, true);
			collect(layer.m_document, layer.m_rec, names, false);
			m_index = -1;
			NextOcd();
		}

		void collect(AdkDocument document, ulong owner, HashSet<string> names, bool topOnly)
		{
			foreach (ulong ocd in document.Children(owner, RecKind.Ocd))
			{
				if (names.Add(document.GetText(ocd, "name") ?? ""))
					m_recs.Add(ocd);
				if (!topOnly)
					foreach (ulong obj in document.Children(ocd, RecKind.Obj))
						collect(document, obj, names, false);
			}
		}

		public override Ocd NextOcd()
		{
			// Each call wraps the next record in a new AdkOcd; past the end it returns null.
			m_ocd = ++m_index < m_recs.Count ? new AdkOcd(m_layer.m_document, m_layer, m_recs[m_index]) : null;
			return m_ocd;
		}
	}

	/// <summary>The primitives of a plain object, in drawing order.</summary>
	internal sealed partial class PrimitiveEnumHelper
	{
		private ulong[] m_recs;
		private int m_index;

		internal PrimitiveEnumHelper(AdkPlainObj plainObj)
		{
			m_plainObj = plainObj;
			// The children are read once here, so primitives added later are not enumerated. Wrap
			// reuses a live wrapper of a record when it belongs to this object.
			m_recs = plainObj.m_document.Children(plainObj.m_rec, RecKind.Primitive);
			m_index = -1;
			NextPrimitive();
		}

		public override Primitive NextPrimitive()
		{
			m_primitive = ++m_index < m_recs.Length ? PrimitiveRecords.Wrap(m_plainObj, m_recs[m_index]) : null;
			return m_primitive;
		}
	}
}
