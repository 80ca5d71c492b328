/*
 * Gives the ADK's linestyles, charstyles, lightstyles, materials, mnemonics and schemas, and an
 * enumerator for each kind. A style object holds only its document and a name pointer. It finds
 * its record again on every call except Name, so a style deleted after the wrapper was made throws
 * DeletedRecordException instead of acting on a stale record. Each enumerator snapshots the name
 * pointers of one kind's children of record 0 when it is built, wraps the current one on demand
 * and yields null past the end.
 */
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using AdkKernel;

namespace Dravarel.AdkImp
{
    // The styles: records under the document record, held by the kernel's pointer to their name.
    // A definition is kept with the record in memory; the drawing file keeps the name.

    partial class AdkLinestyle
    {
        /// <summary>
        /// Building a style costs nothing beyond the two fields, and any number of wrappers may
        /// name the same record.
        /// </summary>
        internal AdkLinestyle(AdkDocument document, IntPtr name)
        {
            m_document = document;
            m_name = name;
        }

        /// <summary>The style's record; a deleted style throws.</summary>
        ulong rec()
        {
            ulong r = m_document.RecordOfName(m_name);
            // ulong.MaxValue is RecordOfName's not-found result. Because it is checked on each
            // call, a wrapper becomes unusable as soon as its record is gone.
            if (r == ulong.MaxValue)
                throw new Dravarel.Adk.DeletedRecordException();
            return r;
        }

        /// <summary>
        /// Name decodes the UTF-16 text straight from the pointer without finding the record, so it
        /// skips the deleted check that the other members make.
        /// </summary>
        public override string Name { get { return Marshal.PtrToStringUni(m_name); } }

        /// <summary>
        /// A style without the external flag reads as not external.
        /// </summary>
        public override bool External { get { return m_document.GetFlag(rec(), "external", false); } }

        /// <summary>
        /// The record is found before it is deleted, so a second Delete on the same style throws
        /// DeletedRecordException.
        /// </summary>
        public override void Delete() { m_document.DeleteRecord(rec()); }

        public override Dravarel.Adk.LinestyleDefinition Definition
        {
            // The definition is the record's in-memory tag. With no tag set, a new default
            // definition is returned, and it is not stored unless assigned back.
            get { return (Dravarel.Adk.LinestyleDefinition)m_document.GetTag(rec()) ?? new Dravarel.Adk.LinestyleDefinition(); }
            // Assigning stores the given definition object as the record's tag.
            set { m_document.SetTag(rec(), value); }
        }
    }

    sealed partial class LinestyleEnumerator
    {
        internal LinestyleEnumerator(AdkDocument document)
        {
            m_document = document;
            m_styles = new List<IntPtr>();
            // The name pointers are captured once here. Styles added later are not seen, and
            // styles deleted later still appear as wrappers that throw when used.
            foreach (ulong rec in document.Children(0, RecKind.Linestyle))
                m_styles.Add(document.NamePointer(rec));
            // The enumerator starts on the first style. With no linestyles, m_style is null at
            // once.
            m_index = 0;
            m_style = extract();
        }

        AdkLinestyle extract()
        {
            // Past the last captured pointer this gives null, which marks the end.
            return m_index < m_styles.Count ? new AdkLinestyle(m_document, m_styles[m_index]) : null;
        }
    }

    partial class AdkCharstyle
    {
        internal AdkCharstyle(AdkDocument document, IntPtr name)
        {
            m_document = document;
            m_name = name;
        }

        /// <summary>The style's record; a deleted style throws.</summary>
        ulong rec()
        {
            // A charstyle is found again by its name pointer on each call, just as a linestyle is.
            ulong r = m_document.RecordOfName(m_name);
            if (r == ulong.MaxValue)
                throw new Dravarel.Adk.DeletedRecordException();
            return r;
        }

        public override string Name { get { return Marshal.PtrToStringUni(m_name); } }

        public override bool External { get { return m_document.GetFlag(rec(), "external", false); } }

        public override void Delete() { m_document.DeleteRecord(rec()); }

        public override Dravarel.Adk.CharstyleDefinition Definition
        {
            // No default is substituted here: with no tag set, the getter gives null.
            get { return (Dravarel.Adk.CharstyleDefinition)m_document.GetTag(rec()); }
            set { m_document.SetTag(rec(), value); }
        }
    }

    sealed partial class CharstyleEnumerator
    {
        internal CharstyleEnumerator(AdkDocument document)
        {
            m_document = document;
            m_styles = new List<IntPtr>();
            // Charstyle children of record 0 are captured once, so the list is fixed for this
            // enumerator's life.
            foreach (ulong rec in document.Children(0, RecKind.Charstyle))
                m_styles.Add(document.NamePointer(rec));
            m_index = 0;
            m_style = extract();
        }

        AdkCharstyle extract()
        {
            // Null past the last charstyle ends the enumeration.
            return m_index < m_styles.Count ? new AdkCharstyle(m_document, m_styles[m_index]) : null;
        }
    }

    partial class AdkLightstyle
    {
        internal AdkLightstyle(AdkDocument document, IntPtr name)
        {
            m_document = document;
            m_name = name;
        }

        /// <summary>The style's record; a deleted style throws.</summary>
        ulong rec()
        {
            // A lightstyle whose name no longer finds a record counts as deleted.
            ulong r = m_document.RecordOfName(m_name);
            if (r == ulong.MaxValue)
                throw new Dravarel.Adk.DeletedRecordException();
            return r;
        }

        public override string Name { get { return Marshal.PtrToStringUni(m_name); } }

        public override bool External { get { return m_document.GetFlag(rec(), "external", false); } }

        public override void Delete() { m_document.DeleteRecord(rec()); }
    }

    sealed partial class LightstyleEnumerator
    {
        internal LightstyleEnumerator(AdkDocument document)
        {
            m_document = document;
            m_styles = new List<IntPtr>();
            // Only Lightstyle children of record 0 are gathered.
            foreach (ulong rec in document.Children(0, RecKind.Lightstyle))
                m_styles.Add(document.NamePointer(rec));
            m_index = 0;
            m_style = extract();
        }

        AdkLightstyle extract()
        {
            // Null past the last lightstyle ends the enumeration.
            return m_index < m_styles.Count ? new AdkLightstyle(m_document, m_styles[m_index]) : null;
        }
    }

    partial class AdkMaterial
    {
        internal AdkMaterial(AdkDocument document, IntPtr name)
        {
            m_document = document;
            m_name = name;
        }

        /// <summary>The style's record; a deleted style throws.</summary>
        ulong rec()
        {
            // Materials use the same name-to-record lookup and throw the same way once deleted.
            ulong r = m_document.RecordOfName(m_name);
            if (r == ulong.MaxValue)
                throw new Dravarel.Adk.DeletedRecordException();
            return r;
        }

        public override string Name { get { return Marshal.PtrToStringUni(m_name); } }

        public override bool External { get { return m_document.GetFlag(rec(), "external", false); } }

        public override void Delete() { m_document.DeleteRecord(rec()); }
    }

    sealed partial class MaterialEnumerator
    {
        internal MaterialEnumerator(AdkDocument document)
        {
            m_document = document;
            m_styles = new List<IntPtr>();
            // Material records are gathered from the children of record 0, as for the other
            // styles.
            foreach (ulong rec in document.Children(0, RecKind.Material))
                m_styles.Add(document.NamePointer(rec));
            m_index = 0;
            m_style = extract();
        }

        AdkMaterial extract()
        {
            // Null past the last material ends the enumeration.
            return m_index < m_styles.Count ? new AdkMaterial(m_document, m_styles[m_index]) : null;
        }
    }

    partial class AdkMnemonic
    {
        internal AdkMnemonic(AdkDocument document, IntPtr name)
        {
            m_document = document;
            m_name = name;
        }

        /// <summary>The style's record; a deleted style throws.</summary>
        ulong rec()
        {
            ulong r = m_document.RecordOfName(m_name);
            if (r == ulong.MaxValue)
                throw new Dravarel.Adk.DeletedRecordException();
            return r;
        }

        public override string Name { get { return Marshal.PtrToStringUni(m_name); } }

        public override bool External { get { return m_document.GetFlag(rec(), "external", false); } }

        public override void Delete() { m_document.DeleteRecord(rec()); }

        public override Dravarel.Adk.MnemonicDefinition Definition
        {
            // As with charstyles, the getter gives null when no tag is set.
            get { return (Dravarel.Adk.MnemonicDefinition)m_document.GetTag(rec()); }
            set { m_document.SetTag(rec(), value); }
        }

        public override Dravarel.Adk.MnemonicApplicability Applicability
        {
            // The applies number defaults to 0 when absent and is truncated to an int before the
            // enum cast, so a stored 2.7 reads as 2.
            get { return (Dravarel.Adk.MnemonicApplicability)(int)m_document.GetNumber(rec(), "applies", 0); }
        }
    }

    sealed partial class MnemonicEnumerator
    {
        internal MnemonicEnumerator(AdkDocument document)
        {
            m_document = document;
            m_styles = new List<IntPtr>();
            // Mnemonic children of record 0 are captured once here.
            foreach (ulong rec in document.Children(0, RecKind.Mnemonic))
                m_styles.Add(document.NamePointer(rec));
            m_index = 0;
            m_style = extract();
        }

        AdkMnemonic extract()
        {
            return m_index < m_styles.Count ? new AdkMnemonic(m_document, m_styles[m_index]) : null;
        }
    }

    partial class AdkSchema
    {
        internal AdkSchema(AdkDocument document, IntPtr name)
        {
            m_document = document;
            m_name = name;
        }

        /// <summary>The style's record; a deleted style throws.</summary>
        ulong rec()
        {
            // A schema is found by its name pointer on each call and throws once its record is
            // gone.
            ulong r = m_document.RecordOfName(m_name);
            if (r == ulong.MaxValue)
                throw new Dravarel.Adk.DeletedRecordException();
            return r;
        }

        public override string Name { get { return Marshal.PtrToStringUni(m_name); } }

        public override bool External { get { return m_document.GetFlag(rec(), "external", false); } }

        public override void Delete() { m_document.DeleteRecord(rec()); }
    }

    sealed partial class SchemaEnumerator
    {
        internal SchemaEnumerator(AdkDocument document)
        {
            m_document = document;
            m_styles = new List<IntPtr>();
            // Schema children of record 0 are captured once here.
            foreach (ulong rec in document.Children(0, RecKind.Schema))
                m_styles.Add(document.NamePointer(rec));
            m_index = 0;
            m_style = extract();
        }

        AdkSchema extract()
        {
            // Null past the last schema ends the enumeration.
            return m_index < m_styles.Count ? new AdkSchema(m_document, m_styles[m_index]) : null;
        }
    }
}
