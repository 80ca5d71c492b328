/*
 * Wraps kernel records as API objects and walks them. The layer, window, phase and saved-view
 * enumerators each hold an array of child record ids and the index of the record now current. The
 * constructor makes record 0 current, and each Next call advances the index and wraps that record.
 * The object and primitive enumerators instead set up a kernel phase enumeration over the layer a
 * phase draws, filtered by name pattern and accessibility, and pull from it one record at a time.
 */
using System;
using AdkKernel;
using Dravarel.Adk;
using Dravarel.Adk.Internal;

namespace Dravarel.AdkImp
{
    // The record enumerators: each takes the records as they stand when it is made, starts on the
    // first, and gives null past the last.

    internal sealed partial class LayerEnumerator
    {
        private ulong[] m_recs;
        /// <summary>
        /// Left at 0 by the constructor, which holds record 0; Next increments first, so with three
        /// records the calls give records 1, 2, then null.
        /// </summary>
        private int m_index;

        internal LayerEnumerator(AdkDocument document)
        {
            m_document = document;
            m_recs = document.Children(0, RecKind.Layer);
            // A wrapper the document already holds for the record is reused, so callers get the
            // same AdkLayer object; only otherwise is a new one made, with the document as its
            // parent.
            m_layer = m_recs.Length == 0 ? null : document.Live<AdkLayer>(m_recs[0]) ?? new AdkLayer(document, document, m_recs[0]);
        }

        public override Layer NextLayer()
        {
            // Past the end the index keeps growing, and each further call still gives null.
            m_layer = ++m_index < m_recs.Length ? m_document.Live<AdkLayer>(m_recs[m_index]) ?? new AdkLayer(m_document, m_document, m_recs[m_index]) : null;
            return m_layer;
        }
    }

    internal sealed partial class WindowEnumerator
    {
        private ulong[] m_recs;
        private int m_index;

        internal WindowEnumerator(AdkDocument document)
        {
            m_document = document;
            m_recs = document.Children(0, RecKind.Window);
            // Unlike layers, windows get a new AdkWindow on every step, so two enumerations hand
            // out distinct objects for the same record.
            m_window = m_recs.Length == 0 ? null : new AdkWindow(document, document, m_recs[0]);
        }

        public override Window NextWindow()
        {
            m_window = ++m_index < m_recs.Length ? new AdkWindow(m_document, m_document, m_recs[m_index]) : null;
            return m_window;
        }
    }

    internal sealed partial class PhaseEnumerator
    {
        private ulong[] m_recs;
        private int m_index;

        internal PhaseEnumerator(AdkWindow window)
        {
            m_window = window;
            // Phases are read from the window's own record, not from the document root record 0.
            m_recs = window.m_document.Children(window.m_rec, RecKind.Phase);
            m_phase = m_recs.Length == 0 ? null : new AdkPhase(window.m_document, window, m_recs[0]);
        }

        public override Phase NextPhase()
        {
            m_phase = ++m_index < m_recs.Length ? new AdkPhase(m_window.m_document, m_window, m_recs[m_index]) : null;
            return m_phase;
        }
    }

    internal sealed partial class SavedViewEnumerator
    {
        private ulong[] m_recs;
        private int m_index;

        internal SavedViewEnumerator(AdkWindow window)
        {
            m_window = window;
            m_recs = window.m_document.Children(window.m_rec, RecKind.SavedView);
            m_savedView = m_recs.Length == 0 ? null : new AdkSavedView(window.m_document, window, m_recs[0]);
        }

        public override SavedView NextSavedView()
        {
            m_savedView = ++m_index < m_recs.Length ? new AdkSavedView(m_window.m_document, m_window, m_recs[m_index]) : null;
            return m_savedView;
        }
    }

    /// <summary>The objects of the layer a phase draws, through the kernel's phase enumeration.</summary>
    internal sealed unsafe partial class OVEnumerator
    {
        internal OVEnumerator(AdkPhase phase, RequiredAccessibility accessibility, string wildname, ObjInstanceMode instanceMode)
        {
            m_document = phase.m_document;
            m_accessibility = accessibility;
            m_instanceMode = instanceMode;
            AdkLayer layer = (AdkLayer)phase.Layer();
            // With no layer the kernel enumeration is never set up, and NextObj then gives null on
            // every call.
            if (layer == null)
                return;
            // The name pattern and the accessibility, as an int, form the filter that the kernel
            // enumeration applies.
            m_filter2 = MGD.initSetEditRange((SetEditRange*)MGD.@new(64), wildname, (int)accessibility);
            // The interlock is held only while the kernel enumeration is set up from the document
            // handle. The final argument is false here and true in OVPEnumerator.
            using (DocInterlock l = new DocInterlock(m_document, false, false))
                m_ovpEnum = MGD.initOVPEnum((OVPEnum*)MGD.@new(352), l.adkDoc(), layer.m_rec, m_filter2, false);
            // Steps to the first object that passes the filters, so a current object exists before
            // the first NextObj.
            m_obj = next();
        }

        public override Obj NextObj()
        {
            m_obj = m_ovpEnum == null ? null : next();
            return m_obj;
        }

        /// <summary>Proxies are skipped as asked; instances are left out unless instances are asked for.</summary>
        Obj next()
        {
            for (;;)
            {
                // The kernel marks the end of its enumeration with ulong.MaxValue.
                ulong rec = MGD.nextOVPEnum(m_ovpEnum);
                if (rec == ulong.MaxValue)
                    return null;
                if (skipProxy((EquationLayout*)rec))
                    continue;
                Obj obj = RecordWrappers.Obj(m_document, rec);
                // With any mode other than Instances, an Instance is passed over and the loop
                // pulls the next record.
                if (obj is Instance && m_instanceMode != ObjInstanceMode.Instances)
                    continue;
                return obj;
            }
        }
    }

    /// <summary>The primitives of the layer a phase draws, through the kernel's phase enumeration.</summary>
    internal sealed unsafe partial class OVPEnumerator
    {
        internal OVPEnumerator(AdkPhase phase, RequiredAccessibility accessibility, string wildname)
        {
            m_document = phase.m_document;
            m_accessibility = accessibility;
            AdkLayer layer = (AdkLayer)phase.Layer();
            if (layer == null)
                return;
            m_filter2 = MGD.initSetEditRange((SetEditRange*)MGD.@new(64), wildname, (int)accessibility);
            using (DocInterlock l = new DocInterlock(m_document, false, false))
                m_ovpEnum = MGD.initOVPEnum((OVPEnum*)MGD.@new(352), l.adkDoc(), layer.m_rec, m_filter2, true);
            m_prim = next();
        }

        public override Primitive NextPrimitive()
        {
            m_prim = m_ovpEnum == null ? null : next();
            return m_prim;
        }

        Primitive next()
        {
            for (;;)
            {
                ulong rec = MGD.nextOVPEnum(m_ovpEnum);
                if (rec == ulong.MaxValue)
                    return null;
                // Primitives have no instance rule; a record is passed over only when skipProxy
                // says so.
                if (!skipProxy((AreaLayout*)rec))
                    return RecordWrappers.Primitive(m_document, rec);
            }
        }
    }
}
