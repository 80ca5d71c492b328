using System;
using System.ComponentModel;

using Dravarel.Adk.UI.Advanced;


namespace Dravarel.Adk.UI {
    /// <summary>Selects the geometric kind of what the snapper is allowed to snap to.
    /// </summary>
    /// <remarks>
    /// <para>The values of this enum are combinative meaning that if several flags are combined,
    /// a snap to any point of the picked thing will be possible.
    /// </para>
    /// </remarks>
    [Serializable]
    [TypeConverter(typeof(OverlappingFlagsConverter))]
    [Flags]
    public enum HitGeometry : int {
        /// <summary>Snap to a 2D or 3D position at an arbitrary depth, to be determined by the application.
        /// </summary>
        Position = 0x1,
        /// <summary>
        /// Free is 0x3, which covers Position (0x1) plus the 0x2 bit.
        /// </summary>
        Free = 0x3,
        /// <summary>Snap to layer at an arbitrary depth, to be determined by the application.
        /// </summary>
        Layer = 0x4,
        /// <summary>
        /// Bit 0x40000000 marks the database-entity kinds, and each more specific kind is a
        /// superset of the bits of its parent kind.
        /// </summary>
        LayerLike = 0x40000004,
        Obj = 0x4000000C,
        /// <summary>
        /// Primitive 0x4000001C contains the Obj bits 0x4000000C, so asking for Primitive also
        /// covers Obj.
        /// </summary>
        Primitive = 0x4000001C,
        LinePrimitive = 0x4000003C,
        TextPrimitive = 0x4000005C,
        ClumpPrimitive = 0x4000009C,
        RasterPrimitive = 0x4000011C,
        OlePrimitive = 0x4000021C,
        PhotoPrimitive = 0x4000041C,

        /// <summary>
        /// The low bit 0x1 adds Position to vertex and position kinds, so those give a point as
        /// well as an entity.
        /// </summary>
        LineVertexNumber = 0x4000083D,
        LineSegmentNumber = 0x4000103C,
        /// <summary>
        /// 0x4000303D contains LineSegmentNumber 0x4000103C plus Position.
        /// </summary>
        LineSegmentPosition = 0x4000303D,
        TextJustification = 0x4000405D,
        ClumpVertexNumber = 0x4000809D,
        ClumpEdgeNumber = 0x4001009C,
        ClumpFaceNumber = 0x4002009C,
        ClumpEdgePosition = 0x4005009D,
        ClumpFacePosition = 0x400A009D,
        RasterVertexNumber = 0x4010011D,
        RasterSegmentNumber = 0x4020011C,
        RasterSegmentPosition = 0x4060011D,
        OleVertexNumber = 0x4080021D,
        OleSegmentNumber = 0x4100021C,
        OleSegmentPosition = 0x4300021D,
        PhotoVertexNumber = 0x4400041D,
        PhotoSegmentNumber = 0x4800041C,
        PhotoSegmentPosition = 0x5800041D,
        PhotoContentPosition = 0x6000041D,
        // Further names used by 003 (BIM objects and their links) and 007 (snapping, tracing).
        Obj_valid = Obj,
        Origin_point = Position,
        Element = LinePrimitive,
        Element_valid = Primitive,
        // The wall line's direction at a link is read from its segment and the distance along it.
        Element_direction = LineSegmentPosition,
        Element_x = LineSegmentPosition,
        Link = unchecked((int)0x80000000),
        Link_start = Link | Position,
        ANY_MASK = Position,
        ALLOWED = 0,
        ALLOWED_REJECT = ~0,
        // Point | Curve is LineVertexNumber and Edge | Curve is LineSegmentPosition: 007 reads them
        // as a line's vertex hit and a hit along a line's segment.
        Point = 0x801,
        Edge = 0x3001,
        Curve = LinePrimitive,
        Surface = PhotoPrimitive,
        RasterUnderlay = RasterPrimitive,
        OleUnderlay = OlePrimitive,
        Empty = Free,
        Whole = Free
    };
}
