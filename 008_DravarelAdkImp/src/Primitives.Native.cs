/*
 * Stores each primitive of a plain object as a record of named properties and rebuilds its
 * geometry from them on demand. PrimitiveRecords does the packing: it creates, copies and adopts
 * records, giving each the next link number of its object. It also converts between records and
 * Polyline, Polyface, colours, paths and picture corners, and its Transform applies a
 * transformation to whichever geometry a record holds. The AdkPlainObj methods create a primitive
 * by making a record and then setting its properties through the new wrapper. Each wrapper class
 * reads and writes its own properties on its record, with text layout estimated from the character
 * style because the kernel measures no fonts.
 */
using System;
using System.Collections.Generic;
using System.Xml;
using AdkKernel;
using Dravarel.Adk;
using Dravarel.Adk.Internal;

namespace Dravarel.AdkImp
{
	/// <summary>A record-backed primitive: it copies itself to, or moves itself into, a plain object.</summary>
	internal interface IPrimitiveImp : IDocObject, IAttributedHelper
	{
		/// <summary>
		/// createHelper leaves the primitive where it is and returns a copy in the parent.
		/// adoptHelper moves this primitive itself and points the wrapper at its new record.
		/// </summary>
		Primitive createHelper(AdkDocument document, AdkPlainObj parent, ulong parentRec, Primitive placeBefore);
		void adoptHelper(AdkDocument document, AdkPlainObj parent, ulong parentRec, Primitive placeBefore);
	}

	/// <summary>
	/// Primitive records: kind Primitive under their plain object, with "type" (line, text, clump,
	/// raster, photo, ole), "link", "color" ("index N" or "argb N"), "mirrored", and their geometry
	/// in model units: "points" (x y z per vertex) with "arcs" (bulge, up x y z per segment) for a
	/// polyline or boundary, "corners" (bottom left, bottom right, top left) for a picture, "axes"
	/// for a text; a clump's "points" are its vertices, with "edges" (start, end, smooth) and
	/// "faces" (per face its loop count, then per loop its edge count and edges, +n forward and -n
	/// reversed, counted from 1), "faceTags" and the texts "faceMaterials".
	/// </summary>
	internal static class PrimitiveRecords
	{
		internal static Primitive Wrap(AdkPlainObj parent, ulong rec)
		{
			AdkDocument document = parent.m_document;
			// A live wrapper is reused only when it belongs to this parent; otherwise a new one is
			// made for the record's type. Any type other than the five named here, including
			// "line" and a missing type, gives a line wrapper.
			Primitive live = document.Live<Primitive>(rec);
			if (live != null && live.Obj == parent)
				return live;
			switch (document.GetText(rec, "type"))
			{
				case "text": return new AdkTextPrimitive(document, parent, rec);
				case "clump": return new AdkClumpPrimitive(document, parent, rec);
				case "raster": return new AdkRasterPrimitive(document, parent, rec);
				case "photo": return new AdkPhotoPrimitive(document, parent, rec);
				case "ole": return new AdkOlePrimitive(document, parent, rec);
				default: return new AdkLinePrimitive(document, parent, rec);
			}
		}

		static ulong before(AdkPlainObj parent, Primitive placeBefore)
		{
			IDocObject rec = placeBefore as IDocObject;
			// placeBefore must be a record of this same object in this document, or the call
			// throws. Null becomes 0, which places the primitive last.
			if (placeBefore != null && (rec == null || rec.AdkDocument != parent.m_document || parent.m_document.ParentOf(rec.Rec) != parent.m_rec))
				throw new ArgumentOutOfRangeException("placeBefore");
			return rec == null ? 0 : rec.Rec;
		}

		/// <summary>A new primitive record of the type, with the next link number of the object.</summary>
		internal static ulong New(AdkPlainObj parent, Primitive placeBefore, string type)
		{
			AdkDocument document = parent.m_document;
			// The link is the object's highest primitive link plus one: with links 1, 2 and 5 the
			// new primitive gets 6. Gaps below the highest are never filled.
			int link = parent.HighestPrimitiveLinkNumber + 1;
			ulong rec = document.NewRecord(parent.m_rec, RecKind.Primitive, before(parent, placeBefore));
			document.SetText(rec, "type", type);
			document.SetNumber(rec, "link", link);
			return rec;
		}

		/// <summary>A copy of the primitive (of any document), with its attributes, in the object.</summary>
		internal static Primitive Copy(IDocObject from, AdkPlainObj parent, Primitive placeBefore)
		{
			// The link is taken before CopyRecord, so it counts the object's primitives before the
			// copy joins them. The copy's link is then overwritten with it.
			int link = parent.HighestPrimitiveLinkNumber + 1;
			ulong rec = parent.m_document.CopyRecord(from.AdkDocument, from.Rec, parent.m_rec, before(parent, placeBefore));
			parent.m_document.SetNumber(rec, "link", link);
			return Wrap(parent, rec);
		}

		/// <summary>Moves the primitive into the object; into another document it goes as a copy. Returns its record.</summary>
		internal static ulong Adopt(IDocObject from, AdkPlainObj parent, Primitive placeBefore)
		{
			AdkDocument document = parent.m_document;
			// A record is not moved across documents. The primitive is copied into the object with
			// the next link number, the source record is deleted, and the wrapper is handed with
			// the new record to the target document's Keep.
			if (from.AdkDocument != document)
			{
				ulong copy = ((IDocObject)Copy(from, parent, placeBefore)).Rec;
				from.AdkDocument.DeleteRecord(from.Rec);
				document.Keep(copy, from);
				return copy;
			}
			// Within one document only a change of object renumbers; reordering inside the same
			// object keeps the link. Both the check and the link are worked out before MoveRecord,
			// because afterwards the record is already a child of the object and its old link
			// would count.
			bool moved = document.ParentOf(from.Rec) != parent.m_rec;
			int link = parent.HighestPrimitiveLinkNumber + 1;
			document.MoveRecord(from.Rec, parent.m_rec, before(parent, placeBefore));
			if (moved)
				document.SetNumber(from.Rec, "link", link);
			return from.Rec;
		}

		/// <summary>
		/// A primitive from its XML form: one element whose attributes are the record's properties,
		/// as in &lt;line points="0 0 0 1 0 0" arcs="0 0 0 1"/&gt;; the element's name is the type.
		/// </summary>
		internal static ulong FromXml(AdkPlainObj parent, Primitive placeBefore, string xml, string type)
		{
			var doc = new XmlDocument();
			doc.LoadXml(xml);
			XmlElement e = doc.DocumentElement;
			// The element name must equal the requested type, and it is checked before any record
			// is made; malformed XML also fails first, in LoadXml. Each attribute is then stored
			// as text under its own name, except type and link, which New has already set.
			if (e.Name != type)
				throw new ArgumentException("the XML holds no " + type + " primitive", "xml");
			ulong rec = New(parent, placeBefore, type);
			foreach (XmlAttribute a in e.Attributes)
				if (a.Name != "type" && a.Name != "link")
					parent.m_document.SetText(rec, a.Name, a.Value);
			return rec;
		}

		/// <summary>
		/// Reads the three numbers starting at index i as one point. The caller keeps i + 2 within
		/// the array.
		/// </summary>
		internal static Point GetPoint(double[] n, int i) { return new Point(n[i], n[i + 1], n[i + 2]); }

		internal static Polyline GetPolyline(AdkDocument document, ulong rec)
		{
			double[] p = document.GetNumbers(rec, "points");
			double[] a = document.GetNumbers(rec, "arcs");
			int n = p.Length / 3;
			if (n == 0)
				throw new InvalidOperationException("the primitive has no points");
			// Polyline takes a packed array: three numbers for the first vertex, then seven per
			// further vertex, being four for the arc into it (bulge, then up x y z) and three for
			// the vertex, so n vertices need n * 7 - 4. For two vertices that is 10: vertex 0 at
			// 0-2, the arc at 3-6 and vertex 1 at 7-9. A segment whose four arc numbers are
			// missing gets bulge 0 and up (0, 0, 1), the 1 being written at i * 7 - 1.
			var pbp = new double[n * 7 - 4];
			for (int i = 0; i < n; i++)
			{
				Array.Copy(p, i * 3, pbp, i * 7, 3);
				if (i > 0)
				{
					if (a.Length >= i * 4) Array.Copy(a, (i - 1) * 4, pbp, i * 7 - 4, 4);
					else pbp[i * 7 - 1] = 1.0;
				}
			}
			return new Polyline(pbp);
		}

		internal static void SetPolyline(AdkDocument document, ulong rec, Polyline polyline)
		{
			if (polyline == null)
				throw new ArgumentNullException("value");
			// Unpacks the same layout back into "points" (three per vertex) and "arcs" (four per
			// segment), so a stored polyline of n vertices keeps n - 1 arc groups.
			double[] pbp = polyline.m_pbp;
			int n = polyline.m_npts;
			var p = new double[n * 3];
			var a = new double[(n - 1) * 4];
			for (int i = 0; i < n; i++)
			{
				Array.Copy(pbp, i * 7, p, i * 3, 3);
				if (i > 0) Array.Copy(pbp, i * 7 - 4, a, (i - 1) * 4, 4);
			}
			document.SetNumbers(rec, "points", p);
			document.SetNumbers(rec, "arcs", a);
		}

		internal static ColorDefinition GetColor(AdkDocument document, ulong rec)
		{
			string c = document.GetText(rec, "color");
			if (c == null)
				return ColorDefinition.Unset;
			// The stored text is "index N" or "argb N". The number after the first space is parsed
			// with the invariant culture, and the leading word picks an index colour or an ARGB
			// value. No text means unset.
			int v = int.Parse(c.Substring(c.IndexOf(' ') + 1), System.Globalization.CultureInfo.InvariantCulture);
			return c.StartsWith("index") ? ColorDefinition.FromIndex(v) : ColorDefinition.FromArgb(v);
		}

		internal static void SetColor(AdkDocument document, ulong rec, ColorDefinition color)
		{
			// An unset colour is written as null; other colours are written in the form GetColor
			// parses.
			document.SetText(rec, "color", color.IsUnset ? null
				: color.IsIndex ? "index " + color.Index.ToString(System.Globalization.CultureInfo.InvariantCulture)
				: "argb " + color.Argb.ToString(System.Globalization.CultureInfo.InvariantCulture));
		}

		/// <summary>Transforms the record's geometry: polyline, corners, axes, or clump vertices.</summary>
		internal static void Transform(AdkDocument document, ulong rec, Transformation t)
		{
			if (t == null)
				throw new ArgumentNullException("transformation");
			// The record's properties show which geometry it holds. With "arcs", the points are a
			// polyline and go through Polyline so the arcs transform with them. Otherwise "points"
			// are bare vertices, such as a clump's or a text's origin, and are transformed one by
			// one.
			if (document.GetText(rec, "arcs") != null)
				SetPolyline(document, rec, GetPolyline(document, rec) * t);
			else
				document.SetNumbers(rec, "points", transformPoints(document.GetNumbers(rec, "points"), t));
			// Corners and axes are transformed too when present, so a picture's corners and its
			// boundary stay together.
			if (document.GetText(rec, "corners") != null)
				document.SetNumbers(rec, "corners", transformPoints(document.GetNumbers(rec, "corners"), t));
			if (document.GetText(rec, "axes") != null)
				ObjParts.SetAxes(document, rec, ObjParts.GetAxes(document, rec) * t);
			// A mirroring transformation flips the stored flag, so mirroring twice leaves it as it
			// was.
			if (t.Mirroredness < 0)
				document.SetFlag(rec, "mirrored", !document.GetFlag(rec, "mirrored", false));
		}

		static double[] transformPoints(double[] p, Transformation t)
		{
			// Transforms the array in place and returns it. A trailing group of fewer than three
			// numbers is left untouched.
			for (int i = 0; i + 2 < p.Length; i += 3)
			{
				Point q = GetPoint(p, i) * t;
				p[i] = q.X; p[i + 1] = q.Y; p[i + 2] = q.Z;
			}
			return p;
		}

		/// <summary>Sets a picture's corners; its boundary becomes the rectangle they span.</summary>
		internal static void SetCorners(AdkDocument document, ulong rec, Point bottomLeft, Point bottomRight, Point topLeft)
		{
			// The nine numbers are stored in the order Corner reads them.
			document.SetNumbers(rec, "corners", bottomLeft.X, bottomLeft.Y, bottomLeft.Z, bottomRight.X, bottomRight.Y, bottomRight.Z,
				topLeft.X, topLeft.Y, topLeft.Z);
			// The fourth corner completes a parallelogram. With bottom left (0,0,0), bottom right
			// (4,0,0) and top left (0,3,0), the top right is (4,3,0), and the boundary runs bottom
			// left, bottom right, top right, top left and back to bottom left.
			Point topRight = topLeft + (bottomRight - bottomLeft);
			SetPolyline(document, rec, new Polyline(bottomLeft, bottomRight, topRight, topLeft, bottomLeft));
		}

		/// <summary>A picture's corner: 0 bottom left, 1 bottom right, 2 top left, 3 top right.</summary>
		internal static Point Corner(AdkDocument document, ulong rec, int which)
		{
			double[] c = document.GetNumbers(rec, "corners");
			if (c.Length < 9)
				throw new InvalidOperationException("the primitive has no corners");
			// Corners 0 to 2 are read directly. Any higher index is worked out as SetCorners does
			// it, top left plus (bottom right minus bottom left). Fewer than nine stored numbers
			// throws.
			return which < 3 ? GetPoint(c, which * 3) : GetPoint(c, 6) + (GetPoint(c, 3) - GetPoint(c, 0));
		}

		internal static Path GetPath(AdkDocument document, ulong rec, string key)
		{
			// A path is two texts: the key itself holds the file path and key + "Alias" holds the
			// alias, so "file" uses file and fileAlias. Either one missing reads as empty.
			return new Path(document.GetText(rec, key + "Alias") ?? "", document.GetText(rec, key) ?? "");
		}

		internal static void SetPath(AdkDocument document, ulong rec, string key, Path path)
		{
			if (path == null)
				throw new ArgumentNullException("value");
			document.SetText(rec, key + "Alias", path.Alias);
			document.SetText(rec, key, path.FilePath);
		}

		internal static unsafe string[] GetTexts(AdkDocument document, ulong rec, string key)
		{
			// Text lists go to the kernel directly under a DocInterlock held for the single call.
			// Reading passes false for both of its flags, while SetTexts passes true.
			using (DocInterlock l = new DocInterlock(document, false, false))
				return AdkNative.GetTexts(l.adkDoc(), rec, key);
		}

		internal static unsafe void SetTexts(AdkDocument document, ulong rec, string key, string[] texts)
		{
			using (DocInterlock l = new DocInterlock(document, true, true))
				AdkNative.SetTexts(l.adkDoc(), rec, key, texts);
		}

		internal static Polyface GetPolyface(AdkDocument document, ulong rec)
		{
			var pf = new Polyface();
			// The vertices must be built first, then the edges over them, then the faces over the
			// edges. Edges store start, end and a smooth flag, with 0-based vertex indexes. Faces
			// refer to edges counting from 1, and the sign gives the direction: faces [1, 3, 1, 2,
			// -3] is one face with one loop of three edges, namely edge 1, edge 2 and edge 3
			// reversed.
			double[] p = document.GetNumbers(rec, "points");
			double[] e = document.GetNumbers(rec, "edges");
			double[] f = document.GetNumbers(rec, "faces");
			double[] tags = document.GetNumbers(rec, "faceTags");
			string[] materials = GetTexts(document, rec, "faceMaterials");
			var vertices = new List<Vertex>();
			for (int i = 0; i + 2 < p.Length; i += 3)
				vertices.Add(pf.Vertices.Add(GetPoint(p, i)));
			var edges = new List<Edge>();
			for (int i = 0; i + 2 < e.Length; i += 3)
				edges.Add(pf.Edges.Add(vertices[(int)e[i]], vertices[(int)e[i + 1]], e[i + 2] != 0));
			int at = 0;
			// at counts through "faces", and the loop ends when the array is used up, so the
			// number of faces is not stored.
			for (int face = 0; at < f.Length; face++)
			{
				int loops = (int)f[at++];
				Face outer = null;
				for (int l = 0; l < loops; l++)
				{
					var boundary = new List<Edge>();
					for (int n = (int)f[at++]; n > 0; n--, at++)
						boundary.Add(f[at] > 0 ? edges[(int)f[at] - 1] : edges[(int)-f[at] - 1].Reversed);
					// The first loop of a face becomes the face and the later loops become its
					// holes.
					if (outer == null) outer = pf.Faces.Add(boundary);
					else outer.Holes.Add(boundary);
				}
				// Materials and tags are matched by face index. An empty material name is not set,
				// and faces beyond the stored lists get neither.
				if (outer != null && face < materials.Length && materials[face].Length > 0) outer.MaterialName = materials[face];
				if (outer != null && face < tags.Length) outer.SurfaceTag = (int)tags[face];
			}
			return pf;
		}

		internal static void SetPolyface(AdkDocument document, ulong rec, Polyface pf)
		{
			if (pf == null)
				throw new ArgumentNullException("pf");
			var p = new List<double>();
			var index = new Dictionary<Vertex, int>();
			foreach (Vertex v in pf.Vertices)
			{
				// Vertex numbers follow the enumeration order of pf.Vertices, starting at 0.
				index[v] = index.Count;
				p.Add(v.Point.X); p.Add(v.Point.Y); p.Add(v.Point.Z);
			}
			var e = new List<double>();
			var edgeIndex = new Dictionary<Edge, int>();
			foreach (Edge edge in pf.Edges)
			{
				// Edge ids start at 1 so the sign can carry direction. The reversed edge is
				// registered under the negative id, which GetPolyface reads back as that edge
				// reversed.
				int id = e.Count / 3 + 1;
				edgeIndex[edge] = id;
				edgeIndex[edge.Reversed] = -id;
				e.Add(index[edge.Start]); e.Add(index[edge.End]); e.Add(edge.IsSmooth ? 1 : 0);
			}
			var f = new List<double>();
			var tags = new List<double>();
			var materials = new List<string>();
			foreach (Face face in pf.Faces)
			{
				// A face's own boundary is stored as its first loop and its holes after it. Each
				// loop is written as its edge count followed by its edge ids, the order
				// GetPolyface expects.
				var loops = new List<Loop> { face };
				foreach (Hole hole in face.Holes) loops.Add(hole);
				f.Add(loops.Count);
				foreach (Loop loop in loops)
				{
					var ids = new List<double>();
					foreach (Edge edge in loop.Edges) ids.Add(edgeIndex[edge]);
					f.Add(ids.Count);
					f.AddRange(ids);
				}
				// Tags and materials get one entry per face, with a missing material stored as an
				// empty string, so their indexes line up with the faces.
				tags.Add(face.SurfaceTag);
				materials.Add(face.MaterialName ?? "");
			}
			// Every array is rewritten, replacing whatever polyface the record held before.
			document.SetNumbers(rec, "points", p.ToArray());
			document.SetNumbers(rec, "edges", e.ToArray());
			document.SetNumbers(rec, "faces", f.ToArray());
			document.SetNumbers(rec, "faceTags", tags.ToArray());
			SetTexts(document, rec, "faceMaterials", materials.ToArray());
		}
	}

	internal partial class AdkPlainObj
	{
		public virtual LinePrimitive CreateLinePrimitive(Primitive placeBefore, Polyline polyline, string linestyleName)
		{
			if (polyline == null)
				throw new ArgumentNullException("polyline");
			// A null polyline throws before any record exists. The record is made, placed and
			// numbered first, and then the geometry and line style are written.
			ulong rec = PrimitiveRecords.New(this, placeBefore, "line");
			PrimitiveRecords.SetPolyline(m_document, rec, polyline);
			m_document.SetText(rec, "linestyle", linestyleName);
			return new AdkLinePrimitive(m_document, this, rec);
		}

		public virtual TextPrimitive CreateTextPrimitive(Primitive placeBefore, RichString text, string charstyleName, Point origin, Justification justification)
		{
			if (text == null)
				throw new ArgumentNullException("text");
			ulong rec = PrimitiveRecords.New(this, placeBefore, "text");
			var primitive = new AdkTextPrimitive(m_document, this, rec);
			// The text is checked for null before the record is made, and then written first among
			// the properties.
			primitive.Text = text;
			primitive.CharstyleName = charstyleName;
			// new Axes(origin) puts the text at origin. The Axes setter also writes the origin as
			// the record's "points", which Transform then moves along with the axes.
			primitive.Axes = new Axes(origin);
			primitive.Justification = justification;
			return primitive;
		}

		public virtual ClumpPrimitive CreateClumpPrimitive(Primitive placeBefore, Polyface pf, string materialName, string linestyleName, bool createExtraPrimitives)
		{
			if (pf == null)
				throw new ArgumentNullException("pf");
			// The clump record is made empty, and the polyface goes in last, after the material
			// and line style.
			var primitive = new AdkClumpPrimitive(m_document, this, PrimitiveRecords.New(this, placeBefore, "clump"));
			primitive.MaterialName = materialName;
			primitive.LinestyleName = linestyleName;
			primitive.SetPolyface(pf, createExtraPrimitives);
			return primitive;
		}

		/// <summary>A clump from the kernel's native clump (its polyface record properties).</summary>
		internal unsafe ClumpPrimitive CreateClumpPrimitive(Primitive placeBefore, string materialName, string linestyleName, MGDSClump* sf)
		{
			// The record is filled straight from the native clump's properties, each stored as
			// text under its own key, without building a Polyface.
			ulong rec = PrimitiveRecords.New(this, placeBefore, "clump");
			foreach (KeyValuePair<string, string> kv in MGDSClump.Properties(sf))
				m_document.SetText(rec, kv.Key, kv.Value);
			var primitive = new AdkClumpPrimitive(m_document, this, rec);
			primitive.MaterialName = materialName;
			primitive.LinestyleName = linestyleName;
			return primitive;
		}

		public virtual RasterPrimitive CreateRasterPrimitive(Primitive placeBefore, Path path, Point bottomLeft, Point bottomRight, Point topLeft, RasterTransparency transparency)
		{
			var primitive = new AdkRasterPrimitive(m_document, this, PrimitiveRecords.New(this, placeBefore, "raster"));
			primitive.FilePath = path;
			// SetDestination writes both the corners and the rectangular boundary polyline.
			primitive.SetDestination(bottomLeft, bottomRight, topLeft);
			primitive.Transparency = transparency;
			return primitive;
		}

		public virtual OlePrimitive CreateOlePrimitive(Primitive placeBefore, Point bottomLeft, Point bottomRight, Point topLeft)
		{
			var primitive = new AdkOlePrimitive(m_document, this, PrimitiveRecords.New(this, placeBefore, "ole"));
			primitive.SetDestination(bottomLeft, bottomRight, topLeft);
			return primitive;
		}

		public virtual PhotoPrimitive CreatePhotoPrimitive(Primitive placeBefore, Path windowDocumentPath, Path windowPath, View view, Point bottomLeft, Point bottomRight, Point topLeft)
		{
			var primitive = new AdkPhotoPrimitive(m_document, this, PrimitiveRecords.New(this, placeBefore, "photo"));
			// The window paths and the view are stored before the corners.
			primitive.WindowDocumentPath = windowDocumentPath;
			primitive.WindowPath = windowPath;
			primitive.View = view;
			primitive.SetDestination(bottomLeft, bottomRight, topLeft);
			return primitive;
		}

		/// <summary>
		/// Each typed overload forwards to the Primitive overload and casts the result back to its
		/// own type.
		/// </summary>
		public virtual ClumpPrimitive CreatePrimitive(ClumpPrimitive toCopy, Primitive placeBefore) { return (ClumpPrimitive)CreatePrimitive((Primitive)toCopy, placeBefore); }
		public virtual LinePrimitive CreatePrimitive(LinePrimitive toCopy, Primitive placeBefore) { return (LinePrimitive)CreatePrimitive((Primitive)toCopy, placeBefore); }
		public virtual OlePrimitive CreatePrimitive(OlePrimitive toCopy, Primitive placeBefore) { return (OlePrimitive)CreatePrimitive((Primitive)toCopy, placeBefore); }
		public virtual PhotoPrimitive CreatePrimitive(PhotoPrimitive toCopy, Primitive placeBefore) { return (PhotoPrimitive)CreatePrimitive((Primitive)toCopy, placeBefore); }
		public virtual RasterPrimitive CreatePrimitive(RasterPrimitive toCopy, Primitive placeBefore) { return (RasterPrimitive)CreatePrimitive((Primitive)toCopy, placeBefore); }
		public virtual TextPrimitive CreatePrimitive(TextPrimitive toCopy, Primitive placeBefore) { return (TextPrimitive)CreatePrimitive((Primitive)toCopy, placeBefore); }

		/// <summary>
		/// Each XML overload names its own type, and FromXml checks it against the element name
		/// before a record is made.
		/// </summary>
		public virtual ClumpPrimitive CreateXmlClumpPrimitive(Primitive placeBefore, string xml) { return new AdkClumpPrimitive(m_document, this, PrimitiveRecords.FromXml(this, placeBefore, xml, "clump")); }
		public virtual LinePrimitive CreateXmlLinePrimitive(Primitive placeBefore, string xml) { return new AdkLinePrimitive(m_document, this, PrimitiveRecords.FromXml(this, placeBefore, xml, "line")); }
		public virtual OlePrimitive CreateXmlOlePrimitive(Primitive placeBefore, string xml) { return new AdkOlePrimitive(m_document, this, PrimitiveRecords.FromXml(this, placeBefore, xml, "ole")); }
		public virtual PhotoPrimitive CreateXmlPhotoPrimitive(Primitive placeBefore, string xml) { return new AdkPhotoPrimitive(m_document, this, PrimitiveRecords.FromXml(this, placeBefore, xml, "photo")); }
		public virtual RasterPrimitive CreateXmlRasterPrimitive(Primitive placeBefore, string xml) { return new AdkRasterPrimitive(m_document, this, PrimitiveRecords.FromXml(this, placeBefore, xml, "raster")); }
		public virtual TextPrimitive CreateXmlTextPrimitive(Primitive placeBefore, string xml) { return new AdkTextPrimitive(m_document, this, PrimitiveRecords.FromXml(this, placeBefore, xml, "text")); }
	}

	internal partial class AdkLinePrimitive
	{
		public override string LinestyleName
		{
			get { return m_document.GetText(m_rec, "linestyle") ?? ""; }
			set { m_document.SetText(m_rec, "linestyle", value); }
		}

		public override Polyline Polyline
		{
			// The line's geometry lives in "points" and "arcs", which Transform recognises by the
			// presence of "arcs".
			get { return PrimitiveRecords.GetPolyline(m_document, m_rec); }
			set { PrimitiveRecords.SetPolyline(m_document, m_rec, value); }
		}

		public override bool StartMark
		{
			get { return m_document.GetFlag(m_rec, "startMark", false); }
			set { m_document.SetFlag(m_rec, "startMark", value); }
		}

		public override bool EndMark
		{
			get { return m_document.GetFlag(m_rec, "endMark", false); }
			set { m_document.SetFlag(m_rec, "endMark", value); }
		}
	}

	/// <summary>
	/// A text: its axes (origin at the justification point), xhtml text, character style, and the
	/// layout values. The kernel has no font metrics: a character is taken as 0.6 of the font size
	/// wide and a line as the font size (times YFactor) high.
	/// </summary>
	internal partial class AdkTextPrimitive
	{
		public override Axes Axes
		{
			get { return ObjParts.GetAxes(m_document, m_rec); }
			set
			{
				// The origin is kept twice, in "axes" and as the single point in "points", so both
				// are written together.
				ObjParts.SetAxes(m_document, m_rec, value);
				m_document.SetNumbers(m_rec, "points", value.Origin.X, value.Origin.Y, value.Origin.Z);
			}
		}

		public override string CharstyleName
		{
			get { return m_document.GetText(m_rec, "charstyle") ?? ""; }
			set { m_document.SetText(m_rec, "charstyle", value); }
		}

		public override string LinestyleName
		{
			get { return m_document.GetText(m_rec, "linestyle") ?? ""; }
			set { m_document.SetText(m_rec, "linestyle", value); }
		}

		public override TextDirection Direction
		{
			// Direction and justification are stored as the integer value of their enum, 0 when
			// unset.
			get { return (TextDirection)(int)m_document.GetNumber(m_rec, "direction", 0); }
			set { m_document.SetNumber(m_rec, "direction", (int)value); }
		}

		public override Justification Justification
		{
			get { return (Justification)(int)m_document.GetNumber(m_rec, "justification", 0); }
			set { m_document.SetNumber(m_rec, "justification", (int)value); }
		}

		public override bool IsPoint
		{
			get { return m_document.GetFlag(m_rec, "isPoint", false); }
			set { m_document.SetFlag(m_rec, "isPoint", value); }
		}

		public override RichString Text
		{
			get { return RichString.FromXhtml(m_document.GetText(m_rec, "text") ?? ""); }
			set
			{
				if (value == null)
					throw new ArgumentNullException("value");
				m_document.SetText(m_rec, "text", value.Xhtml());
			}
		}

		/// <summary>The kernel keeps no computed text, so the expanded text is the text.</summary>
		public override RichString ExpandedText { get { return Text; } }

		public override double WrapAt
		{
			get { return m_document.GetNumber(m_rec, "wrapAt", 0); }
			set { m_document.SetNumber(m_rec, "wrapAt", value); }
		}

		public override double YFactor
		{
			// An unset factor reads as 1, which makes the line height equal to the font size.
			get { return m_document.GetNumber(m_rec, "yFactor", 1); }
			set { m_document.SetNumber(m_rec, "yFactor", value); }
		}

		/// <summary>The character style's height (5 without one) at the text's scale.</summary>
		public override double FontSize
		{
			get
			{
				// With no character style of that name the height is 5. The result is scaled by
				// the axes, so height 2.5 at scale 2 gives 5.
				Charstyle style = m_document.FindCharstyle(CharstyleName);
				return (style == null ? 5.0 : style.Definition.Height) * Axes.Scale;
			}
		}

		public override TextStyle TextStyle
		{
			get
			{
				Charstyle style = m_document.FindCharstyle(CharstyleName);
				var ts = new TextStyle();
				ts.Face = style == null ? "" : style.Definition.FontName ?? "";
				ts.Size = FontSize;
				return ts;
			}
		}

		string[] lines()
		{
			// Trailing paragraph separators are trimmed first, so a text ending in a paragraph
			// break does not count an empty last line. The rest is split at newlines, line
			// separators and paragraph separators. An empty text still gives one line of length 0.
			return (Text.Text ?? "").TrimEnd(RichString.ParagraphSeparator).Split('\n', RichString.LineSeparator, RichString.ParagraphSeparator);
		}

		public override double Width
		{
			get
			{
				int longest = 0;
				foreach (string line in lines()) longest = Math.Max(longest, line.Length);
				// Width is the longest line's character count times 0.6 of the font size, capped
				// at WrapAt when that is positive. For example, 10 characters at size 5 give 30,
				// or 20 with WrapAt 20.
				double width = longest * 0.6 * FontSize;
				return WrapAt > 0 ? Math.Min(width, WrapAt) : width;
			}
		}

		/// <summary>
		/// Height is the number of lines times the font size and YFactor, so 3 lines at size 5 with
		/// factor 1.2 give 18.
		/// </summary>
		public override double Height { get { return lines().Length * FontSize * YFactor; } }

		/// <summary>The box the text takes, placed on its axes by the justification.</summary>
		public override Polyline Boundary
		{
			get
			{
				Axes axes = Axes;
				double w = Width, h = Height;
				int j = (int)Justification;
				// The justification's integer gives the column as j % 3 and the row as j / 3, and
				// each step moves the box back by half its size. So j = 0 puts the origin at the
				// box's corner of least x and y along the axes, j = 4 at its centre, and j = 8 at
				// its corner of greatest x and y.
				double x0 = -w * (j % 3) / 2, y0 = -h * (j / 3) / 2;
				// Box corners are mapped through the origin and the x and y axes only. Width and
				// Height already carry the axes' scale through FontSize.
				Func<double, double, Point> at = (x, y) => axes.Origin + axes.XAxis * x + axes.YAxis * y;
				return new Polyline(at(x0, y0), at(x0 + w, y0), at(x0 + w, y0 + h), at(x0, y0 + h), at(x0, y0));
			}
		}
	}

	internal unsafe partial class AdkClumpPrimitive
	{
		public override string LinestyleName
		{
			get { return m_document.GetText(m_rec, "linestyle") ?? ""; }
			set { m_document.SetText(m_rec, "linestyle", value); }
		}

		public override string MaterialName
		{
			get { return m_document.GetText(m_rec, "material") ?? ""; }
			set { m_document.SetText(m_rec, "material", value); }
		}

		/// <summary>
		/// Each of these reads the polyface from the record again, so every call rebuilds it.
		/// </summary>
		public override bool IsSolid { get { return GetPolyface().IsSolid; } }

		/// <summary>
		/// Stores the polyface. The kernel does not split a polyface into its pieces, so it is one
		/// fragment; the handler may replace or add fragments, and each further fragment becomes a
		/// clump after this one when extra primitives are asked for.
		/// </summary>
		public virtual void SetPolyface(Polyface pf, bool createExtraPrimitives, ClumpPrimitive.PolyfaceFragmentHandler processIt)
		{
			if (pf == null)
				throw new ArgumentNullException("pf");
			var fragments = new List<Polyface> { pf };
			// The handler gets the one-fragment list and may change it. When it returns false its
			// changes are dropped and pf alone is stored.
			if (processIt != null && !processIt(this, fragments))
				fragments = new List<Polyface> { pf };
			// The first fragment replaces this clump's polyface, and an empty list stores pf.
			PrimitiveRecords.SetPolyface(m_document, m_rec, fragments.Count == 0 ? pf : fragments[0]);
			if (!createExtraPrimitives)
				return;
			// The clump's next sibling is the anchor for the extra clumps. Each is inserted before
			// it, so they follow this clump in fragment order, or are appended when this clump is
			// last.
			ulong[] siblings = m_document.Children(m_parent.m_rec, RecKind.Primitive);
			int at = Array.IndexOf(siblings, m_rec);
			Primitive next = at + 1 < siblings.Length ? PrimitiveRecords.Wrap(m_parent, siblings[at + 1]) : null;
			for (int i = 1; i < fragments.Count; i++)
				m_parent.CreateClumpPrimitive(next, fragments[i], MaterialName, LinestyleName, false);
		}

		public override void Reverse()
		{
			// Reads, reverses and writes back the whole polyface.
			Polyface pf = GetPolyface();
			pf.Reverse();
			PrimitiveRecords.SetPolyface(m_document, m_rec, pf);
		}

		public override double Area() { return GetPolyface().Area(); }
		public override double Volume() { return GetPolyface().Volume(); }
		/// <summary>
		/// The boolean operations combine the two stored polyfaces and write the result into this
		/// clump only; the tool's record is not written.
		/// </summary>
		public override void Add(ClumpPrimitive tool) { SetPolyface(GetPolyface().Add(tool.GetPolyface()), false); }
		public override void Subtract(ClumpPrimitive tool) { SetPolyface(GetPolyface().Subtract(tool.GetPolyface()), false); }
		public override void Intersect(ClumpPrimitive tool) { SetPolyface(GetPolyface().Intersect(tool.GetPolyface()), false); }

		/// <summary>Keeps the part above the plane here and puts the part below in a new clump after it.</summary>
		public override void Slice(Plane p, string sectionMat)
		{
			// This clump keeps the part above the plane. The part below becomes a new clump,
			// inserted before this clump's next sibling (that is, right after it) with the same
			// material and line style.
			SlicedPair pair = GetPolyface().Slice(p, sectionMat);
			SetPolyface(pair.Above, false);
			ulong[] siblings = m_document.Children(m_parent.m_rec, RecKind.Primitive);
			int at = Array.IndexOf(siblings, m_rec);
			m_parent.CreateClumpPrimitive(at + 1 < siblings.Length ? PrimitiveRecords.Wrap(m_parent, siblings[at + 1]) : null,
				pair.Below, MaterialName, LinestyleName, false);
		}

		public override void SliceAbove(Plane p, string sectionMat) { SetPolyface(GetPolyface().SliceAbove(p, sectionMat), false); }
		public override void SliceBelow(Plane p, string sectionMat) { SetPolyface(GetPolyface().SliceBelow(p, sectionMat), false); }
		public override Section Section(Plane p) { return GetPolyface().Section(p); }
	}

	internal partial class AdkRasterPrimitive
	{
		public override Path FilePath
		{
			// The file path is stored under "file" and its alias under "fileAlias".
			get { return PrimitiveRecords.GetPath(m_document, m_rec, "file"); }
			set { PrimitiveRecords.SetPath(m_document, m_rec, "file", value); }
		}

		public override RasterTransparency Transparency
		{
			// Stored as the enum's integer value, 0 when unset.
			get { return (RasterTransparency)(int)m_document.GetNumber(m_rec, "transparency", 0); }
			set { m_document.SetNumber(m_rec, "transparency", (int)value); }
		}
	}

	internal partial class AdkPhotoPrimitive
	{
		public override Path WindowDocumentPath
		{
			get { return PrimitiveRecords.GetPath(m_document, m_rec, "windowDocument"); }
			set { PrimitiveRecords.SetPath(m_document, m_rec, "windowDocument", value); }
		}

		public override Path WindowPath
		{
			get { return PrimitiveRecords.GetPath(m_document, m_rec, "window"); }
			set { PrimitiveRecords.SetPath(m_document, m_rec, "window", value); }
		}

		public override View View
		{
			// The view is read from and written to this primitive's own record by AdkSavedView.
			get { return AdkSavedView.ReadView(m_document, m_rec); }
			set { AdkSavedView.WriteView(m_document, m_rec, value); }
		}
	}

	// What every primitive wrapper shares.
	partial class AdkLinePrimitive
	{
		public override Document Document { get { return m_document.Document; } }
		public override bool IsDeleted { get { return m_document.IsDeletedRecord(m_rec); } }
		public override Extent Extent { get { return m_document.RecordExtent(m_rec); } }
		public override int LinkNumber { get { return (int)m_document.GetNumber(m_rec, "link", 0); } }
		/// <summary>
		/// There is no setter here; Transform flips the stored flag when a transformation mirrors.
		/// </summary>
		public override bool IsMirrored { get { return m_document.GetFlag(m_rec, "mirrored", false); } }
		public override ColorDefinition ColorDefinition
		{
			get { return PrimitiveRecords.GetColor(m_document, m_rec); }
			set { PrimitiveRecords.SetColor(m_document, m_rec, value); }
		}
		public override void Delete() { m_document.DeleteRecord(m_rec); }
		/// <summary>
		/// Attribute lookup hands on the primitive, its object and its layer, tagged 'P', 'O' and
		/// 'L'.
		/// </summary>
		public override AttributeDatum FindAttribute(string path, string mnemonic) { return AttributeRecords.Find(path, mnemonic, 'P', this, 'O', m_parent, 'L', Layer); }
		public override void Transform(Transformation transformation) { PrimitiveRecords.Transform(m_document, m_rec, transformation); }
		public override bool Equals(object obj) { return ObjParts.SameRecord(this, obj); }
		public virtual Primitive createHelper(AdkDocument document, AdkPlainObj parent, ulong parentRec, Primitive placeBefore) { return PrimitiveRecords.Copy(this, parent, placeBefore); }
		public virtual void adoptHelper(AdkDocument document, AdkPlainObj parent, ulong parentRec, Primitive placeBefore)
		{
			// Adopt works with the wrapper's old record and document, so it runs before the fields
			// are replaced.
			m_rec = PrimitiveRecords.Adopt(this, parent, placeBefore);
			m_document = document;
			m_parent = parent;
		}
		/// <summary>Nothing native is held per wrapper: the record stays in its drawing.</summary>
		internal void release() { }
	}
	partial class AdkTextPrimitive
	{
		public override Document Document { get { return m_document.Document; } }
		public override bool IsDeleted { get { return m_document.IsDeletedRecord(m_rec); } }
		public override Extent Extent { get { return m_document.RecordExtent(m_rec); } }
		public override int LinkNumber { get { return (int)m_document.GetNumber(m_rec, "link", 0); } }
		public override bool IsMirrored { get { return m_document.GetFlag(m_rec, "mirrored", false); } }
		public override ColorDefinition ColorDefinition
		{
			get { return PrimitiveRecords.GetColor(m_document, m_rec); }
			set { PrimitiveRecords.SetColor(m_document, m_rec, value); }
		}
		public override void Delete() { m_document.DeleteRecord(m_rec); }
		public override AttributeDatum FindAttribute(string path, string mnemonic) { return AttributeRecords.Find(path, mnemonic, 'P', this, 'O', m_parent, 'L', Layer); }
		public override void Transform(Transformation transformation) { PrimitiveRecords.Transform(m_document, m_rec, transformation); }
		public override bool Equals(object obj) { return ObjParts.SameRecord(this, obj); }
		public virtual Primitive createHelper(AdkDocument document, AdkPlainObj parent, ulong parentRec, Primitive placeBefore) { return PrimitiveRecords.Copy(this, parent, placeBefore); }
		public virtual void adoptHelper(AdkDocument document, AdkPlainObj parent, ulong parentRec, Primitive placeBefore)
		{
			// As for lines, the fields are replaced only after Adopt has returned the new record.
			m_rec = PrimitiveRecords.Adopt(this, parent, placeBefore);
			m_document = document;
			m_parent = parent;
		}
		/// <summary>Nothing native is held per wrapper: the record stays in its drawing.</summary>
		internal void release() { }
	}
	partial class AdkClumpPrimitive
	{
		public override Document Document { get { return m_document.Document; } }
		public override bool IsDeleted { get { return m_document.IsDeletedRecord(m_rec); } }
		public override Extent Extent { get { return m_document.RecordExtent(m_rec); } }
		public override int LinkNumber { get { return (int)m_document.GetNumber(m_rec, "link", 0); } }
		public override bool IsMirrored { get { return m_document.GetFlag(m_rec, "mirrored", false); } }
		public override ColorDefinition ColorDefinition
		{
			get { return PrimitiveRecords.GetColor(m_document, m_rec); }
			set { PrimitiveRecords.SetColor(m_document, m_rec, value); }
		}
		public override void Delete() { m_document.DeleteRecord(m_rec); }
		public override AttributeDatum FindAttribute(string path, string mnemonic) { return AttributeRecords.Find(path, mnemonic, 'P', this, 'O', m_parent, 'L', Layer); }
		public override void Transform(Transformation transformation) { PrimitiveRecords.Transform(m_document, m_rec, transformation); }
		public override bool Equals(object obj) { return ObjParts.SameRecord(this, obj); }
		public virtual Primitive createHelper(AdkDocument document, AdkPlainObj parent, ulong parentRec, Primitive placeBefore) { return PrimitiveRecords.Copy(this, parent, placeBefore); }
		public virtual void adoptHelper(AdkDocument document, AdkPlainObj parent, ulong parentRec, Primitive placeBefore)
		{
			// A clump adopted from another document is copied with all its polyface arrays and
			// gets a new record and link.
			m_rec = PrimitiveRecords.Adopt(this, parent, placeBefore);
			m_document = document;
			m_parent = parent;
		}
		/// <summary>Nothing native is held per wrapper: the record stays in its drawing.</summary>
		internal void release() { }
	}
	partial class AdkRasterPrimitive
	{
		public override Document Document { get { return m_document.Document; } }
		public override bool IsDeleted { get { return m_document.IsDeletedRecord(m_rec); } }
		public override Extent Extent { get { return m_document.RecordExtent(m_rec); } }
		public override int LinkNumber { get { return (int)m_document.GetNumber(m_rec, "link", 0); } }
		public override bool IsMirrored { get { return m_document.GetFlag(m_rec, "mirrored", false); } }
		public override ColorDefinition ColorDefinition
		{
			get { return PrimitiveRecords.GetColor(m_document, m_rec); }
			set { PrimitiveRecords.SetColor(m_document, m_rec, value); }
		}
		public override void Delete() { m_document.DeleteRecord(m_rec); }
		/// <summary>
		/// Attribute lookup starts at the picture primitive, then its object, then its layer.
		/// </summary>
		public override AttributeDatum FindAttribute(string path, string mnemonic) { return AttributeRecords.Find(path, mnemonic, 'P', this, 'O', m_parent, 'L', Layer); }
		public override void Transform(Transformation transformation) { PrimitiveRecords.Transform(m_document, m_rec, transformation); }
		public override bool Equals(object obj) { return ObjParts.SameRecord(this, obj); }
		public virtual Primitive createHelper(AdkDocument document, AdkPlainObj parent, ulong parentRec, Primitive placeBefore) { return PrimitiveRecords.Copy(this, parent, placeBefore); }
		public virtual void adoptHelper(AdkDocument document, AdkPlainObj parent, ulong parentRec, Primitive placeBefore)
		{
			m_rec = PrimitiveRecords.Adopt(this, parent, placeBefore);
			m_document = document;
			m_parent = parent;
		}
		/// <summary>Nothing native is held per wrapper: the record stays in its drawing.</summary>
		internal void release() { }
		public override string LinestyleName
		{
			get { return m_document.GetText(m_rec, "linestyle") ?? ""; }
			set { m_document.SetText(m_rec, "linestyle", value); }
		}
		/// <summary>
		/// Setting Polyline changes only the boundary; the corners keep their values.
		/// </summary>
		public override Polyline Polyline
		{
			get { return PrimitiveRecords.GetPolyline(m_document, m_rec); }
			set { PrimitiveRecords.SetPolyline(m_document, m_rec, value); }
		}
		/// <summary>
		/// The corner getters throw when the record has no corners yet.
		/// </summary>
		public override Point BottomLeft { get { return PrimitiveRecords.Corner(m_document, m_rec, 0); } }
		public override Point BottomRight { get { return PrimitiveRecords.Corner(m_document, m_rec, 1); } }
		public override Point TopLeft { get { return PrimitiveRecords.Corner(m_document, m_rec, 2); } }
		public override Point TopRight { get { return PrimitiveRecords.Corner(m_document, m_rec, 3); } }
		/// <summary>
		/// SetDestination rewrites both the corners and the boundary, so Polyline then returns the
		/// rectangle.
		/// </summary>
		public override void SetDestination(Point bottomLeft, Point bottomRight, Point topLeft) { PrimitiveRecords.SetCorners(m_document, m_rec, bottomLeft, bottomRight, topLeft); }
	}
	partial class AdkPhotoPrimitive
	{
		public override Document Document { get { return m_document.Document; } }
		public override bool IsDeleted { get { return m_document.IsDeletedRecord(m_rec); } }
		public override Extent Extent { get { return m_document.RecordExtent(m_rec); } }
		public override int LinkNumber { get { return (int)m_document.GetNumber(m_rec, "link", 0); } }
		public override bool IsMirrored { get { return m_document.GetFlag(m_rec, "mirrored", false); } }
		public override ColorDefinition ColorDefinition
		{
			get { return PrimitiveRecords.GetColor(m_document, m_rec); }
			set { PrimitiveRecords.SetColor(m_document, m_rec, value); }
		}
		public override void Delete() { m_document.DeleteRecord(m_rec); }
		public override AttributeDatum FindAttribute(string path, string mnemonic) { return AttributeRecords.Find(path, mnemonic, 'P', this, 'O', m_parent, 'L', Layer); }
		public override void Transform(Transformation transformation) { PrimitiveRecords.Transform(m_document, m_rec, transformation); }
		public override bool Equals(object obj) { return ObjParts.SameRecord(this, obj); }
		public virtual Primitive createHelper(AdkDocument document, AdkPlainObj parent, ulong parentRec, Primitive placeBefore) { return PrimitiveRecords.Copy(this, parent, placeBefore); }
		public virtual void adoptHelper(AdkDocument document, AdkPlainObj parent, ulong parentRec, Primitive placeBefore)
		{
			m_rec = PrimitiveRecords.Adopt(this, parent, placeBefore);
			m_document = document;
			m_parent = parent;
		}
		/// <summary>Nothing native is held per wrapper: the record stays in its drawing.</summary>
		internal void release() { }
		public override string LinestyleName
		{
			get { return m_document.GetText(m_rec, "linestyle") ?? ""; }
			set { m_document.SetText(m_rec, "linestyle", value); }
		}
		public override Polyline Polyline
		{
			get { return PrimitiveRecords.GetPolyline(m_document, m_rec); }
			set { PrimitiveRecords.SetPolyline(m_document, m_rec, value); }
		}
		/// <summary>
		/// Photo corners are read the same way, and the top right is worked out from the other
		/// three.
		/// </summary>
		public override Point BottomLeft { get { return PrimitiveRecords.Corner(m_document, m_rec, 0); } }
		public override Point BottomRight { get { return PrimitiveRecords.Corner(m_document, m_rec, 1); } }
		public override Point TopLeft { get { return PrimitiveRecords.Corner(m_document, m_rec, 2); } }
		public override Point TopRight { get { return PrimitiveRecords.Corner(m_document, m_rec, 3); } }
		/// <summary>
		/// Transform moves these corners and the boundary together, because both are present on the
		/// record.
		/// </summary>
		public override void SetDestination(Point bottomLeft, Point bottomRight, Point topLeft) { PrimitiveRecords.SetCorners(m_document, m_rec, bottomLeft, bottomRight, topLeft); }
	}
	partial class AdkOlePrimitive
	{
		public override Document Document { get { return m_document.Document; } }
		public override bool IsDeleted { get { return m_document.IsDeletedRecord(m_rec); } }
		public override Extent Extent { get { return m_document.RecordExtent(m_rec); } }
		public override int LinkNumber { get { return (int)m_document.GetNumber(m_rec, "link", 0); } }
		public override bool IsMirrored { get { return m_document.GetFlag(m_rec, "mirrored", false); } }
		public override ColorDefinition ColorDefinition
		{
			get { return PrimitiveRecords.GetColor(m_document, m_rec); }
			set { PrimitiveRecords.SetColor(m_document, m_rec, value); }
		}
		public override void Delete() { m_document.DeleteRecord(m_rec); }
		public override AttributeDatum FindAttribute(string path, string mnemonic) { return AttributeRecords.Find(path, mnemonic, 'P', this, 'O', m_parent, 'L', Layer); }
		public override void Transform(Transformation transformation) { PrimitiveRecords.Transform(m_document, m_rec, transformation); }
		public override bool Equals(object obj) { return ObjParts.SameRecord(this, obj); }
		public virtual Primitive createHelper(AdkDocument document, AdkPlainObj parent, ulong parentRec, Primitive placeBefore) { return PrimitiveRecords.Copy(this, parent, placeBefore); }
		public virtual void adoptHelper(AdkDocument document, AdkPlainObj parent, ulong parentRec, Primitive placeBefore)
		{
			m_rec = PrimitiveRecords.Adopt(this, parent, placeBefore);
			m_document = document;
			m_parent = parent;
		}
		/// <summary>Nothing native is held per wrapper: the record stays in its drawing.</summary>
		internal void release() { }
		public override string LinestyleName
		{
			get { return m_document.GetText(m_rec, "linestyle") ?? ""; }
			set { m_document.SetText(m_rec, "linestyle", value); }
		}
		/// <summary>
		/// An OLE primitive's boundary is the rectangle written by SetDestination, unless Polyline
		/// is set separately.
		/// </summary>
		public override Polyline Polyline
		{
			get { return PrimitiveRecords.GetPolyline(m_document, m_rec); }
			set { PrimitiveRecords.SetPolyline(m_document, m_rec, value); }
		}
		public override Point BottomLeft { get { return PrimitiveRecords.Corner(m_document, m_rec, 0); } }
		public override Point BottomRight { get { return PrimitiveRecords.Corner(m_document, m_rec, 1); } }
		public override Point TopLeft { get { return PrimitiveRecords.Corner(m_document, m_rec, 2); } }
		public override Point TopRight { get { return PrimitiveRecords.Corner(m_document, m_rec, 3); } }
		/// <summary>
		/// As for the other pictures, this stores three corners and makes the fourth and the closed
		/// boundary from them.
		/// </summary>
		public override void SetDestination(Point bottomLeft, Point bottomRight, Point topLeft) { PrimitiveRecords.SetCorners(m_document, m_rec, bottomLeft, bottomRight, topLeft); }
	}
}
