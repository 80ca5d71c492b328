/*
 * Serializable snap results stored as bytes, mostly the ASCII codes of letters, so Centre is 'C',
 * or 67. The s_ names are aliases sharing those same byte values. Each alias therefore compares
 * equal to its letter-named member.
 */
using System;


namespace Dravarel.Adk.UI {
    [Serializable]
    public enum SnapResult : byte {
        /// <summary>
        /// Zilch is 0, so a default or uninitialised SnapResult reads as Zilch, which is also
        /// s_NotPresent.
        /// </summary>
        Zilch,
        Axes = (byte)'A',
        Box = (byte)'B',
        Centre = (byte)'C',
        Dot = (byte)'D',
        End = (byte)'E',
        Face = (byte)'F',
        Grid = (byte)'G',
        Inside = (byte)'I',
        Line = (byte)'L',
        Midpoint = (byte)'M',
        Normal = (byte)'N',
        Origin = (byte)'O',
        Tangent = (byte)'T',
        /// <summary>
        /// Text is lowercase 'b' (98), so it stays distinct from Box 'B' (66).
        /// </summary>
        Text = (byte)'b',
        Vertex = (byte)'V',
        Xintersection = (byte)'X',
        // Further names of the snap codes used by 007.
        s_NotPresent = Zilch,
        /// <summary>
        /// An alias and its target share one value, so for example s_solid_top equals Grid (71).
        /// ToString on that value may print either name.
        /// </summary>
        s_solid_botNorth = Axes,
        s_solid_botTanAdj = Box,
        s_solid_botTanCoin = Dot,
        s_solid_botTanOpp = Face,
        s_solid_topTanAdj = Inside,
        s_wireMesh = Text,
        s_solid_bottangent = Line,
        s_solid_topNorth = Normal,
        s_solid_toptangent = Tangent,
        s_mesh_botTanAdj = Centre,
        s_mesh_botTanCoin = Origin,
        s_solid_top = Grid,
        s_mesh_botNorth = End,
        s_mesh_bottangent = Midpoint,
        s_mesh_topNorth = Vertex,
        s_toptangent = Xintersection
    }
}
