/*
 * Extension methods that read typed attribute values from an IAttributed object by calling
 * FindAttribute with a fixed first argument and a mnemonic key. The indexed overloads add "#" and
 * the index to the key. Each value kind has four overloads: a plain and an indexed reader that
 * return null, and two defaulted readers that call them and substitute the default. The double,
 * length, boolean and enum readers return only the first element of the datum. The string readers
 * return the datum's whole Text.
 */
using System;
using Dravarel.Adk;

namespace Dravarel.MicroGDS.Ifc
{
    internal static class AttOps
    {
        /// <summary>
        /// Returns element 0 of the datum. The result is null when the attribute is absent, is not
        /// a DoubleAttributeDatum (the `as` cast then yields null), or holds no values. Any further
        /// elements are ignored.
        /// </summary>
        public static double? DoubleVal(this IAttributed abl, string mnem)
        {
            DoubleAttributeDatum d = abl.FindAttribute("PR/O/L", mnem) as DoubleAttributeDatum;
            if (d == null || d.Count == 0)
            {
                return null;
            }
            return d[0];
        }
        public static double? DoubleVal(this IAttributed abl, string mnem, int index)
        {
            // The key is built as mnem + "#" + index, so "IfcDoorPanelProperties#PanelWidth" with
            // index 2 looks up "IfcDoorPanelProperties#PanelWidth#2". The index is used as given
            // and is not shifted.
            DoubleAttributeDatum d = abl.FindAttribute("PR/O/L", String.Format("{0}#{1}", mnem, index)) as DoubleAttributeDatum;
            if (d == null || d.Count == 0)
            {
                return null;
            }
            return d[0];
        }
        /// <summary>
        /// The default is used only when the nullable reader returns null, so a stored 0.0 comes
        /// back as 0.0 and not as the default.
        /// </summary>
        public static double DoubleVal(this IAttributed abl, string mnem, double defaultValue)
        {
            double? d = abl.DoubleVal(mnem);
            if (d.HasValue)
            {
                return d.Value;
            }
            return defaultValue;
        }
        public static double DoubleVal(this IAttributed abl, string mnem, int index, double defaultValue)
        {
            double? d = abl.DoubleVal(mnem, index);
            if (d.HasValue)
            {
                return d.Value;
            }
            return defaultValue;
        }
        /// <summary>
        /// Same lookup as DoubleVal, but the datum must be a LengthAttributeDatum. A value stored
        /// as a DoubleAttributeDatum under the same key gives null here.
        /// </summary>
        public static double? LenVal(this IAttributed abl, string mnem)
        {
            LengthAttributeDatum d = abl.FindAttribute("PR/O/L", mnem) as LengthAttributeDatum;
            if (d == null || d.Count == 0)
            {
                return null;
            }
            return d[0];
        }
        public static double? LenVal(this IAttributed abl, string mnem, int index)
        {
            LengthAttributeDatum d = abl.FindAttribute("PR/O/L", String.Format("{0}#{1}", mnem, index)) as LengthAttributeDatum;
            if (d == null || d.Count == 0)
            {
                return null;
            }
            return d[0];
        }
        public static double LenVal(this IAttributed abl, string mnem, double defaultValue)
        {
            double? d = abl.LenVal(mnem);
            if (d.HasValue)
            {
                return d.Value;
            }
            return defaultValue;
        }
        public static double LenVal(this IAttributed abl, string mnem, int index, double defaultValue)
        {
            double? d = abl.LenVal(mnem, index);
            if (d.HasValue)
            {
                return d.Value;
            }
            return defaultValue;
        }

        /// <summary>
        /// Reads an integer datum and maps any non-zero first element to true, so 2 gives true and
        /// 0 gives false. A missing or empty datum gives null.
        /// </summary>
        public static bool? BoolVal(this IAttributed abl, string mnem)
        {
            IntegerAttributeDatum d = abl.FindAttribute("PR/O/L", mnem) as IntegerAttributeDatum;
            if (d == null || d.Count == 0)
            {
                return null;
            }
            return (d[0] != 0);
        }
        public static bool? BoolVal(this IAttributed abl, string mnem, int index)
        {
            IntegerAttributeDatum d = abl.FindAttribute("PR/O/L", String.Format("{0}#{1}", mnem, index)) as IntegerAttributeDatum;
            if (d == null || d.Count == 0)
            {
                return null;
            }
            return (d[0] != 0);
        }
        public static bool BoolVal(this IAttributed abl, string mnem, bool defaultValue)
        {
            bool? d = abl.BoolVal(mnem);
            if (d.HasValue)
            {
                return d.Value;
            }
            return defaultValue;
        }
        public static bool BoolVal(this IAttributed abl, string mnem, int index, bool defaultValue)
        {
            bool? d = abl.BoolVal(mnem, index);
            if (d.HasValue)
            {
                return d.Value;
            }
            return defaultValue;
        }

        /// <summary>
        /// The first element is boxed and then unboxed to E, so its runtime type must be compatible
        /// with E. Otherwise an InvalidCastException is thrown rather than null being returned.
        /// </summary>
        public static E? EnumVal<E>(this IAttributed abl, string mnem) where E : struct
        {
            EnumerationAttributeDatum d = abl.FindAttribute("PR/O/L", mnem) as EnumerationAttributeDatum;
            if (d == null || d.Count == 0)
            {
                return null;
            }
            return (E)(object)d[0];
        }
        public static E? EnumVal<E>(this IAttributed abl, string mnem, int index) where E : struct
        {
            EnumerationAttributeDatum d = abl.FindAttribute("PR/O/L", String.Format("{0}#{1}", mnem, index)) as EnumerationAttributeDatum;
            if (d == null || d.Count == 0)
            {
                return null;
            }
            return (E)(object)d[0];
        }
        public static E EnumVal<E>(this IAttributed abl, string mnem, E defaultValue) where E : struct
        {
            E? d = abl.EnumVal<E>(mnem);
            if (d.HasValue)
            {
                return d.Value;
            }
            return defaultValue;
        }
        public static E EnumVal<E>(this IAttributed abl, string mnem, int index, E defaultValue) where E : struct
        {
            E? d = abl.EnumVal<E>(mnem, index);
            if (d.HasValue)
            {
                return d.Value;
            }
            return defaultValue;
        }

        /// <summary>
        /// Unlike the other readers there is no Count check: a TextAttributeDatum that is present
        /// always yields its Text as is.
        /// </summary>
        public static string StrVal(this IAttributed abl, string mnem)
        {
            TextAttributeDatum d = abl.FindAttribute("PR/O/L", mnem) as TextAttributeDatum;
            if (d == null)
            {
                return null;
            }
            return d.Text;
        }
        public static string StrVal(this IAttributed abl, string mnem, int index)
        {
            TextAttributeDatum d = abl.FindAttribute("PR/O/L", String.Format("{0}#{1}", mnem, index)) as TextAttributeDatum;
            if (d == null)
            {
                return null;
            }
            return d.Text;
        }
        /// <summary>
        /// The default replaces a null result, which covers both a missing datum and a datum whose
        /// Text is null.
        /// </summary>
        public static string StrVal(this IAttributed abl, string mnem, string defaultValue)
        {
            string d = abl.StrVal(mnem);
            if (d != null)
            {
                return d;
            }
            return defaultValue;
        }
        public static string StrVal(this IAttributed abl, string mnem, int index, string defaultValue)
        {
            string d = abl.StrVal(mnem, index);
            if (d != null)
            {
                return d;
            }
            return defaultValue;
        }
    }
}
