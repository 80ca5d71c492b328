/*
 * Exposes a layer that is stored as a kernel document record, reading and writing each property as
 * a named field of that record through the owning AdkDocument. Absent fields read as defaults. A
 * wrapper holds only the document and the record number, and two wrappers are equal when both
 * match. Ownership is a "disowned" flag on the record that makes the reported file state
 * read-only, and saving goes through the document as a whole. Creating objects and attributes adds
 * child records under the layer and wraps them in the matching Adk types.
 */
using System;
using AdkKernel;
using Dravarel.Adk;

namespace Dravarel.AdkImp
{
	/// <summary>
	/// A layer record under the document record: name, label, link number; its object classes
	/// (Ocd records) hold its objects.
	/// </summary>
	internal partial class AdkLayer
	{
		public override Document Document { get { return m_document.Document; } }

		public override bool IsDeleted { get { return m_document.IsDeletedRecord(m_rec); } }

		public override AttributeDatum FindAttribute(string path, string mnemonic)
		{
			// The character 'L' and the layer itself are passed to the shared attribute lookup.
			return AttributeRecords.Find(path, mnemonic, 'L', this);
		}

		public override Extent Extent { get { return m_document.RecordExtent(m_rec); } }

		/// <summary>The document's state, read-only once the layer is disowned.</summary>
		public override FileState FileState
		{
			// The flag is checked first, so a disowned layer reports ReadOnly even in an owned
			// document; otherwise the document's own state is reported.
			get { return m_document.GetFlag(m_rec, "disowned", false) ? FileState.ReadOnly : m_document.FileState; }
		}

		public override bool IsModified { get { return m_document.IsModified; } }

		public override bool IsTemporary { get { return m_document.GetFlag(m_rec, "temporary", false); } }

		public override string Label
		{
			// An absent label reads as an empty string, never null; Name behaves the same.
			get { return m_document.GetText(m_rec, "label") ?? ""; }
			set { m_document.SetText(m_rec, "label", value); }
		}

		/// <summary>
		/// A layer with no stored link number reports 0.
		/// </summary>
		public override int LinkNumber { get { return (int)m_document.GetNumber(m_rec, "link", 0); } }

		public override string Name
		{
			get { return m_document.GetText(m_rec, "name") ?? ""; }
			set { m_document.SetText(m_rec, "name", value); }
		}

		public override int HighestObjLinkNumber { get { return ObjRecords.HighestLink(m_document, m_rec); } }

		public override void Delete() { m_document.DeleteRecord(m_rec); }

		/// <summary>
		/// Only the record's flag changes; from then on FileState reads ReadOnly.
		/// </summary>
		public override void Disown() { m_document.SetFlag(m_rec, "disowned", true); }

		/// <summary>A layer of a read-only document cannot be owned.</summary>
		public override void Own()
		{
			// The document check runs before the flag is written.
			m_document.checkOwned("the layer's document is read-only");
			m_document.SetFlag(m_rec, "disowned", false);
		}

		/// <summary>The layer is kept in its document, so saving it saves the document.</summary>
		public override void Save()
		{
			// FileState is not Owned both for a disowned layer and for a document that is not
			// itself owned, so either case throws here.
			if (FileState != FileState.Owned)
				throw new InvalidOperationException("the layer is not owned");
			m_document.Save();
		}

		/// <summary>
		/// The kernel's wildcard routine is matched against the current name, which is empty when
		/// none is stored.
		/// </summary>
		public virtual bool NameMatches(string wildname) { return AdkNative.WildMatch(wildname, Name); }

		public virtual PlainObj CreatePlainObj(Obj placeBefore, string ocd)
		{
			// ObjRecords.New gets the layer record, placeBefore, the object class name and the
			// kind "plain"; CreateAssembly differs only in the kind.
			return new AdkPlainObj(m_document, this, ObjRecords.New(m_document, m_rec, placeBefore, ocd, "plain"));
		}

		public virtual Assembly CreateAssembly(Obj placeBefore, string ocd)
		{
			return new AdkAssembly(m_document, this, ObjRecords.New(m_document, m_rec, placeBefore, ocd, "assembly"));
		}

		/// <summary>An instance records the library object it stands for and its axes.</summary>
		public virtual Instance CreateInstance(Obj placeBefore, Path libraryObjDocumentPath, string libraryObjLayerName, string libraryObjOcdName, int libraryObjLayerLinkNumber, int libraryObjLinkNumber, Axes instanceAxes)
		{
			// The instance record takes the library object's class name as its own object class.
			ulong rec = ObjRecords.New(m_document, m_rec, placeBefore, libraryObjOcdName, "instance");
			// The library path is stored as two text fields, its alias and its file path.
			m_document.SetText(rec, "libraryAlias", libraryObjDocumentPath.Alias);
			m_document.SetText(rec, "libraryPath", libraryObjDocumentPath.FilePath);
			m_document.SetText(rec, "libraryLayer", libraryObjLayerName);
			m_document.SetNumber(rec, "libraryLayerLink", libraryObjLayerLinkNumber);
			m_document.SetNumber(rec, "libraryObjLink", libraryObjLinkNumber);
			// Thirteen numbers in a fixed order: origin x, y, z, then scale, then three components
			// each for the x, y and z axes. Anything reading "axes" must use the same order.
			m_document.SetNumbers(rec, "axes", instanceAxes.Origin.X, instanceAxes.Origin.Y, instanceAxes.Origin.Z, instanceAxes.Scale,
				instanceAxes.XAxis.X, instanceAxes.XAxis.Y, instanceAxes.XAxis.Z, instanceAxes.YAxis.X, instanceAxes.YAxis.Y, instanceAxes.YAxis.Z,
				instanceAxes.ZAxis.X, instanceAxes.ZAxis.Y, instanceAxes.ZAxis.Z);
			return new AdkInstance(m_document, this, rec);
		}

		public virtual PlainObj CreateObj(Obj placeBefore, PlainObj existing)
		{
			// Each copy overload makes a new record from the existing object and returns the same
			// wrapper kind as its argument.
			return new AdkPlainObj(m_document, this, ObjRecords.Copy(m_document, m_rec, placeBefore, existing));
		}

		public virtual Instance CreateObj(Obj placeBefore, Instance existing)
		{
			return new AdkInstance(m_document, this, ObjRecords.Copy(m_document, m_rec, placeBefore, existing));
		}

		public virtual Assembly CreateObj(Obj placeBefore, Assembly existing)
		{
			return new AdkAssembly(m_document, this, ObjRecords.Copy(m_document, m_rec, placeBefore, existing));
		}

		/// <summary>Nothing native is held per wrapper: the record stays in its drawing.</summary>
		internal void release() { }

		public override bool Equals(object obj)
		{
			AdkLayer other = obj as AdkLayer;
			// Identity is the document reference plus the record number, so separately made
			// wrappers of one record compare equal.
			return other != null && other.m_document == m_document && other.m_rec == m_rec;
		}

		/// <summary>
		/// Each Create…AttributeDatum adds a new attribute record under the layer with the given
		/// mnemonic and the matching kernel type, for example eFLOAT for Single and eASCIISTR for
		/// Text, and wraps it in the matching datum class.
		/// </summary>
		public virtual AreaAttributeDatum CreateAreaAttributeDatum(string mnemonicName) { return new AdkAreaAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eAREA)); }
		public virtual DateAttributeDatum CreateDateAttributeDatum(string mnemonicName) { return new AdkDateAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eDATE)); }
		public virtual DoubleAttributeDatum CreateDoubleAttributeDatum(string mnemonicName) { return new AdkDoubleAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eDOUBLE)); }
		public virtual IntegerAttributeDatum CreateIntegerAttributeDatum(string mnemonicName) { return new AdkIntegerAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eINTEGER)); }
		public virtual LengthAttributeDatum CreateLengthAttributeDatum(string mnemonicName) { return new AdkLengthAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eLENGTH)); }
		public virtual SingleAttributeDatum CreateSingleAttributeDatum(string mnemonicName) { return new AdkSingleAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eFLOAT)); }
		public virtual TextAttributeDatum CreateTextAttributeDatum(string mnemonicName) { return new AdkTextAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eASCIISTR)); }
		public virtual VolumeAttributeDatum CreateVolumeAttributeDatum(string mnemonicName) { return new AdkVolumeAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eVOLUME)); }
		public virtual EnumerationAttributeDatum CreateEnumerationAttributeDatum(string mnemonicName) { return new AdkEnumerationAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eENUM)); }
		public virtual UrlAttributeDatum CreateUrlAttributeDatum(string mnemonicName) { return new AdkUrlAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eURL)); }
		public virtual LinkAttributeDatum CreateLinkAttributeDatum(string mnemonicName) { return new AdkLinkAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eLINK)); }
		/// <summary>
		/// The typed copy overloads go through the untyped CreateAttributeDatum and cast its result
		/// back; a result of another type throws InvalidCastException.
		/// </summary>
		public virtual AreaAttributeDatum CreateAttributeDatum(AreaAttributeDatum existing) { return (AreaAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual DateAttributeDatum CreateAttributeDatum(DateAttributeDatum existing) { return (DateAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual DoubleAttributeDatum CreateAttributeDatum(DoubleAttributeDatum existing) { return (DoubleAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual IntegerAttributeDatum CreateAttributeDatum(IntegerAttributeDatum existing) { return (IntegerAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual LengthAttributeDatum CreateAttributeDatum(LengthAttributeDatum existing) { return (LengthAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual SingleAttributeDatum CreateAttributeDatum(SingleAttributeDatum existing) { return (SingleAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual TextAttributeDatum CreateAttributeDatum(TextAttributeDatum existing) { return (TextAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual VolumeAttributeDatum CreateAttributeDatum(VolumeAttributeDatum existing) { return (VolumeAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual EnumerationAttributeDatum CreateAttributeDatum(EnumerationAttributeDatum existing) { return (EnumerationAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual UrlAttributeDatum CreateAttributeDatum(UrlAttributeDatum existing) { return (UrlAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual LinkAttributeDatum CreateAttributeDatum(LinkAttributeDatum existing) { return (LinkAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
	}
}
