/*
 * Holds one attribute value under a mnemonic string so it can later be written onto any
 * IAttributed object. Callers build values with the Text, Length or Enum factories and then call
 * StoreTo. Each StoreTo looks up the datum under the mnemonic and deletes it if it is of another
 * kind. If no datum of the right kind remains, it creates one, then writes the value.
 */
using System;
using Dravarel.Adk;

namespace Dravarel.MicroGDS.BIM
{
    public abstract class AttVal
    {
        string m_mnem;

        public abstract void StoreTo(IAttributed abl);

        /// <summary>
        /// Being private, this constructor lets only the nested subclasses derive from AttVal, so
        /// the three factories cover every kind.
        /// </summary>
        private AttVal(string mnem)
        {
            m_mnem = mnem;
        }

        public static AttVal Text(string mnem, string value)
        {
            return new TextAttVal(mnem, value);
        }

        public static AttVal Length(string mnem, double value)
        {
            return new LengthAttVal(mnem, value);
        }

        /// <summary>
        /// E must box to an int, as an int-backed enum does; the cast in EnumAttVal throws
        /// InvalidCastException at construction for long- or byte-backed enums.
        /// </summary>
        public static AttVal Enum<E>(string mnem, E value)
            where E : struct
        {
            return new EnumAttVal<E>(mnem, value);
        }

        private class TextAttVal : AttVal
        {
            string m_value;

            public TextAttVal(string mnem, string value)
                : base(mnem)
            {
                m_value = value;
            }

            public override void StoreTo(IAttributed abl)
            {
                AttributeDatum dtm = abl.AttributeData[m_mnem];
                // Stays null when the existing datum is of another kind, so that datum is deleted
                // and a text datum is created in its place.
                TextAttributeDatum tdtm = null;
                if (dtm != null)
                {
                    tdtm = dtm as TextAttributeDatum;
                    if (tdtm == null)
                    {
                        dtm.Delete();
                    }
                }
                if (tdtm == null)
                {
                    tdtm = TextAttributeDatum.Create(abl, m_mnem);
                }

                tdtm.Text = m_value;
            }
        }

        private class LengthAttVal : AttVal
        {
            double m_value;

            public LengthAttVal(string mnem, double value)
                : base(mnem)
            {
                m_value = value;
            }

            public override void StoreTo(IAttributed abl)
            {
                AttributeDatum dtm = abl.AttributeData[m_mnem];
                LengthAttributeDatum ldtm = null;
                if (dtm != null)
                {
                    ldtm = dtm as LengthAttributeDatum;
                    if (ldtm == null)
                    {
                        dtm.Delete();
                    }
                }
                if (ldtm == null)
                {
                    ldtm = LengthAttributeDatum.Create(abl, m_mnem);
                }
                else
                {
                    // A reused datum is cleared first, so the Add below writes onto an emptied
                    // datum rather than one still holding earlier values.
                    ldtm.Clear();
                }

                ldtm.Add(m_value);
            }
        }

        private class EnumAttVal<E> : AttVal
            where E : struct
        {
            int m_value;

            public EnumAttVal(string mnem, E value)
                : base(mnem)
            {
                // Keeps the member's integer, e.g. DoorPanelPosition.RIGHT becomes 2, so the datum
                // holds the number, not the name.
                m_value = (int)(object)value;
            }

            public override void StoreTo(IAttributed abl)
            {
                AttributeDatum dtm = abl.AttributeData[m_mnem];
                EnumerationAttributeDatum edtm = null;
                if (dtm != null)
                {
                    edtm = dtm as EnumerationAttributeDatum;
                    if (edtm == null)
                    {
                        dtm.Delete();
                    }
                }
                if (edtm == null)
                {
                    edtm = EnumerationAttributeDatum.Create(abl, m_mnem);
                }
                else
                {
                    // Cleared before reuse for the same reason as in LengthAttVal.
                    edtm.Clear();
                }

                edtm.Add(m_value);
            }
        }

    }
}
