/*
 * Internal snap codes stored as bytes whose values are the ASCII codes of capital letters, for
 * example Axes is 'A', or 65. Neutral is 0, the default.
 */
namespace Dravarel.Adk.UI {
    internal enum SnapCode : byte {
        Neutral,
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
        /// <summary>
        /// Point ('P', 80) has no counterpart in SnapResult.
        /// </summary>
        Point = (byte)'P',
        Tangent = (byte)'T',
        Vertex = (byte)'V'
    };
}
