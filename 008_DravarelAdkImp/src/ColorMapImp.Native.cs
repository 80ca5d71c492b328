using Dravarel.Adk;

namespace Dravarel.AdkImp
{
    /// <summary>
    /// The document's colour table: "colormap" on the document record, one ARGB value per index.
    /// An index the table does not set takes the eight basic colours in turn.
    /// </summary>
    partial class ColorMapImp
    {
        static readonly int[] s_basic = { unchecked((int)0xFF000000), unchecked((int)0xFFFF0000), unchecked((int)0xFF00FF00), unchecked((int)0xFFFFFF00),
                                          unchecked((int)0xFF0000FF), unchecked((int)0xFFFF00FF), unchecked((int)0xFF00FFFF), unchecked((int)0xFFFFFFFF) };

        public override int this[int index]
        {
            get
            {
                if (index < 0)
                    throw new System.ArgumentOutOfRangeException("index");
                double[] map = m_doc.GetNumbers(0, "colormap");
                return index < map.Length ? (int)map[index] : s_basic[index % s_basic.Length];
            }
            set
            {
                if (index < 0)
                    throw new System.ArgumentOutOfRangeException("index");
                double[] map = m_doc.GetNumbers(0, "colormap");
                var next = new double[System.Math.Max(map.Length, index + 1)];
                for (int i = 0; i < next.Length; i++)
                    next[i] = i < map.Length ? map[i] : s_basic[i % s_basic.Length];
                next[index] = value;
                m_doc.SetNumbers(0, "colormap", next);
            }
        }

        /// <summary>An ARGB colour stands as it is, an index is looked up; an unset colour is black.</summary>
        public override int this[ColorDefinition colorDefinition]
        {
            get
            {
                if (colorDefinition.IsArgb)
                    return colorDefinition.Argb;
                return colorDefinition.IsIndex ? this[colorDefinition.Index] : s_basic[0];
            }
        }
    }
}
