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

        public override ColorDefinition this[int index]
        {
            get
            {
                if (index < 0)
                    throw new System.ArgumentOutOfRangeException("index");
                double[] map = m_doc.GetNumbers(0, "colormap");
                return ColorDefinition.FromArgb(index < map.Length ? (int)map[index] : s_basic[index % s_basic.Length]);
            }
            set
            {
                if (index < 0)
                    throw new System.ArgumentOutOfRangeException("index");
                double[] map = m_doc.GetNumbers(0, "colormap");
                var next = new double[System.Math.Max(map.Length, index + 1)];
                for (int i = 0; i < next.Length; i++)
                    next[i] = i < map.Length ? map[i] : s_basic[i % s_basic.Length];
                next[index] = value.IsIndex ? this[value.Index].Argb : value.Argb;
                m_doc.SetNumbers(0, "colormap", next);
            }
        }

        /// <summary>An index stands as it is; an ARGB colour gives the first index holding it, else -1, as does an unset colour.</summary>
        public override int this[ColorDefinition colorDefinition]
        {
            get
            {
                if (colorDefinition.IsIndex)
                    return colorDefinition.Index;
                int count = colorDefinition.IsArgb ? m_doc.GetNumbers(0, "colormap").Length + s_basic.Length : 0;
                for (int i = 0; i < count; i++)
                    if (this[i].Argb == colorDefinition.Argb)
                        return i;
                return -1;
            }
        }
    }
}
