using System;


namespace Dravarel.Adk.UI {
    [Serializable]
    public enum SnapResult : byte {
        /// <summary>
        /// Zilch is 0, the default. Text uses lowercase 'b', unlike the uppercase codes.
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
        Text = (byte)'b',
        Vertex = (byte)'V',
        Xintersection = (byte)'X'
    }
}
