/*
 * Reads and writes a document's kernel records. Nearly every property and helper ends in one
 * AdkNative call made inside a DocInterlock on the document: reads pass false, false and changes
 * pass true, true. Record 0 holds the document-wide values as keyed text, and numbers and flags
 * are stored as that text. Layers, windows, aliases, styles and mnemonics are child records of
 * record 0, found through Children or FindChild; FindChild returns ulong.MaxValue when nothing
 * matches. A weak map keeps one live wrapper per record, and Name, CreateLayer and CreateWindow
 * pass checkOwned before they change anything.
 */
using System;
using System.Collections.Generic;
using System.IO;
using AdkKernel;
using Adk = Dravarel.Adk;

namespace Dravarel.AdkImp
{
    /// <summary>Checked before a call that needs an active conversation; it may throw to refuse.</summary>
    internal delegate void CheckConversation();

    /// <summary>The wrappers over a document's kernel records: its record id and its document.</summary>
    internal interface IDocObject
    {
        /// <summary>
        /// Live compares this value against the key it was stored under, so a wrapper whose Rec has
        /// since changed is no longer taken as the live wrapper of its old record.
        /// </summary>
        ulong Rec { get; set; }
        AdkDocument AdkDocument { get; }
        void disconnect();
    }

    /// <summary>
    /// The document's record half: record 0 of its drawing holds the document's properties, its
    /// windows, layers, styles and aliases hang under it.
    /// </summary>
    internal abstract partial class AdkDocument : IHitSource<Adk.UI.Hit>
    {
        /// <summary>The hit a native link (numbered as a link attribute value) describes in this document.</summary>
        public Adk.UI.Hit HitOf(double[] link) { return DatumRecords.Decode(this, link, 0); }

        /// <summary>
        /// Starts as Owned; checkOwned refuses changes in any other state, and it is skipped on
        /// serialization.
        /// </summary>
        [NonSerialized]
        internal Adk.FileState m_fileState = Adk.FileState.Owned;

        /// <summary>
        /// After DisposeUnmanaged has cleared the field, this returns IntPtr.Zero.
        /// </summary>
        internal unsafe IntPtr mgdsDocumentTag() { return (IntPtr)this.m_gdsDocument; }

        /// <summary>Releases the native document; a document that does not own it overrides this.</summary>
        protected virtual unsafe void DisposeUnmanaged()
        {
            // The field is cleared before CloseDocument, so nothing read through this object
            // afterwards holds a pointer to the closed native document.
            AdkDoc* doc = this.m_gdsDocument;
            this.m_gdsDocument = null;
            AdkNative.CloseDocument(doc);
        }

        #region record access under the document lock

        /// <summary>
        /// One live wrapper per object, layer and primitive record, so == compares them: their
        /// constructors enter themselves here and the readers of records look here first.
        /// </summary>
        [NonSerialized]
        readonly Dictionary<ulong, WeakReference> m_live = new Dictionary<ulong, WeakReference>();

        /// <summary>
        /// A later wrapper for the same record replaces the earlier entry; because the entry is
        /// weak, the wrapper can still be collected.
        /// </summary>
        internal void Keep(ulong rec, object wrapper) { m_live[rec] = new WeakReference(wrapper); }

        /// <summary>The live wrapper of the record while it still stands for that record here, else null.</summary>
        internal T Live<T>(ulong rec) where T : class
        {
            WeakReference w;
            // The result is null when the record was never kept, when its wrapper has been
            // collected, or when the wrapper is not an IDocObject.
            IDocObject o = m_live.TryGetValue(rec, out w) ? w.Target as IDocObject : null;
            // The wrapper must still name this record in this document; the as-cast then returns
            // null when it is not a T.
            return o != null && o.Rec == rec && o.AdkDocument == this ? o as T : null;
        }

        internal unsafe string GetText(ulong rec, string key)
        {
            using (DocInterlock l = new DocInterlock(this, false, false))
                return AdkNative.GetText(l.adkDoc(), rec, key);
        }

        internal unsafe void SetText(ulong rec, string key, string value)
        {
            using (DocInterlock l = new DocInterlock(this, true, true))
                AdkNative.SetText(l.adkDoc(), rec, key, value);
        }

        internal double GetNumber(ulong rec, string key, double dflt)
        {
            // A key that was never set reads as null and yields dflt. Text that is not a number
            // makes double.Parse throw FormatException.
            string v = GetText(rec, key);
            return v == null ? dflt : double.Parse(v, System.Globalization.CultureInfo.InvariantCulture);
        }

        internal void SetNumber(ulong rec, string key, double value)
        {
            // The "R" format round-trips, so GetNumber gives back the same double. A whole value
            // prints with no decimals, for example 3 as "3", which layerOfLink relies on.
            SetText(rec, key, value.ToString("R", System.Globalization.CultureInfo.InvariantCulture));
        }

        internal unsafe double[] GetNumbers(ulong rec, string key)
        {
            using (DocInterlock l = new DocInterlock(this, false, false))
                return AdkNative.GetNumbers(l.adkDoc(), rec, key);
        }

        internal unsafe void SetNumbers(ulong rec, string key, params double[] values)
        {
            using (DocInterlock l = new DocInterlock(this, true, true))
                AdkNative.SetNumbers(l.adkDoc(), rec, key, values);
        }

        internal bool GetFlag(ulong rec, string key, bool dflt)
        {
            string v = GetText(rec, key);
            // Only the text "1" reads as true; any other stored text, such as "true", reads as
            // false.
            return v == null ? dflt : v == "1";
        }

        internal void SetFlag(ulong rec, string key, bool value) { SetText(rec, key, value ? "1" : "0"); }

        internal unsafe ulong[] Children(ulong parent, RecKind kind)
        {
            using (DocInterlock l = new DocInterlock(this, false, false))
                return AdkNative.Children(l.adkDoc(), parent, kind);
        }

        internal unsafe ulong NewRecord(ulong parent, RecKind kind, ulong before)
        {
            using (DocInterlock l = new DocInterlock(this, true, true))
                return AdkNative.NewRecord(l.adkDoc(), parent, kind, before);
        }

        /// <summary>Copies a record of another (or this) document, with its descendants, under parent.</summary>
        internal unsafe ulong CopyRecord(AdkDocument from, ulong rec, ulong parent, ulong before)
        {
            // Only this document, the destination, is taken under the interlock; the source is
            // passed by its native pointer.
            using (DocInterlock l = new DocInterlock(this, true, true))
                return AdkNative.CopyRecord(from.m_gdsDocument, rec, l.adkDoc(), parent, before);
        }

        internal unsafe void MoveRecord(ulong rec, ulong parent, ulong before)
        {
            using (DocInterlock l = new DocInterlock(this, true, true))
                AdkNative.MoveRecord(l.adkDoc(), rec, parent, before);
        }

        internal unsafe void DeleteRecord(ulong rec)
        {
            using (DocInterlock l = new DocInterlock(this, true, true))
                AdkNative.DeleteRecord(l.adkDoc(), rec);
        }

        internal unsafe bool IsDeletedRecord(ulong rec)
        {
            // A disposed document reports every record as deleted without opening an interlock.
            if (this.m_disposed)
                return true;
            using (DocInterlock l = new DocInterlock(this, false, false))
                return AdkNative.IsDeleted(l.adkDoc(), rec);
        }

        internal unsafe ulong ParentOf(ulong rec)
        {
            using (DocInterlock l = new DocInterlock(this, false, false))
                return AdkNative.ParentOf(l.adkDoc(), rec);
        }

        internal unsafe RecKind KindOf(ulong rec)
        {
            using (DocInterlock l = new DocInterlock(this, false, false))
                return AdkNative.KindOf(l.adkDoc(), rec);
        }

        internal unsafe object GetTag(ulong rec)
        {
            using (DocInterlock l = new DocInterlock(this, false, false))
                return AdkNative.GetTag(l.adkDoc(), rec);
        }

        internal unsafe void SetTag(ulong rec, object tag)
        {
            using (DocInterlock l = new DocInterlock(this, true, true))
                AdkNative.SetTag(l.adkDoc(), rec, tag);
        }

        internal unsafe ulong FindChild(ulong parent, RecKind kind, string key, string value)
        {
            using (DocInterlock l = new DocInterlock(this, false, false))
                return AdkNative.FindChild(l.adkDoc(), parent, kind, key, value);
        }

        internal unsafe Adk.Extent RecordExtent(ulong rec)
        {
            double[] b;
            using (DocInterlock l = new DocInterlock(this, false, false))
                b = AdkNative.Bounds(l.adkDoc(), rec);
            // The kernel returns an empty array for a record with no bounds, and six numbers
            // otherwise: the first three form one corner point and the last three the other.
            return b.Length == 0 ? Adk.Extent.Nothing() : new Adk.Extent(new Adk.Point(b[0], b[1], b[2]), new Adk.Point(b[3], b[4], b[5]));
        }

        internal unsafe IntPtr NamePointer(ulong rec)
        {
            using (DocInterlock l = new DocInterlock(this, false, false))
                return AdkNative.NamePointer(l.adkDoc(), rec);
        }

        internal unsafe ulong RecordOfName(IntPtr name)
        {
            using (DocInterlock l = new DocInterlock(this, false, false))
                return AdkNative.RecordOfName(l.adkDoc(), name);
        }

        /// <summary>Refuses a change to a document that is open read-only.</summary>
        internal void checkOwned(string message)
        {
            // The disposal check comes first, so a disposed document reports
            // ObjectDisposedException rather than the message about its file state.
            if (this.m_disposed)
                throw new ObjectDisposedException(typeof(Adk.Document).FullName);
            if (this.m_fileState != Adk.FileState.Owned)
                throw new InvalidOperationException(message);
        }

        internal AdkLayer layerOfLink(int linkNumber)
        {
            // The number is written in invariant text to match how SetNumber stored the link, so
            // link 3 is looked up as "3".
            ulong rec = FindChild(0, RecKind.Layer, "link", linkNumber.ToString(System.Globalization.CultureInfo.InvariantCulture));
            // An existing live wrapper is reused so that == holds between layers; otherwise a new
            // wrapper is made for the record.
            return rec == ulong.MaxValue ? null : Live<AdkLayer>(rec) ?? new AdkLayer(this, this, rec);
        }

        #endregion

        #region IDocument

        public virtual string DocumentLabel
        {
            get { return GetText(0, "label") ?? ""; }
            set { SetText(0, "label", value); }
        }

        public virtual Adk.FileState FileState { get { return this.m_fileState; } }

        public virtual Guid Guid { get { return new Guid(GetText(0, "guid")); } }

        public virtual int HighestLayerLinkNumber
        {
            get
            {
                // With no layers the result is 0, so the first layer CreateLayer makes gets link
                // 1.
                int highest = 0;
                foreach (ulong rec in Children(0, RecKind.Layer))
                    highest = Math.Max(highest, (int)GetNumber(rec, "link", 0));
                return highest;
            }
        }

        public virtual unsafe bool IsModified
        {
            get
            {
                using (DocInterlock l = new DocInterlock(this, false, false))
                    return AdkNative.IsModified(l.adkDoc());
            }
        }

        public virtual bool IsProject { get { return GetFlag(0, "project", false); } }

        public virtual string Name
        {
            get { return GetText(0, "name") ?? ""; }
            set
            {
                checkOwned(SetNameString);
                SetText(0, "name", value);
            }
        }

        public virtual Adk.Point Origin
        {
            get
            {
                double[] o = GetNumbers(0, "origin");
                // Anything other than exactly three stored numbers, including a missing key, reads
                // as the point 0, 0, 0.
                return o.Length == 3 ? new Adk.Point(o[0], o[1], o[2]) : new Adk.Point(0, 0, 0);
            }
            set { SetNumbers(0, "origin", value.X, value.Y, value.Z); }
        }

        /// <summary>The window named principal, else the first window; null in a document without windows.</summary>
        public virtual Adk.Window PrincipalWindow
        {
            get
            {
                // SetPrincipalWindow stores the window's record id as decimal text under this key.
                string p = GetText(0, "principal");
                // A principal window whose record has since been deleted is passed over in favour
                // of the first window.
                if (p != null && !IsDeletedRecord(ulong.Parse(p)))
                    return new AdkWindow(this, this, ulong.Parse(p));
                ulong[] windows = Children(0, RecKind.Window);
                // A new wrapper is made on each read, not looked up through Live.
                return windows.Length == 0 ? null : new AdkWindow(this, this, windows[0]);
            }
        }

        public virtual string ProjectWorkspaceLabel
        {
            get { return GetText(0, "workspace") ?? ""; }
            set
            {
                // The label can be changed only in a project document, while reading it works in
                // any document.
                if (!this.IsProject)
                    throw new InvalidOperationException(ProjectWorkspaceLabelString);
                SetText(0, "workspace", value);
            }
        }

        public virtual bool ShowThousandsSeparator
        {
            get { return GetFlag(0, "thousands", false); }
            set { SetFlag(0, "thousands", value); }
        }

        public virtual bool ShowTrailingZeros
        {
            get { return GetFlag(0, "trailingZeros", false); }
            set { SetFlag(0, "trailingZeros", value); }
        }

        public virtual string StylePath
        {
            get { return GetText(0, "stylePath") ?? ""; }
            set { SetText(0, "stylePath", value); }
        }

        public virtual bool UseObjectScale
        {
            get { return GetFlag(0, "objectScale", false); }
            set { SetFlag(0, "objectScale", value); }
        }

        public virtual unsafe void CopyTo(Stream stream, string basePathOrUri)
        {
            using (DocInterlock l = new DocInterlock(this, false, false))
                AdkNative.Write(l.adkDoc(), stream, new ulong[] { 0 });
        }

        /// <summary>Writes the selected windows, layers, objects or primitives of this document.</summary>
        public virtual unsafe void CopyTo(Stream stream, string basePathOrUri, System.Collections.IEnumerable selection)
        {
            var recs = new List<ulong>();
            // Every item is checked before the interlock is opened, so a foreign item throws
            // before anything reaches the stream. An empty selection writes an empty record list.
            foreach (object item in selection)
            {
                IDocObject rec = item as IDocObject;
                if (rec == null || rec.AdkDocument != this)
                    throw new ArgumentException("selection holds an item of another document", "selection");
                recs.Add(rec.Rec);
            }
            using (DocInterlock l = new DocInterlock(this, false, false))
                AdkNative.Write(l.adkDoc(), stream, recs.ToArray());
        }

        public virtual IEnumerable<Adk.LayerDescriptor> GetLayerDescriptors(string aliasSearchPattern, string nameSearchPattern)
        {
            return new LayerInfoEnumerable(this, aliasSearchPattern, nameSearchPattern);
        }

        public virtual Adk.LayerDescriptor GetLayerDescriptor(int linkNumber)
        {
            AdkLayer layer = layerOfLink(linkNumber);
            // An unknown link number is an error here, whereas layerOfLink returns null for it.
            if (layer == null)
                throw new ArgumentOutOfRangeException("linkNumber", linkNumber, "no such layer");
            return new LayerDescriptorImp(this, layer);
        }

        public virtual void SetPrincipalWindow(Adk.Window existing)
        {
            AdkWindow window = existing as AdkWindow;
            // The window must be live, belong to this document and not be deleted, or the call is
            // refused.
            if (window == null || window.m_document != this || window.IsDeleted)
                throw new InvalidOperationException(SetPrincipalWindowString);
            SetText(0, "principal", window.m_rec.ToString());
        }

        #endregion

        #region IDocumentHelper

        public virtual Adk.Layer CreateLayer(string name)
        {
            checkOwned(CreateLayerString);
            // The number is taken before the new record exists, so the new layer is not counted.
            // With layers linked 1 and 4 the new layer gets 5; a gap such as 2 is never reused.
            int link = this.HighestLayerLinkNumber + 1;
            // The link is written to the new record right after it is made; until then the layer
            // has no link for layerOfLink to find.
            ulong rec = NewRecord(0, RecKind.Layer, 0);
            SetText(rec, "name", name);
            SetNumber(rec, "link", link);
            return new AdkLayer(this, this, rec);
        }

        public virtual Adk.Window CreateWindow(string name)
        {
            checkOwned(CreateWindowString);
            ulong rec = NewRecord(0, RecKind.Window, 0);
            SetText(rec, "name", name);
            return new AdkWindow(this, this, rec);
        }

        /// <summary>Copies the first window of the drawing in the stream, named name.</summary>
        public virtual unsafe Adk.Window CreateWindow(string name, Stream stream)
        {
            checkOwned(CreateWindowString);
            // The stream is read into a separate native document, which the finally block closes
            // whether the copy succeeds or throws, including when the stream has no window.
            AdkDoc* src = AdkNative.ReadDocument(name, stream);
            try
            {
                ulong[] windows = AdkNative.Children(src, 0, RecKind.Window);
                if (windows.Length == 0)
                    throw new ArgumentException("the stream holds no window", "stream");
                ulong rec;
                using (DocInterlock l = new DocInterlock(this, true, true))
                    rec = AdkNative.CopyRecord(src, windows[0], l.adkDoc(), 0, 0);
                // The name is set on the copy in this document, not on the source window.
                SetText(rec, "name", name);
                return new AdkWindow(this, this, rec);
            }
            finally
            {
                AdkNative.CloseDocument(src);
            }
        }

        public virtual IEnumerable<Adk.Alias> GetAliases(int aliasType)
        {
            return GetAliases(aliasType, "*");
        }

        public virtual Adk.Alias CreateAlias(int aliasType, string name, string pathOrUri, bool Expandable)
        {
            // The type is stored as a number, and the returned wrapper is looked up by type and
            // name rather than by this record.
            ulong rec = NewRecord(0, RecKind.Alias, 0);
            SetNumber(rec, "type", aliasType);
            SetText(rec, "name", name);
            SetText(rec, "path", pathOrUri);
            SetFlag(rec, "expandable", Expandable);
            return new AliasInfoImp(this, (AliasTable.FileClass)aliasType, name);
        }

        /// <summary>The alias's folder joined with the path; a path without an alias stands as it is.</summary>
        public virtual string ResolvePath(int aliasType, Adk.Path path)
        {
            // A path without an alias comes back as its file path unchanged.
            if (string.IsNullOrEmpty(path.Alias))
                return path.FilePath;
            ulong rec = AliasTable.Find(this, (AliasTable.FileClass)aliasType, path.Alias);
            if (rec == ulong.MaxValue)
                throw new ArgumentOutOfRangeException("path", path.ToString(), "no such alias");
            // Path.Combine joins the alias folder and the file path, so "C:\lib" and "a\b.dwg"
            // give "C:\lib\a\b.dwg". A rooted file path replaces the folder entirely.
            return System.IO.Path.Combine(GetText(rec, "path"), path.FilePath);
        }

        /// <summary>
        /// The path of a file relative to the first alias of the type whose folder holds it (the hinted
        /// alias first), else the file's own path.
        /// </summary>
        public virtual Adk.Path GetPath(int aliasType, string filename, string aliasHint)
        {
            string full = System.IO.Path.GetFullPath(filename);
            var recs = new List<ulong>(AliasTable.Recs(this, (AliasTable.FileClass)aliasType));
            // Aliases named by the hint sort ahead of the rest: when b matches the hint and a does
            // not, true.CompareTo(false) is 1, so a goes after b. List.Sort is not stable, so the
            // others may come in any order.
            recs.Sort((a, b) => (GetText(b, "name") == aliasHint).CompareTo(GetText(a, "name") == aliasHint));
            foreach (ulong rec in recs)
            {
                // The trailing separator is trimmed and then added back once, so folder "C:\a"
                // matches "C:\a\b.txt" but not "C:\ab.txt".
                string folder = System.IO.Path.GetFullPath(GetText(rec, "path")).TrimEnd(System.IO.Path.DirectorySeparatorChar) + System.IO.Path.DirectorySeparatorChar;
                if (full.StartsWith(folder, StringComparison.OrdinalIgnoreCase))
                    return new Adk.Path(GetText(rec, "name"), full.Substring(folder.Length));
            }
            // When no alias folder holds the file, the filename comes back as given, not in its
            // full form.
            return new Adk.Path(filename);
        }

        public virtual Adk.Charstyle FindCharstyle(string name)
        {
            ulong rec = FindChild(0, RecKind.Charstyle, "name", name);
            // Style wrappers are built from the record's name pointer rather than from its record
            // id.
            return rec == ulong.MaxValue ? null : new AdkCharstyle(this, NamePointer(rec));
        }

        public virtual Adk.Lightstyle FindLightstyle(string name)
        {
            ulong rec = FindChild(0, RecKind.Lightstyle, "name", name);
            return rec == ulong.MaxValue ? null : new AdkLightstyle(this, NamePointer(rec));
        }

        public virtual Adk.Linestyle FindLinestyle(string name)
        {
            ulong rec = FindChild(0, RecKind.Linestyle, "name", name);
            return rec == ulong.MaxValue ? null : new AdkLinestyle(this, NamePointer(rec));
        }

        public virtual Adk.Material FindMaterial(string name)
        {
            ulong rec = FindChild(0, RecKind.Material, "name", name);
            return rec == ulong.MaxValue ? null : new AdkMaterial(this, NamePointer(rec));
        }

        public virtual Adk.Mnemonic FindMnemonic(Adk.MnemonicApplicability applicability, string name)
        {
            // Each mnemonic record is scanned; a match needs both the name and the applicability,
            // so one name may serve several applicabilities.
            foreach (ulong rec in Children(0, RecKind.Mnemonic))
                if (GetText(rec, "name") == name && (int)GetNumber(rec, "applies", 0) == (int)applicability)
                    return new AdkMnemonic(this, NamePointer(rec));
            return null;
        }

        public virtual Adk.Schema FindSchema(string name)
        {
            ulong rec = FindChild(0, RecKind.Schema, "name", name);
            return rec == ulong.MaxValue ? null : new AdkSchema(this, NamePointer(rec));
        }

        public virtual Adk.Obj GetObj(ulong objAddr)
        {
            return RecordWrappers.Obj(this, objAddr);
        }

        public virtual Adk.Window GetWindow(ulong drgAddr)
        {
            return new AdkWindow(this, this, drgAddr);
        }

        public virtual Adk.Linestyle CreateLinestyle(string name)
        {
            return new AdkLinestyle(this, NamePointer(newStyle(RecKind.Linestyle, name)));
        }

        public virtual Adk.Charstyle CreateCharstyle(string name)
        {
            return new AdkCharstyle(this, NamePointer(newStyle(RecKind.Charstyle, name)));
        }

        public virtual Adk.Mnemonic CreateMnemonic(Adk.MnemonicApplicability applicability, string name)
        {
            // Only a mnemonic with the same name and applicability blocks this one; the check is a
            // full scan through FindMnemonic.
            if (FindMnemonic(applicability, name) != null)
                throw new ArgumentException("a mnemonic of this name exists", "name");
            ulong rec = NewRecord(0, RecKind.Mnemonic, 0);
            SetText(rec, "name", name);
            SetNumber(rec, "applies", (int)applicability);
            return new AdkMnemonic(this, NamePointer(rec));
        }

        /// <summary>A new style record; a name already in use is refused.</summary>
        ulong newStyle(RecKind kind, string name)
        {
            // Names are unique only within a kind, so a line style and a character style may share
            // a name.
            if (FindChild(0, kind, "name", name) != ulong.MaxValue)
                throw new ArgumentException("a style of this name exists", "name");
            ulong rec = NewRecord(0, kind, 0);
            SetText(rec, "name", name);
            return rec;
        }

        #endregion
    }
}
