/*
 * Implements a window on top of its record in an AdkDocument. Every property reads or writes a
 * named field (text, numbers or flag) of the record m_rec, so the wrapper keeps no state beyond
 * the document and the record number. Phases and saved views are child records that are created
 * through NewRecord and wrapped when asked for. Each phase ties the window to a layer by a layer
 * link number that layerOfLink resolves, and both Extent and SaveAs walk those links. Ownership is
 * a "disowned" flag that FileState turns into ReadOnly, and Save requires the Owned state. The
 * attribute factories create typed attribute records under the window record.
 */
using System;
using System.IO;
using System.Collections.Generic;
using AdkKernel;
using Dravarel.Adk;

namespace Dravarel.AdkImp
{
	/// <summary>
	/// A window record under the document record: name, label, axes, paper, its default saved view;
	/// its phases and saved views are its children.
	/// </summary>
	internal unsafe partial class AdkWindow
	{
		public override Document Document { get { return m_document.Document; } }

		/// <summary>
		/// Deletion is tracked by the document per record, so a wrapper made before Delete reports
		/// true afterwards.
		/// </summary>
		public override bool IsDeleted { get { return m_document.IsDeletedRecord(m_rec); } }

		public override AttributeDatum FindAttribute(string path, string mnemonic)
		{
			return AttributeRecords.Find(path, mnemonic, 'W', this);
		}

		/// <summary>The view selects nothing further here: a window's attributes are the same in every view.</summary>
		public override AttributeDatum FindAttribute(View view, string path, string mnemonic)
		{
			return FindAttribute(path, mnemonic);
		}

		/// <summary>Origin, scale and the three axis vectors, 13 numbers; a window without them has the default axes.</summary>
		public override Axes Axes
		{
			get
			{
				// The 13 numbers have a fixed order. Origin X, Y and Z are at 0-2 and the scale at
				// 3, followed by the X, Y and Z axis vectors at 4-6, 7-9 and 10-12. The setter
				// below writes the same order, so the two must change together.
				double[] n = m_document.GetNumbers(m_rec, "axes");
				// A missing or short field, for example 12 numbers, yields the default Axes.
				// Numbers past the thirteenth are ignored.
				if (n.Length < 13)
					return new Axes();
				return new Axes(new Point(n[0], n[1], n[2]), n[3], new Vector(n[4], n[5], n[6]), new Vector(n[7], n[8], n[9]), new Vector(n[10], n[11], n[12]));
			}
			set
			{
				m_document.SetNumbers(m_rec, "axes", value.Origin.X, value.Origin.Y, value.Origin.Z, value.Scale,
					value.XAxis.X, value.XAxis.Y, value.XAxis.Z, value.YAxis.X, value.YAxis.Y, value.YAxis.Z,
					value.ZAxis.X, value.ZAxis.Y, value.ZAxis.Z);
			}
		}

		/// <summary>The saved view set as default, else the first saved view, else null.</summary>
		public override SavedView DefaultSavedView
		{
			get
			{
				// The default is kept as the saved view's record number in decimal text, and
				// ulong.Parse throws on text that is not such a number.
				string d = m_document.GetText(m_rec, "defaultView");
				// If the default's record has since been deleted, it is skipped and the first
				// saved-view child is used instead. If there are no saved views, the result is
				// null.
				if (d != null && !m_document.IsDeletedRecord(ulong.Parse(d)))
					return new AdkSavedView(m_document, this, ulong.Parse(d));
				ulong[] views = m_document.Children(m_rec, RecKind.SavedView);
				return views.Length == 0 ? null : new AdkSavedView(m_document, this, views[0]);
			}
		}

		public override void SetDefaultSavedView(SavedView existing)
		{
			// Only a saved view of this same document is accepted, and its live record must be a
			// direct child of this window. A wrapper of another type, a view of another document,
			// a deleted view or another window's view all throw.
			AdkSavedView view = existing as AdkSavedView;
			if (view == null || view.m_document != m_document || m_document.IsDeletedRecord(view.m_rec)
				|| m_document.ParentOf(view.m_rec) != m_rec)
				throw new ArgumentException("not a saved view of this window", "existing");
			// The record number is stored as text so that DefaultSavedView can parse it back.
			m_document.SetText(m_rec, "defaultView", view.m_rec.ToString());
		}

		/// <summary>The union of the extents of the layers its phases draw.</summary>
		public override Extent Extent
		{
			get
			{
				// Starting from the empty extent means a window with no phases, or with no phase
				// whose layer resolves, returns Extent.Nothing.
				Extent e = Extent.Nothing();
				foreach (ulong phase in m_document.Children(m_rec, RecKind.Phase))
				{
					// A phase with no layer field reads 0. A link number that layerOfLink cannot
					// resolve gives null, and that phase adds nothing. Two phases on one layer
					// union the same extent twice, which leaves the result unchanged.
					AdkLayer layer = m_document.layerOfLink((int)m_document.GetNumber(phase, "layer", 0));
					if (layer != null)
						e = e | layer.Extent;
				}
				return e;
			}
		}

		/// <summary>The document's state, read-only once the window is disowned.</summary>
		public override FileState FileState
		{
			// The disowned flag overrides the document: a disowned window of an owned document
			// reports ReadOnly, and this is the value Save checks.
			get { return m_document.GetFlag(m_rec, "disowned", false) ? FileState.ReadOnly : m_document.FileState; }
		}

		public override bool IsModified { get { return m_document.IsModified; } }

		public override string Label
		{
			// A missing field reads as an empty string, so callers never see null.
			get { return m_document.GetText(m_rec, "label") ?? ""; }
			set { m_document.SetText(m_rec, "label", value); }
		}

		public override string Name
		{
			get { return m_document.GetText(m_rec, "name") ?? ""; }
			set { m_document.SetText(m_rec, "name", value); }
		}

		/// <summary>Width, height and the left, right, top and bottom margins.</summary>
		public override Paper Paper
		{
			get
			{
				double[] n = m_document.GetNumbers(m_rec, "paper");
				var p = new Paper();
				// Only exactly six numbers are used. Any other count, including none, returns a
				// default Paper.
				if (n.Length == 6)
				{
					p.Width = n[0]; p.Height = n[1]; p.LeftMargin = n[2]; p.RightMargin = n[3]; p.TopMargin = n[4]; p.BottomMargin = n[5];
				}
				return p;
			}
			set { m_document.SetNumbers(m_rec, "paper", value.Width, value.Height, value.LeftMargin, value.RightMargin, value.TopMargin, value.BottomMargin); }
		}

		/// <summary>
		/// Removes the window record from the document, after which wrappers of it report
		/// IsDeleted.
		/// </summary>
		public override void Delete() { m_document.DeleteRecord(m_rec); }

		public override void Disown() { m_document.SetFlag(m_rec, "disowned", true); }

		/// <summary>A window of a read-only document cannot be owned.</summary>
		public override void Own()
		{
			// The check runs before the flag is cleared, so a document that fails it leaves the
			// window disowned.
			m_document.checkOwned("the window's document is read-only");
			m_document.SetFlag(m_rec, "disowned", false);
		}

		/// <summary>The window is kept in its document, so saving it saves the document.</summary>
		public override void Save()
		{
			// FileState folds in both the disowned flag and the document's own state, so either
			// one makes this throw before anything is written.
			if (FileState != FileState.Owned)
				throw new InvalidOperationException("the window is not owned");
			m_document.Save();
		}

		/// <summary>Writes a drawing file holding this window and the layers its phases draw.</summary>
		public override void SaveAs(string pathname)
		{
			// The window record goes first, then each distinct layer record in phase order. The
			// Contains test keeps a layer drawn by several phases from being listed twice.
			var recs = new List<ulong> { m_rec };
			foreach (ulong phase in m_document.Children(m_rec, RecKind.Phase))
			{
				AdkLayer layer = m_document.layerOfLink((int)m_document.GetNumber(phase, "layer", 0));
				if (layer != null && !recs.Contains(layer.m_rec))
					recs.Add(layer.m_rec);
			}
			// File.Create makes or truncates the file before the document interlock is taken. Both
			// are disposed when Write returns or throws.
			using (FileStream file = File.Create(pathname))
			using (DocInterlock l = new DocInterlock(m_document, false, false))
				AdkNative.Write(l.adkDoc(), file, recs.ToArray());
		}

		public virtual Phase CreatePhase(int layerLinkNumber, PhaseStatus status, Phase placeBefore)
		{
			// before() turns the place into a record number, 0 when none is given. It throws
			// before any record is created if the phase belongs to another window or document.
			ulong rec = m_document.NewRecord(m_rec, RecKind.Phase, before(placeBefore as AdkPhase));
			// The layer link number and the status are stored as plain numbers, which are the
			// forms Extent and SaveAs read back.
			m_document.SetNumber(rec, "layer", layerLinkNumber);
			m_document.SetNumber(rec, "status", (int)status);
			return new AdkPhase(m_document, this, rec);
		}

		/// <summary>A phase of another window cannot be a place to insert before.</summary>
		ulong before(AdkPhase placeBefore)
		{
			// 0 is the same no-place value that CreateSavedView passes to NewRecord.
			if (placeBefore == null)
				return 0;
			if (placeBefore.m_document != m_document || m_document.ParentOf(placeBefore.m_rec) != m_rec)
				throw new ArgumentOutOfRangeException("placeBefore");
			return placeBefore.m_rec;
		}

		public virtual SavedView CreateSavedView(string name, View view)
		{
			// The check comes before the record is made, so a null name leaves no half-built
			// record behind.
			if (name == null)
				throw new ArgumentNullException("name");
			ulong rec = m_document.NewRecord(m_rec, RecKind.SavedView, 0);
			m_document.SetText(rec, "name", name);
			AdkSavedView.WriteView(m_document, rec, view);
			return new AdkSavedView(m_document, this, rec);
		}

		public virtual SavedView CreateSavedView(SavedView existing)
		{
			// Only the name and the view are taken, so the source may belong to any window or
			// document.
			return CreateSavedView(existing.Name, existing.View);
		}

		/// <summary>Nothing native is held per wrapper: the record stays in its drawing.</summary>
		internal void release() { }

		public override bool Equals(object obj)
		{
			AdkWindow other = obj as AdkWindow;
			// Two wrappers are equal when they name the same record of the same document,
			// whichever instance made them.
			return other != null && other.m_document == m_document && other.m_rec == m_rec;
		}

		/// <summary>
		/// Each factory creates a new attribute record of its AttType under the window record and
		/// wraps it in the matching typed datum.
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
		/// The cast to AttributeDatum makes overload resolution pick the general
		/// CreateAttributeDatum. Without it, the call would resolve to this same overload and
		/// recurse. The result is cast back to the type passed in.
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
