/*
 * Gives each attributed kind (plain objects, assemblies, instances, AdkOcd and the line, text,
 * clump, raster, photo and Ole primitives) the same two families of attribute-datum methods. Each
 * typed Create…AttributeDatum(string) calls AttributeRecords.New, which adds a child record of
 * kind Attribute under the entity's own m_rec in m_document and tags it with the mnemonic and an
 * AttType code. It then wraps that record id in the matching Adk…AttributeDatum, with the entity
 * as parent. Each CreateAttributeDatum(existing) overload does no work itself: it upcasts its
 * argument, calls the overload taking AttributeDatum, and casts the result back to the caller's
 * type. All ten classes carry the same twenty-two members with identical bodies, so a change to
 * one must be repeated in the others.
 */
using AdkKernel;
using Dravarel.Adk;

namespace Dravarel.AdkImp
{
	// The attribute data of objects, classes and primitives: records of kind Attribute under theirs.
	partial class AdkPlainObj
	{
		/// <summary>
		/// Traced for mnemonic "Span": AttributeRecords.New first rejects a null name. It then
		/// calls m_document.NewRecord(m_rec, RecKind.Attribute, 0), making the new record a child
		/// of this object's record. It writes "Span" to the record's "mnemonic" text field and
		/// (int)AttType.eAREA to its "type" number field, then returns the id. The
		/// AdkAreaAttributeDatum built here holds m_document, this object as parent, and that id.
		/// </summary>
		public virtual AreaAttributeDatum CreateAreaAttributeDatum(string mnemonicName) { return new AdkAreaAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eAREA)); }
		/// <summary>
		/// Only the AttType code and the wrapper class differ between these factories. The record
		/// written by New carries just the mnemonic text and the type number, so this call stores
		/// no date value.
		/// </summary>
		public virtual DateAttributeDatum CreateDateAttributeDatum(string mnemonicName) { return new AdkDateAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eDATE)); }
		/// <summary>
		/// Double and Single data are separate kinds: this one is tagged eDOUBLE, while
		/// CreateSingleAttributeDatum stores eFLOAT. The stored type number is what tells the two
		/// records apart in the document.
		/// </summary>
		public virtual DoubleAttributeDatum CreateDoubleAttributeDatum(string mnemonicName) { return new AdkDoubleAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eDOUBLE)); }
		public virtual IntegerAttributeDatum CreateIntegerAttributeDatum(string mnemonicName) { return new AdkIntegerAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eINTEGER)); }
		public virtual LengthAttributeDatum CreateLengthAttributeDatum(string mnemonicName) { return new AdkLengthAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eLENGTH)); }
		/// <summary>
		/// The code used for Single is eFLOAT, not a member named after Single. Any change to this
		/// pairing has to be made on this line and on its nine twins in the other classes.
		/// </summary>
		public virtual SingleAttributeDatum CreateSingleAttributeDatum(string mnemonicName) { return new AdkSingleAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eFLOAT)); }
		/// <summary>
		/// Text data are tagged eASCIISTR. SetText here writes only the mnemonic, so the returned
		/// datum's record has no text value set by this method.
		/// </summary>
		public virtual TextAttributeDatum CreateTextAttributeDatum(string mnemonicName) { return new AdkTextAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eASCIISTR)); }
		public virtual VolumeAttributeDatum CreateVolumeAttributeDatum(string mnemonicName) { return new AdkVolumeAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eVOLUME)); }
		/// <summary>
		/// An enumeration datum is created like the others, with type eENUM. No members or
		/// selection of the enumeration are recorded here, only the name and the type.
		/// </summary>
		public virtual EnumerationAttributeDatum CreateEnumerationAttributeDatum(string mnemonicName) { return new AdkEnumerationAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eENUM)); }
		public virtual UrlAttributeDatum CreateUrlAttributeDatum(string mnemonicName) { return new AdkUrlAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eURL)); }
		/// <summary>
		/// Link data are tagged eLINK; this method records no link target, only the mnemonic and
		/// type.
		/// </summary>
		public virtual LinkAttributeDatum CreateLinkAttributeDatum(string mnemonicName) { return new AdkLinkAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eLINK)); }
		/// <summary>
		/// The upcast to AttributeDatum is what binds this call to the general overload. Passed as
		/// an AreaAttributeDatum, the argument would make overload resolution pick this same method
		/// again, recursing until the stack overflows. The cast back throws InvalidCastException if
		/// the general overload returns another datum type; a null result passes through unchanged.
		/// </summary>
		public virtual AreaAttributeDatum CreateAttributeDatum(AreaAttributeDatum existing) { return (AreaAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual DateAttributeDatum CreateAttributeDatum(DateAttributeDatum existing) { return (DateAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual DoubleAttributeDatum CreateAttributeDatum(DoubleAttributeDatum existing) { return (DoubleAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		/// <summary>
		/// Integer copies take the same route: any type-specific work happens in the general
		/// overload. This wrapper only fixes the static return type, so callers need no downcast.
		/// </summary>
		public virtual IntegerAttributeDatum CreateAttributeDatum(IntegerAttributeDatum existing) { return (IntegerAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual LengthAttributeDatum CreateAttributeDatum(LengthAttributeDatum existing) { return (LengthAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual SingleAttributeDatum CreateAttributeDatum(SingleAttributeDatum existing) { return (SingleAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual TextAttributeDatum CreateAttributeDatum(TextAttributeDatum existing) { return (TextAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		/// <summary>
		/// A null argument upcasts without error and is handed on as null. What happens next
		/// depends only on the general overload.
		/// </summary>
		public virtual VolumeAttributeDatum CreateAttributeDatum(VolumeAttributeDatum existing) { return (VolumeAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual EnumerationAttributeDatum CreateAttributeDatum(EnumerationAttributeDatum existing) { return (EnumerationAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual UrlAttributeDatum CreateAttributeDatum(UrlAttributeDatum existing) { return (UrlAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		/// <summary>
		/// Last copy overload for plain objects. The eleven copy overloads pair one-to-one with the
		/// eleven typed factories above, so every datum type a factory can create has a matching
		/// copy form.
		/// </summary>
		public virtual LinkAttributeDatum CreateAttributeDatum(LinkAttributeDatum existing) { return (LinkAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
	}
	partial class AdkAssembly
	{
		/// <summary>
		/// Assemblies create data exactly as plain objects do, under their own m_rec. New makes no
		/// duplicate check, so two calls with the same mnemonic add two sibling Attribute records.
		/// AttributeRecords.Find compares names case-insensitively and returns the first match that
		/// AttributeData yields.
		/// </summary>
		public virtual AreaAttributeDatum CreateAreaAttributeDatum(string mnemonicName) { return new AdkAreaAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eAREA)); }
		public virtual DateAttributeDatum CreateDateAttributeDatum(string mnemonicName) { return new AdkDateAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eDATE)); }
		public virtual DoubleAttributeDatum CreateDoubleAttributeDatum(string mnemonicName) { return new AdkDoubleAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eDOUBLE)); }
		/// <summary>
		/// With a null mnemonic, New throws ArgumentNullException before NewRecord runs, so no
		/// record is added and no wrapper is built. An empty name is not rejected and produces a
		/// record like any other.
		/// </summary>
		public virtual IntegerAttributeDatum CreateIntegerAttributeDatum(string mnemonicName) { return new AdkIntegerAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eINTEGER)); }
		public virtual LengthAttributeDatum CreateLengthAttributeDatum(string mnemonicName) { return new AdkLengthAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eLENGTH)); }
		public virtual SingleAttributeDatum CreateSingleAttributeDatum(string mnemonicName) { return new AdkSingleAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eFLOAT)); }
		/// <summary>
		/// Worked case: CreateTextAttributeDatum("Note") adds one child record under the assembly,
		/// with mnemonic "Note" and type (int)AttType.eASCIISTR. It returns an
		/// AdkTextAttributeDatum whose parent is this assembly.
		/// </summary>
		public virtual TextAttributeDatum CreateTextAttributeDatum(string mnemonicName) { return new AdkTextAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eASCIISTR)); }
		public virtual VolumeAttributeDatum CreateVolumeAttributeDatum(string mnemonicName) { return new AdkVolumeAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eVOLUME)); }
		public virtual EnumerationAttributeDatum CreateEnumerationAttributeDatum(string mnemonicName) { return new AdkEnumerationAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eENUM)); }
		public virtual UrlAttributeDatum CreateUrlAttributeDatum(string mnemonicName) { return new AdkUrlAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eURL)); }
		/// <summary>
		/// Each call constructs a new wrapper around a new record, even when the mnemonic repeats
		/// an earlier call's.
		/// </summary>
		public virtual LinkAttributeDatum CreateLinkAttributeDatum(string mnemonicName) { return new AdkLinkAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eLINK)); }
		/// <summary>
		/// Same upcast-and-cast-back pattern as in the other classes. For a static
		/// AreaAttributeDatum argument, overload resolution prefers this method to the
		/// AttributeDatum one, so dropping the (AttributeDatum) cast would make it call itself.
		/// </summary>
		public virtual AreaAttributeDatum CreateAttributeDatum(AreaAttributeDatum existing) { return (AreaAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual DateAttributeDatum CreateAttributeDatum(DateAttributeDatum existing) { return (DateAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual DoubleAttributeDatum CreateAttributeDatum(DoubleAttributeDatum existing) { return (DoubleAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual IntegerAttributeDatum CreateAttributeDatum(IntegerAttributeDatum existing) { return (IntegerAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual LengthAttributeDatum CreateAttributeDatum(LengthAttributeDatum existing) { return (LengthAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		/// <summary>
		/// A caller that holds a datum only as AttributeDatum bypasses these typed overloads and
		/// reaches the general one directly, getting an AttributeDatum back.
		/// </summary>
		public virtual SingleAttributeDatum CreateAttributeDatum(SingleAttributeDatum existing) { return (SingleAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual TextAttributeDatum CreateAttributeDatum(TextAttributeDatum existing) { return (TextAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual VolumeAttributeDatum CreateAttributeDatum(VolumeAttributeDatum existing) { return (VolumeAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual EnumerationAttributeDatum CreateAttributeDatum(EnumerationAttributeDatum existing) { return (EnumerationAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual UrlAttributeDatum CreateAttributeDatum(UrlAttributeDatum existing) { return (UrlAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		/// <summary>
		/// The cast on the result is checked at run time. If the general overload builds a datum
		/// that is not a LinkAttributeDatum, the mismatch shows up here as InvalidCastException.
		/// </summary>
		public virtual LinkAttributeDatum CreateAttributeDatum(LinkAttributeDatum existing) { return (LinkAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
	}
	partial class AdkInstance
	{
		/// <summary>
		/// The record is parented to the instance's own m_rec, so the new datum hangs under this
		/// instance in the document's record tree rather than under any other record.
		/// </summary>
		public virtual AreaAttributeDatum CreateAreaAttributeDatum(string mnemonicName) { return new AdkAreaAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eAREA)); }
		public virtual DateAttributeDatum CreateDateAttributeDatum(string mnemonicName) { return new AdkDateAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eDATE)); }
		/// <summary>
		/// New has no catch. If SetText or SetNumber throws, the exception propagates after
		/// NewRecord has already added the record, and no wrapper is returned.
		/// </summary>
		public virtual DoubleAttributeDatum CreateDoubleAttributeDatum(string mnemonicName) { return new AdkDoubleAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eDOUBLE)); }
		public virtual IntegerAttributeDatum CreateIntegerAttributeDatum(string mnemonicName) { return new AdkIntegerAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eINTEGER)); }
		public virtual LengthAttributeDatum CreateLengthAttributeDatum(string mnemonicName) { return new AdkLengthAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eLENGTH)); }
		/// <summary>
		/// Single-precision data are tagged eFLOAT, the same code every class in this set uses for
		/// Single.
		/// </summary>
		public virtual SingleAttributeDatum CreateSingleAttributeDatum(string mnemonicName) { return new AdkSingleAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eFLOAT)); }
		public virtual TextAttributeDatum CreateTextAttributeDatum(string mnemonicName) { return new AdkTextAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eASCIISTR)); }
		/// <summary>
		/// Volume data take eVOLUME, while length and area data take eLENGTH and eAREA. Each
		/// measurement kind therefore keeps its own code in the "type" field.
		/// </summary>
		public virtual VolumeAttributeDatum CreateVolumeAttributeDatum(string mnemonicName) { return new AdkVolumeAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eVOLUME)); }
		public virtual EnumerationAttributeDatum CreateEnumerationAttributeDatum(string mnemonicName) { return new AdkEnumerationAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eENUM)); }
		public virtual UrlAttributeDatum CreateUrlAttributeDatum(string mnemonicName) { return new AdkUrlAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eURL)); }
		public virtual LinkAttributeDatum CreateLinkAttributeDatum(string mnemonicName) { return new AdkLinkAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eLINK)); }
		/// <summary>
		/// Copying into an instance goes through the same general overload the other classes call.
		/// This typed form only spares the caller a cast.
		/// </summary>
		public virtual AreaAttributeDatum CreateAttributeDatum(AreaAttributeDatum existing) { return (AreaAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual DateAttributeDatum CreateAttributeDatum(DateAttributeDatum existing) { return (DateAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual DoubleAttributeDatum CreateAttributeDatum(DoubleAttributeDatum existing) { return (DoubleAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual IntegerAttributeDatum CreateAttributeDatum(IntegerAttributeDatum existing) { return (IntegerAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual LengthAttributeDatum CreateAttributeDatum(LengthAttributeDatum existing) { return (LengthAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		/// <summary>
		/// The argument is widened, never narrowed, on the way in, so the upcast itself cannot
		/// fail. The only run-time check is the cast on the returned value.
		/// </summary>
		public virtual SingleAttributeDatum CreateAttributeDatum(SingleAttributeDatum existing) { return (SingleAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual TextAttributeDatum CreateAttributeDatum(TextAttributeDatum existing) { return (TextAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual VolumeAttributeDatum CreateAttributeDatum(VolumeAttributeDatum existing) { return (VolumeAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual EnumerationAttributeDatum CreateAttributeDatum(EnumerationAttributeDatum existing) { return (EnumerationAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual UrlAttributeDatum CreateAttributeDatum(UrlAttributeDatum existing) { return (UrlAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		/// <summary>
		/// Closes the instance overloads; the eleven typed factories and eleven copy overloads
		/// mirror those of every other class here.
		/// </summary>
		public virtual LinkAttributeDatum CreateAttributeDatum(LinkAttributeDatum existing) { return (LinkAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
	}
	partial class AdkOcd
	{
		/// <summary>
		/// AdkOcd builds data the same way as the other classes. The wrapper receives this AdkOcd
		/// as parent, alongside the record id New returns.
		/// </summary>
		public virtual AreaAttributeDatum CreateAreaAttributeDatum(string mnemonicName) { return new AdkAreaAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eAREA)); }
		public virtual DateAttributeDatum CreateDateAttributeDatum(string mnemonicName) { return new AdkDateAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eDATE)); }
		public virtual DoubleAttributeDatum CreateDoubleAttributeDatum(string mnemonicName) { return new AdkDoubleAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eDOUBLE)); }
		/// <summary>
		/// Integer data are tagged eINTEGER. The enum is stored as its (int) value through
		/// SetNumber, so changing AttType's numbering would change what these records hold.
		/// </summary>
		public virtual IntegerAttributeDatum CreateIntegerAttributeDatum(string mnemonicName) { return new AdkIntegerAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eINTEGER)); }
		public virtual LengthAttributeDatum CreateLengthAttributeDatum(string mnemonicName) { return new AdkLengthAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eLENGTH)); }
		public virtual SingleAttributeDatum CreateSingleAttributeDatum(string mnemonicName) { return new AdkSingleAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eFLOAT)); }
		/// <summary>
		/// For eASCIISTR text data, the name "mnemonic" is the key SetText writes and Find later
		/// matches against MnemonicName, ignoring case.
		/// </summary>
		public virtual TextAttributeDatum CreateTextAttributeDatum(string mnemonicName) { return new AdkTextAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eASCIISTR)); }
		public virtual VolumeAttributeDatum CreateVolumeAttributeDatum(string mnemonicName) { return new AdkVolumeAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eVOLUME)); }
		public virtual EnumerationAttributeDatum CreateEnumerationAttributeDatum(string mnemonicName) { return new AdkEnumerationAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eENUM)); }
		/// <summary>
		/// URL data are tagged eURL and, like the rest, start with only the name and type written.
		/// </summary>
		public virtual UrlAttributeDatum CreateUrlAttributeDatum(string mnemonicName) { return new AdkUrlAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eURL)); }
		public virtual LinkAttributeDatum CreateLinkAttributeDatum(string mnemonicName) { return new AdkLinkAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eLINK)); }
		/// <summary>
		/// Widening existing to AttributeDatum selects the general overload; without it this method
		/// would be its own best match.
		/// </summary>
		public virtual AreaAttributeDatum CreateAttributeDatum(AreaAttributeDatum existing) { return (AreaAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual DateAttributeDatum CreateAttributeDatum(DateAttributeDatum existing) { return (DateAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual DoubleAttributeDatum CreateAttributeDatum(DoubleAttributeDatum existing) { return (DoubleAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual IntegerAttributeDatum CreateAttributeDatum(IntegerAttributeDatum existing) { return (IntegerAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual LengthAttributeDatum CreateAttributeDatum(LengthAttributeDatum existing) { return (LengthAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual SingleAttributeDatum CreateAttributeDatum(SingleAttributeDatum existing) { return (SingleAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual TextAttributeDatum CreateAttributeDatum(TextAttributeDatum existing) { return (TextAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual VolumeAttributeDatum CreateAttributeDatum(VolumeAttributeDatum existing) { return (VolumeAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		/// <summary>
		/// Enumeration copies are cast back to EnumerationAttributeDatum, so a wrong result type
		/// fails at this call rather than at the caller's later use.
		/// </summary>
		public virtual EnumerationAttributeDatum CreateAttributeDatum(EnumerationAttributeDatum existing) { return (EnumerationAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual UrlAttributeDatum CreateAttributeDatum(UrlAttributeDatum existing) { return (UrlAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		/// <summary>
		/// Last AdkOcd overload; it has the same shape as in every other class.
		/// </summary>
		public virtual LinkAttributeDatum CreateAttributeDatum(LinkAttributeDatum existing) { return (LinkAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
	}
	partial class AdkLinePrimitive
	{
		/// <summary>
		/// Line primitives create their data under their own record in m_document, through New with
		/// this primitive's m_rec as parent.
		/// </summary>
		public virtual AreaAttributeDatum CreateAreaAttributeDatum(string mnemonicName) { return new AdkAreaAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eAREA)); }
		public virtual DateAttributeDatum CreateDateAttributeDatum(string mnemonicName) { return new AdkDateAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eDATE)); }
		/// <summary>
		/// A double datum on a line primitive is tagged eDOUBLE, exactly as on objects and
		/// instances; the owning kind does not change the type code.
		/// </summary>
		public virtual DoubleAttributeDatum CreateDoubleAttributeDatum(string mnemonicName) { return new AdkDoubleAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eDOUBLE)); }
		public virtual IntegerAttributeDatum CreateIntegerAttributeDatum(string mnemonicName) { return new AdkIntegerAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eINTEGER)); }
		public virtual LengthAttributeDatum CreateLengthAttributeDatum(string mnemonicName) { return new AdkLengthAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eLENGTH)); }
		public virtual SingleAttributeDatum CreateSingleAttributeDatum(string mnemonicName) { return new AdkSingleAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eFLOAT)); }
		/// <summary>
		/// Text data on a line primitive still use eASCIISTR. The primitive's own kind plays no
		/// part in choosing the code.
		/// </summary>
		public virtual TextAttributeDatum CreateTextAttributeDatum(string mnemonicName) { return new AdkTextAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eASCIISTR)); }
		public virtual VolumeAttributeDatum CreateVolumeAttributeDatum(string mnemonicName) { return new AdkVolumeAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eVOLUME)); }
		public virtual EnumerationAttributeDatum CreateEnumerationAttributeDatum(string mnemonicName) { return new AdkEnumerationAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eENUM)); }
		public virtual UrlAttributeDatum CreateUrlAttributeDatum(string mnemonicName) { return new AdkUrlAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eURL)); }
		/// <summary>
		/// The new link record is a sibling of any other Attribute children of this line primitive,
		/// and nothing orders it among them here.
		/// </summary>
		public virtual LinkAttributeDatum CreateLinkAttributeDatum(string mnemonicName) { return new AdkLinkAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eLINK)); }
		/// <summary>
		/// As elsewhere, the upcast prevents self-recursion, and the cast back restores the
		/// caller's static type.
		/// </summary>
		public virtual AreaAttributeDatum CreateAttributeDatum(AreaAttributeDatum existing) { return (AreaAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual DateAttributeDatum CreateAttributeDatum(DateAttributeDatum existing) { return (DateAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual DoubleAttributeDatum CreateAttributeDatum(DoubleAttributeDatum existing) { return (DoubleAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual IntegerAttributeDatum CreateAttributeDatum(IntegerAttributeDatum existing) { return (IntegerAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual LengthAttributeDatum CreateAttributeDatum(LengthAttributeDatum existing) { return (LengthAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		/// <summary>
		/// A null from the general overload casts to SingleAttributeDatum without error, so callers
		/// must handle a null result themselves.
		/// </summary>
		public virtual SingleAttributeDatum CreateAttributeDatum(SingleAttributeDatum existing) { return (SingleAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual TextAttributeDatum CreateAttributeDatum(TextAttributeDatum existing) { return (TextAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual VolumeAttributeDatum CreateAttributeDatum(VolumeAttributeDatum existing) { return (VolumeAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual EnumerationAttributeDatum CreateAttributeDatum(EnumerationAttributeDatum existing) { return (EnumerationAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual UrlAttributeDatum CreateAttributeDatum(UrlAttributeDatum existing) { return (UrlAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		/// <summary>
		/// Ends the line primitive's overloads.
		/// </summary>
		public virtual LinkAttributeDatum CreateAttributeDatum(LinkAttributeDatum existing) { return (LinkAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
	}
	partial class AdkTextPrimitive
	{
		/// <summary>
		/// Text primitives get the same factories. The datum's parent is this AdkTextPrimitive, and
		/// its record sits under the primitive's m_rec.
		/// </summary>
		public virtual AreaAttributeDatum CreateAreaAttributeDatum(string mnemonicName) { return new AdkAreaAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eAREA)); }
		public virtual DateAttributeDatum CreateDateAttributeDatum(string mnemonicName) { return new AdkDateAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eDATE)); }
		public virtual DoubleAttributeDatum CreateDoubleAttributeDatum(string mnemonicName) { return new AdkDoubleAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eDOUBLE)); }
		public virtual IntegerAttributeDatum CreateIntegerAttributeDatum(string mnemonicName) { return new AdkIntegerAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eINTEGER)); }
		public virtual LengthAttributeDatum CreateLengthAttributeDatum(string mnemonicName) { return new AdkLengthAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eLENGTH)); }
		public virtual SingleAttributeDatum CreateSingleAttributeDatum(string mnemonicName) { return new AdkSingleAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eFLOAT)); }
		/// <summary>
		/// A text datum on a text primitive is still an ordinary eASCIISTR attribute record under
		/// m_rec, separate from the primitive's own content.
		/// </summary>
		public virtual TextAttributeDatum CreateTextAttributeDatum(string mnemonicName) { return new AdkTextAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eASCIISTR)); }
		public virtual VolumeAttributeDatum CreateVolumeAttributeDatum(string mnemonicName) { return new AdkVolumeAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eVOLUME)); }
		/// <summary>
		/// As in every class, an enumeration datum starts with only its name and eENUM type.
		/// </summary>
		public virtual EnumerationAttributeDatum CreateEnumerationAttributeDatum(string mnemonicName) { return new AdkEnumerationAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eENUM)); }
		public virtual UrlAttributeDatum CreateUrlAttributeDatum(string mnemonicName) { return new AdkUrlAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eURL)); }
		public virtual LinkAttributeDatum CreateLinkAttributeDatum(string mnemonicName) { return new AdkLinkAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eLINK)); }
		/// <summary>
		/// Copy overloads for text primitives delegate in the same way; changing copy behaviour
		/// means changing the general overload, not these.
		/// </summary>
		public virtual AreaAttributeDatum CreateAttributeDatum(AreaAttributeDatum existing) { return (AreaAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual DateAttributeDatum CreateAttributeDatum(DateAttributeDatum existing) { return (DateAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual DoubleAttributeDatum CreateAttributeDatum(DoubleAttributeDatum existing) { return (DoubleAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual IntegerAttributeDatum CreateAttributeDatum(IntegerAttributeDatum existing) { return (IntegerAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual LengthAttributeDatum CreateAttributeDatum(LengthAttributeDatum existing) { return (LengthAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual SingleAttributeDatum CreateAttributeDatum(SingleAttributeDatum existing) { return (SingleAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		/// <summary>
		/// The TextAttributeDatum overload is chosen by the static type of the caller's argument,
		/// not by the run-time type of the datum.
		/// </summary>
		public virtual TextAttributeDatum CreateAttributeDatum(TextAttributeDatum existing) { return (TextAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual VolumeAttributeDatum CreateAttributeDatum(VolumeAttributeDatum existing) { return (VolumeAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual EnumerationAttributeDatum CreateAttributeDatum(EnumerationAttributeDatum existing) { return (EnumerationAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual UrlAttributeDatum CreateAttributeDatum(UrlAttributeDatum existing) { return (UrlAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		/// <summary>
		/// Closes the text primitive's overloads.
		/// </summary>
		public virtual LinkAttributeDatum CreateAttributeDatum(LinkAttributeDatum existing) { return (LinkAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
	}
	partial class AdkClumpPrimitive
	{
		/// <summary>
		/// Clump primitives create data through New under their own record. A null mnemonic throws
		/// before anything is written.
		/// </summary>
		public virtual AreaAttributeDatum CreateAreaAttributeDatum(string mnemonicName) { return new AdkAreaAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eAREA)); }
		public virtual DateAttributeDatum CreateDateAttributeDatum(string mnemonicName) { return new AdkDateAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eDATE)); }
		public virtual DoubleAttributeDatum CreateDoubleAttributeDatum(string mnemonicName) { return new AdkDoubleAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eDOUBLE)); }
		public virtual IntegerAttributeDatum CreateIntegerAttributeDatum(string mnemonicName) { return new AdkIntegerAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eINTEGER)); }
		public virtual LengthAttributeDatum CreateLengthAttributeDatum(string mnemonicName) { return new AdkLengthAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eLENGTH)); }
		/// <summary>
		/// The Single factory again uses eFLOAT. All ten classes agree on this mapping, so any
		/// change must be applied to all of them at once.
		/// </summary>
		public virtual SingleAttributeDatum CreateSingleAttributeDatum(string mnemonicName) { return new AdkSingleAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eFLOAT)); }
		public virtual TextAttributeDatum CreateTextAttributeDatum(string mnemonicName) { return new AdkTextAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eASCIISTR)); }
		public virtual VolumeAttributeDatum CreateVolumeAttributeDatum(string mnemonicName) { return new AdkVolumeAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eVOLUME)); }
		/// <summary>
		/// Enumeration data on clumps are created empty of members, with only the mnemonic and
		/// eENUM type stored.
		/// </summary>
		public virtual EnumerationAttributeDatum CreateEnumerationAttributeDatum(string mnemonicName) { return new AdkEnumerationAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eENUM)); }
		public virtual UrlAttributeDatum CreateUrlAttributeDatum(string mnemonicName) { return new AdkUrlAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eURL)); }
		public virtual LinkAttributeDatum CreateLinkAttributeDatum(string mnemonicName) { return new AdkLinkAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eLINK)); }
		/// <summary>
		/// Upcast and cast back, as in the other classes. Only the static type differs from the
		/// general overload's result.
		/// </summary>
		public virtual AreaAttributeDatum CreateAttributeDatum(AreaAttributeDatum existing) { return (AreaAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual DateAttributeDatum CreateAttributeDatum(DateAttributeDatum existing) { return (DateAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual DoubleAttributeDatum CreateAttributeDatum(DoubleAttributeDatum existing) { return (DoubleAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual IntegerAttributeDatum CreateAttributeDatum(IntegerAttributeDatum existing) { return (IntegerAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual LengthAttributeDatum CreateAttributeDatum(LengthAttributeDatum existing) { return (LengthAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual SingleAttributeDatum CreateAttributeDatum(SingleAttributeDatum existing) { return (SingleAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual TextAttributeDatum CreateAttributeDatum(TextAttributeDatum existing) { return (TextAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		/// <summary>
		/// If the general overload returns a datum of another type for a volume argument, this cast
		/// throws InvalidCastException.
		/// </summary>
		public virtual VolumeAttributeDatum CreateAttributeDatum(VolumeAttributeDatum existing) { return (VolumeAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual EnumerationAttributeDatum CreateAttributeDatum(EnumerationAttributeDatum existing) { return (EnumerationAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual UrlAttributeDatum CreateAttributeDatum(UrlAttributeDatum existing) { return (UrlAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		/// <summary>
		/// Ends the clump primitive's overloads.
		/// </summary>
		public virtual LinkAttributeDatum CreateAttributeDatum(LinkAttributeDatum existing) { return (LinkAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
	}
	partial class AdkRasterPrimitive
	{
		/// <summary>
		/// Raster primitives follow the same two-step creation: New writes the record and its two
		/// fields, then the wrapper is constructed around the returned id.
		/// </summary>
		public virtual AreaAttributeDatum CreateAreaAttributeDatum(string mnemonicName) { return new AdkAreaAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eAREA)); }
		public virtual DateAttributeDatum CreateDateAttributeDatum(string mnemonicName) { return new AdkDateAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eDATE)); }
		public virtual DoubleAttributeDatum CreateDoubleAttributeDatum(string mnemonicName) { return new AdkDoubleAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eDOUBLE)); }
		public virtual IntegerAttributeDatum CreateIntegerAttributeDatum(string mnemonicName) { return new AdkIntegerAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eINTEGER)); }
		/// <summary>
		/// Length data are tagged eLENGTH; the record stores only the code, not a value.
		/// </summary>
		public virtual LengthAttributeDatum CreateLengthAttributeDatum(string mnemonicName) { return new AdkLengthAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eLENGTH)); }
		public virtual SingleAttributeDatum CreateSingleAttributeDatum(string mnemonicName) { return new AdkSingleAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eFLOAT)); }
		public virtual TextAttributeDatum CreateTextAttributeDatum(string mnemonicName) { return new AdkTextAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eASCIISTR)); }
		public virtual VolumeAttributeDatum CreateVolumeAttributeDatum(string mnemonicName) { return new AdkVolumeAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eVOLUME)); }
		public virtual EnumerationAttributeDatum CreateEnumerationAttributeDatum(string mnemonicName) { return new AdkEnumerationAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eENUM)); }
		/// <summary>
		/// URL data on raster primitives take eURL, the same as on other kinds.
		/// </summary>
		public virtual UrlAttributeDatum CreateUrlAttributeDatum(string mnemonicName) { return new AdkUrlAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eURL)); }
		public virtual LinkAttributeDatum CreateLinkAttributeDatum(string mnemonicName) { return new AdkLinkAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eLINK)); }
		/// <summary>
		/// Delegates to the general copy overload; the explicit upcast is required to avoid calling
		/// this method again.
		/// </summary>
		public virtual AreaAttributeDatum CreateAttributeDatum(AreaAttributeDatum existing) { return (AreaAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual DateAttributeDatum CreateAttributeDatum(DateAttributeDatum existing) { return (DateAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual DoubleAttributeDatum CreateAttributeDatum(DoubleAttributeDatum existing) { return (DoubleAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual IntegerAttributeDatum CreateAttributeDatum(IntegerAttributeDatum existing) { return (IntegerAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual LengthAttributeDatum CreateAttributeDatum(LengthAttributeDatum existing) { return (LengthAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		/// <summary>
		/// Single copies are cast back to SingleAttributeDatum after the general overload returns.
		/// </summary>
		public virtual SingleAttributeDatum CreateAttributeDatum(SingleAttributeDatum existing) { return (SingleAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual TextAttributeDatum CreateAttributeDatum(TextAttributeDatum existing) { return (TextAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual VolumeAttributeDatum CreateAttributeDatum(VolumeAttributeDatum existing) { return (VolumeAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual EnumerationAttributeDatum CreateAttributeDatum(EnumerationAttributeDatum existing) { return (EnumerationAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual UrlAttributeDatum CreateAttributeDatum(UrlAttributeDatum existing) { return (UrlAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		/// <summary>
		/// Closes the raster primitive's overloads.
		/// </summary>
		public virtual LinkAttributeDatum CreateAttributeDatum(LinkAttributeDatum existing) { return (LinkAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
	}
	partial class AdkPhotoPrimitive
	{
		/// <summary>
		/// Photo primitives get identical factories. The new datum's parent is this photo
		/// primitive, and its record is a child of m_rec.
		/// </summary>
		public virtual AreaAttributeDatum CreateAreaAttributeDatum(string mnemonicName) { return new AdkAreaAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eAREA)); }
		public virtual DateAttributeDatum CreateDateAttributeDatum(string mnemonicName) { return new AdkDateAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eDATE)); }
		public virtual DoubleAttributeDatum CreateDoubleAttributeDatum(string mnemonicName) { return new AdkDoubleAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eDOUBLE)); }
		/// <summary>
		/// Integer data are tagged eINTEGER. Repeating a mnemonic here creates a second record, not
		/// a replacement of the first.
		/// </summary>
		public virtual IntegerAttributeDatum CreateIntegerAttributeDatum(string mnemonicName) { return new AdkIntegerAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eINTEGER)); }
		public virtual LengthAttributeDatum CreateLengthAttributeDatum(string mnemonicName) { return new AdkLengthAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eLENGTH)); }
		public virtual SingleAttributeDatum CreateSingleAttributeDatum(string mnemonicName) { return new AdkSingleAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eFLOAT)); }
		/// <summary>
		/// Text data use eASCIISTR on photo primitives too.
		/// </summary>
		public virtual TextAttributeDatum CreateTextAttributeDatum(string mnemonicName) { return new AdkTextAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eASCIISTR)); }
		public virtual VolumeAttributeDatum CreateVolumeAttributeDatum(string mnemonicName) { return new AdkVolumeAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eVOLUME)); }
		public virtual EnumerationAttributeDatum CreateEnumerationAttributeDatum(string mnemonicName) { return new AdkEnumerationAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eENUM)); }
		public virtual UrlAttributeDatum CreateUrlAttributeDatum(string mnemonicName) { return new AdkUrlAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eURL)); }
		public virtual LinkAttributeDatum CreateLinkAttributeDatum(string mnemonicName) { return new AdkLinkAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eLINK)); }
		/// <summary>
		/// Same delegation as the other classes: widen, call the general overload, narrow the
		/// result.
		/// </summary>
		public virtual AreaAttributeDatum CreateAttributeDatum(AreaAttributeDatum existing) { return (AreaAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual DateAttributeDatum CreateAttributeDatum(DateAttributeDatum existing) { return (DateAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual DoubleAttributeDatum CreateAttributeDatum(DoubleAttributeDatum existing) { return (DoubleAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual IntegerAttributeDatum CreateAttributeDatum(IntegerAttributeDatum existing) { return (IntegerAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual LengthAttributeDatum CreateAttributeDatum(LengthAttributeDatum existing) { return (LengthAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual SingleAttributeDatum CreateAttributeDatum(SingleAttributeDatum existing) { return (SingleAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual TextAttributeDatum CreateAttributeDatum(TextAttributeDatum existing) { return (TextAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		/// <summary>
		/// A null result narrows to null without error, while a result of another type throws
		/// InvalidCastException.
		/// </summary>
		public virtual VolumeAttributeDatum CreateAttributeDatum(VolumeAttributeDatum existing) { return (VolumeAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual EnumerationAttributeDatum CreateAttributeDatum(EnumerationAttributeDatum existing) { return (EnumerationAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual UrlAttributeDatum CreateAttributeDatum(UrlAttributeDatum existing) { return (UrlAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		/// <summary>
		/// Ends the photo primitive's overloads.
		/// </summary>
		public virtual LinkAttributeDatum CreateAttributeDatum(LinkAttributeDatum existing) { return (LinkAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
	}
	partial class AdkOlePrimitive
	{
		/// <summary>
		/// Ole primitives create data the same way, under their own m_rec, with this
		/// AdkOlePrimitive as the wrapper's parent.
		/// </summary>
		public virtual AreaAttributeDatum CreateAreaAttributeDatum(string mnemonicName) { return new AdkAreaAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eAREA)); }
		public virtual DateAttributeDatum CreateDateAttributeDatum(string mnemonicName) { return new AdkDateAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eDATE)); }
		public virtual DoubleAttributeDatum CreateDoubleAttributeDatum(string mnemonicName) { return new AdkDoubleAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eDOUBLE)); }
		public virtual IntegerAttributeDatum CreateIntegerAttributeDatum(string mnemonicName) { return new AdkIntegerAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eINTEGER)); }
		public virtual LengthAttributeDatum CreateLengthAttributeDatum(string mnemonicName) { return new AdkLengthAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eLENGTH)); }
		/// <summary>
		/// Single data are tagged eFLOAT here as in every other class.
		/// </summary>
		public virtual SingleAttributeDatum CreateSingleAttributeDatum(string mnemonicName) { return new AdkSingleAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eFLOAT)); }
		public virtual TextAttributeDatum CreateTextAttributeDatum(string mnemonicName) { return new AdkTextAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eASCIISTR)); }
		public virtual VolumeAttributeDatum CreateVolumeAttributeDatum(string mnemonicName) { return new AdkVolumeAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eVOLUME)); }
		/// <summary>
		/// Enumeration data are tagged eENUM. As with every factory, the returned wrapper and its
		/// record are new on each call.
		/// </summary>
		public virtual EnumerationAttributeDatum CreateEnumerationAttributeDatum(string mnemonicName) { return new AdkEnumerationAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eENUM)); }
		public virtual UrlAttributeDatum CreateUrlAttributeDatum(string mnemonicName) { return new AdkUrlAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eURL)); }
		public virtual LinkAttributeDatum CreateLinkAttributeDatum(string mnemonicName) { return new AdkLinkAttributeDatum(m_document, this, AttributeRecords.New(m_document, m_rec, mnemonicName, AttType.eLINK)); }
		/// <summary>
		/// The upcast routes the call to the general overload; without it this overload would be
		/// the best match for its own argument.
		/// </summary>
		public virtual AreaAttributeDatum CreateAttributeDatum(AreaAttributeDatum existing) { return (AreaAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual DateAttributeDatum CreateAttributeDatum(DateAttributeDatum existing) { return (DateAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual DoubleAttributeDatum CreateAttributeDatum(DoubleAttributeDatum existing) { return (DoubleAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual IntegerAttributeDatum CreateAttributeDatum(IntegerAttributeDatum existing) { return (IntegerAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual LengthAttributeDatum CreateAttributeDatum(LengthAttributeDatum existing) { return (LengthAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual SingleAttributeDatum CreateAttributeDatum(SingleAttributeDatum existing) { return (SingleAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		/// <summary>
		/// Text copies are narrowed back to TextAttributeDatum, and the cast fails at run time if
		/// the general overload returns another kind.
		/// </summary>
		public virtual TextAttributeDatum CreateAttributeDatum(TextAttributeDatum existing) { return (TextAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual VolumeAttributeDatum CreateAttributeDatum(VolumeAttributeDatum existing) { return (VolumeAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual EnumerationAttributeDatum CreateAttributeDatum(EnumerationAttributeDatum existing) { return (EnumerationAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		public virtual UrlAttributeDatum CreateAttributeDatum(UrlAttributeDatum existing) { return (UrlAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
		/// <summary>
		/// Last overload of the last class. All ten classes end with the same Link copy member.
		/// </summary>
		public virtual LinkAttributeDatum CreateAttributeDatum(LinkAttributeDatum existing) { return (LinkAttributeDatum)CreateAttributeDatum((AttributeDatum)existing); }
	}
}
