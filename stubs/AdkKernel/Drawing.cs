// Stand-in for the CAD program's kernel under 008 Dravarel.AdkImp: the drawing store.
// A drawing is a tree of records kept in memory; record 0 is the document itself. Each record
// has a kind, a parent, ordered children and named text properties. Files are plain UTF-8 text
// (see README, "Drawing file format"):
//   DRAVAREL-DRAWING 1
//   <id> TAB <kind> TAB <parent> { TAB <key>=<value> }      one line per record, parents first
// with \\, \t and \n escaped in values. Numbers are written in invariant culture.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Text;

namespace AdkKernel
{
    public enum RecKind { Document, Window, Layer, Phase, SavedView, Obj, Primitive, Attribute, Linestyle, Charstyle, Lightstyle, Material, Mnemonic, Schema, Alias, Color, Ocd }

    public sealed class Rec
    {
        public ulong Id, Parent;
        public RecKind Kind;
        public bool Deleted;
        public readonly List<ulong> Children = new List<ulong>();
        public readonly SortedDictionary<string, string> Props = new SortedDictionary<string, string>(StringComparer.Ordinal);
        /// <summary>Native copy of the Name property, made once, so a style's name pointer stays the same.</summary>
        public IntPtr NamePtr;
        /// <summary>An in-memory value that the file does not keep (a style's definition).</summary>
        public object Tag;
    }

    public sealed class Drawing
    {
        public const string Magic = "DRAVAREL-DRAWING 1";
        public readonly Dictionary<ulong, Rec> Recs = new Dictionary<ulong, Rec>();
        public ulong Next = 1;
        public string Path;
        public bool Modified;

        public Drawing(string name)
        {
            var root = new Rec { Id = 0, Kind = RecKind.Document };
            root.Props["name"] = name ?? "";
            root.Props["guid"] = Guid.NewGuid().ToString();
            Recs[0] = root;
        }

        public Rec Get(ulong id)
        {
            Rec r;
            if (!Recs.TryGetValue(id, out r))
                throw new ArgumentOutOfRangeException("rec", id, "no such record");
            return r;
        }

        public Rec Add(ulong parent, RecKind kind, ulong before)
        {
            Rec p = Get(parent);
            var r = new Rec { Id = Next++, Kind = kind, Parent = parent };
            Recs[r.Id] = r;
            int at = before == 0 ? -1 : p.Children.IndexOf(before);
            if (at < 0) p.Children.Add(r.Id); else p.Children.Insert(at, r.Id);
            Modified = true;
            return r;
        }

        /// <summary>Copies rec of src, with its descendants, under parent of this drawing.</summary>
        public Rec CopyFrom(Drawing src, ulong rec, ulong parent, ulong before)
        {
            Rec from = src.Get(rec);
            Rec to = Add(parent, from.Kind, before);
            foreach (var kv in from.Props) to.Props[kv.Key] = kv.Value;
            to.Tag = from.Tag;
            foreach (ulong c in from.Children)
                if (!src.Get(c).Deleted) CopyFrom(src, c, to.Id, 0);
            return to;
        }

        public void Move(ulong rec, ulong parent, ulong before)
        {
            Rec r = Get(rec);
            Get(r.Parent).Children.Remove(rec);
            Rec p = Get(parent);
            int at = before == 0 ? -1 : p.Children.IndexOf(before);
            if (at < 0) p.Children.Add(rec); else p.Children.Insert(at, rec);
            r.Parent = parent;
            Modified = true;
        }

        public void Delete(ulong rec)
        {
            Rec r = Get(rec);
            if (r.Deleted) return;
            r.Deleted = true;
            Get(r.Parent).Children.Remove(rec);
            foreach (ulong c in r.Children.ToArray()) Delete(c);
            Modified = true;
        }

        /// <summary>Writes the given records with their descendants; other tops than 0 go under the document record.</summary>
        public void Write(TextWriter w, IEnumerable<ulong> tops)
        {
            w.WriteLine(Magic);
            bool root = false;
            foreach (ulong t in tops)
            {
                if (t != 0 && !root) WriteRec(w, Recs[0], 0, false);
                root = true;
                WriteRec(w, Get(t), 0, true);
            }
        }

        void WriteRec(TextWriter w, Rec r, ulong parent, bool deep)
        {
            var sb = new StringBuilder();
            sb.Append(r.Id.ToString(CultureInfo.InvariantCulture)).Append('\t').Append(r.Kind).Append('\t')
              .Append(parent.ToString(CultureInfo.InvariantCulture));
            foreach (var kv in r.Props)
                sb.Append('\t').Append(kv.Key).Append('=').Append(Escape(kv.Value));
            w.WriteLine(sb.ToString());
            if (deep) foreach (ulong c in r.Children) WriteRec(w, Get(c), r.Id, true);
        }

        public void Save(string path)
        {
            using (var w = new StreamWriter(path, false, new UTF8Encoding(false)))
                Write(w, new ulong[] { 0 });
            Path = path;
            Modified = false;
        }

        /// <summary>Reads a drawing; anything that is not one throws InvalidDataException.</summary>
        public static Drawing Read(TextReader rd)
        {
            if (rd.ReadLine() != Magic)
                throw new InvalidDataException("not a drawing file");
            var d = new Drawing("");
            d.Recs.Clear();
            string line;
            while ((line = rd.ReadLine()) != null)
            {
                if (line.Length == 0) continue;
                string[] f = line.Split('\t');
                RecKind kind;
                ulong id, parent;
                if (f.Length < 3 || !ulong.TryParse(f[0], NumberStyles.None, CultureInfo.InvariantCulture, out id)
                    || !Enum.TryParse(f[1], out kind)
                    || !ulong.TryParse(f[2], NumberStyles.None, CultureInfo.InvariantCulture, out parent)
                    || d.Recs.ContainsKey(id) || (id != 0 && !d.Recs.ContainsKey(parent)))
                    throw new InvalidDataException("bad drawing record: " + line);
                var r = new Rec { Id = id, Kind = kind, Parent = parent };
                for (int i = 3; i < f.Length; i++)
                {
                    int eq = f[i].IndexOf('=');
                    if (eq <= 0) throw new InvalidDataException("bad drawing property: " + f[i]);
                    r.Props[f[i].Substring(0, eq)] = Unescape(f[i].Substring(eq + 1));
                }
                d.Recs[id] = r;
                if (id != 0) d.Recs[parent].Children.Add(id);
                if (id >= d.Next) d.Next = id + 1;
            }
            if (!d.Recs.ContainsKey(0) || d.Recs[0].Kind != RecKind.Document)
                throw new InvalidDataException("drawing file without a document record");
            return d;
        }

        public static Drawing Load(string path)
        {
            using (var rd = new StreamReader(path, Encoding.UTF8))
            {
                Drawing d = Read(rd);
                d.Path = System.IO.Path.GetFullPath(path);
                return d;
            }
        }

        static string Escape(string s)
        {
            return s.Replace("\\", "\\\\").Replace("\t", "\\t").Replace("\n", "\\n").Replace("\r", "\\r");
        }

        static string Unescape(string s)
        {
            var sb = new StringBuilder(s.Length);
            for (int i = 0; i < s.Length; i++)
            {
                char c = s[i];
                if (c == '\\' && i + 1 < s.Length)
                {
                    char n = s[++i];
                    sb.Append(n == 't' ? '\t' : n == 'n' ? '\n' : n == 'r' ? '\r' : n);
                }
                else sb.Append(c);
            }
            return sb.ToString();
        }
    }
}
