/*
 * Declares plain int-backed enums, so each member's value is its position from zero. AttVal.Enum
 * stores that integer: WindowOperationType.TRIPLE_PANEL_TOP stores 5. Reordering or inserting
 * members changes what is stored.
 */
namespace Dravarel.MicroGDS.Ifc
{
    /// <summary>
    /// default(BaseHeightMode) is CONSTRAINED, the member stored as 0.
    /// </summary>
    public enum BaseHeightMode
    {
        CONSTRAINED,
        FREE
    }

    public enum DoorPanelOperation
    {
        SWINGING,
        DOUBLE_ACTING,
        SLIDING,
        FOLDING,
        REVOLVING,
        ROLLINGUP,
        USERDEFINED,
        /// <summary>
        /// NOTDEFINED is 7 here but 3 in DoorPanelPosition and 17 in DoorStyleOperation, so the
        /// same name stores different integers per enum.
        /// </summary>
        NOTDEFINED
    }

    public enum DoorPanelPosition
    {
        LEFT,
        MIDDLE,
        RIGHT,
        NOTDEFINED
    }

    public enum DoorStyleConstruction
    {
        ALUMINIUM,
        HIGH_GRADE_STEEL,
        STEEL,
        WOOD,
        ALUMINIUM_WOOD,
        ALUMINIUM_PLASTIC,
        PLASTIC,
        USERDEFINED,
        NOTDEFINED
    }

    public enum DoorStyleOperation
    {
        SINGLE_SWING_LEFT,
        SINGLE_SWING_RIGHT,
        DOUBLE_DOOR_SINGLE_SWING,
        DOUBLE_DOOR_SINGLE_SWING_OPPOSITE_LEFT,
        DOUBLE_DOOR_SINGLE_SWING_OPPOSITE_RIGHT,
        DOUBLE_SWING_LEFT,
        DOUBLE_SWING_RIGHT,
        DOUBLE_DOOR_DOUBLE_SWING,
        SLIDING_TO_LEFT,
        SLIDING_TO_RIGHT,
        DOUBLE_DOOR_SLIDING,
        FOLDING_TO_LEFT,
        FOLDING_TO_RIGHT,
        DOUBLE_DOOR_FOLDING,
        REVOLVING,
        ROLLINGUP,
        USERDEFINED,
        NOTDEFINED
    }

    /// <summary>
    /// With TRUE first, default(Logical) and an unset field of this type are TRUE, not UNKNOWN.
    /// </summary>
    public enum Logical
    {
        TRUE,
        FALSE,
        UNKNOWN
    }

    public enum PanelSwing
    {
        BACK_LEFT,
        BACK_RIGHT,
        RIGHT,
        LEFT
    }

    public enum WindowOperationType
    {
        SINGLE_PANEL,
        DOUBLE_PANEL_VERTICAL,
        DOUBLE_PANEL_HORIZONTAL,
        TRIPLE_PANEL_VERTICAL,
        TRIPLE_PANEL_BOTTOM,
        TRIPLE_PANEL_TOP,
        TRIPLE_PANEL_LEFT,
        TRIPLE_PANEL_RIGHT,
        TRIPLE_PANEL_HORIZONTAL,
        USERDEFINED,
        NOTDEFINED
    }
}
