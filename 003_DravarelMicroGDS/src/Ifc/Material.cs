/*
 * Builds read-only models of walls, slabs, doors and windows from attributed drawing objects,
 * using the AttOps readers to fetch each IFC-named attribute with its fallback. MaterialLayerSet
 * collects numbered layers, and both WallStandardCase and Slab hold one. WallOpening's constructor
 * places an opening on the wall line it is linked to and sets its left and right offsets. Door and
 * Window then fill in width and height and call alignAxes, which relies on those offsets already
 * being computed. Every value is read once in a constructor, so later changes to the source object
 * are not seen.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using Dravarel.Adk;

namespace Dravarel.MicroGDS.Ifc
{
    /// <summary>
    /// A name and section linestyle pair; either may be null when the attribute was absent, and
    /// MaterialLayer.IsAVoid treats that as a void.
    /// </summary>
    public class Material
    {
        private string m_name;
        private string m_mgdsSectionLinestyle;

        public Material(string name, string mgdsSectionLinestyle)
        {
            m_name = name;
            m_mgdsSectionLinestyle = mgdsSectionLinestyle;
        }

        public string Name
        {
            get { return m_name; }
        }

        public string MGDSSectionLinestyle
        {
            get { return m_mgdsSectionLinestyle; }
        }
    }

    public class MaterialLayer
    {

        private Material m_material;
        private double m_layerThickness;
        private Logical m_isVentilated;

        public MaterialLayer(Material material, double layerThickness, Logical isVentilated)
        {
            m_material = material;
            m_layerThickness = layerThickness;
            m_isVentilated = isVentilated;
        }

        public Material Material
        {
            get
            {
                return m_material;
            }
        }

        public double LayerThickness
        {
            get
            {
                return m_layerThickness;
            }
        }

        public Logical IsVentilated
        {
            get
            {
                return m_isVentilated;
            }
        }

        /// <summary>
        /// True when ventilation is any value other than Logical.FALSE, the thickness is exactly 0,
        /// or the material lacks a name or linestyle. For example, thickness 100 with FALSE and
        /// both strings set gives false. Material must not be null here; MaterialLayerSet always
        /// supplies one.
        /// </summary>
        public bool IsAVoid
        {
            get
            {
                return ((this.IsVentilated != Logical.FALSE) || (this.LayerThickness == 0) || (this.Material.Name == null) || (this.Material.MGDSSectionLinestyle == null));
            }
        }
    }

    /// <summary>
    /// Holds layers in ascending attribute index order, and enumeration yields them in that order.
    /// </summary>
    public class MaterialLayerSet : IEnumerable<MaterialLayer>
    {
        private string m_layerSetName;
        private List<MaterialLayer> m_materials = new List<MaterialLayer>();

        public MaterialLayerSet(IAttributed pri)
        {
            // Indices start at 1, and the loop stops at the first index with no length thickness.
            // Stored layers 1, 2 and 4 therefore give only two layers. The name and linestyle may
            // be null, and ventilation defaults to FALSE.
            int i = 1;

            while (true)
            {
                double? l = pri.LenVal("IfcMaterialLayer#LayerThickness", i);
                if (l == null)
                {
                    break;
                }
                string m = pri.StrVal("IfcMaterial#Name", i);
                string s = pri.StrVal("IfcMaterial#MGDSSection-Linestyle", i);
                Logical v = pri.EnumVal("IfcMaterialLayer#IsVentilated", i, Logical.FALSE);
                m_materials.Add(new MaterialLayer(new Material(m, s), l.Value, v));
                i++;
            }
        }

        public IEnumerator<MaterialLayer> GetEnumerator()
        {
            return m_materials.GetEnumerator();
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return this.GetEnumerator();
        }

        public string LayerSetName
        {
            get { return m_layerSetName; }
        }

        /// <summary>
        /// Recomputed on every call and includes void layers; an empty set gives 0. For example,
        /// layers of 100, 50 and 12.5 total 162.5.
        /// </summary>
        public double TotalThickness
        {
            get
            {
                double t = 0;
                foreach (MaterialLayer l in this)
                {
                    t += l.LayerThickness;
                }
                return t;
            }
        }
    }

    public class WallStandardCase
    {
        private Polyline m_axisRepresentation;
        private double m_depth;
        private string m_linestyle;
        private MaterialLayerSet m_materialLayerSet;
        private double m_offsetFromReferenceLine;
        private int m_directionSense;
        private string m_lastLayerFaceMaterial;
        private string m_firstLayerFaceMaterial;

        /// <summary>
        /// All values are taken from the single line primitive: its polyline is the axis and its
        /// attributes give the rest.
        /// </summary>
        public WallStandardCase(LinePrimitive pri)
        {
            m_axisRepresentation = pri.Polyline;
            // Depth falls back to 2500.0 and the reference-line offset to 0.0. The linestyle and
            // both face materials stay null when absent.
            m_depth = pri.LenVal("IfcExtrudedAreaSolid#Depth", 2500.0);
            m_linestyle = pri.StrVal("IfcWallStandardCase#MGDSLinestyle");
            m_materialLayerSet = new MaterialLayerSet(pri);
            m_offsetFromReferenceLine = pri.LenVal("IfcMaterialLayerSetUsage#OffsetFromReferenceLine", 0.0);
            // A mirrored primitive gives -1, otherwise 1.
            m_directionSense = pri.IsMirrored ? -1 : 1;
            m_lastLayerFaceMaterial = pri.StrVal("IfcWallStandardCase#MGDSLastLayerFaceMaterial");
            m_firstLayerFaceMaterial = pri.StrVal("IfcWallStandardCase#MGDSFirstLayerFaceMaterial");
        }

        /// <summary>
        /// The axis for the IfcWallStandardCase
        /// </summary>
        public Polyline AxisRepresentation
        {
            get
            {
                return m_axisRepresentation;
            }
        }

        public double Depth
        {
            get
            {
                return m_depth;
            }
        }

        public string Linestyle
        {
            get
            {
                return m_linestyle;
            }
        }

        public MaterialLayerSet MaterialLayerSet
        {
            get
            {
                return m_materialLayerSet;
            }
        }

        public double OffsetFromReferenceLine
        {
            get
            {
                return m_offsetFromReferenceLine;
            }
        }

        public int DirectionSense
        {
            get
            {
                return m_directionSense;
            }
        }

        public string LastLayerFaceMaterial
        {
            get
            {
                return m_lastLayerFaceMaterial;
            }
        }

        public string FirstLayerFaceMaterial
        {
            get
            {
                return m_firstLayerFaceMaterial;
            }
        }
    }

    
    public class Slab
    {
        private Dravarel.Adk.Axes m_placement;        
        private double m_offsetFromReferenceLine;

        private string m_linestyle;
        private MaterialLayerSet m_materialLayerSet;
        private List<Polyline> m_sweptArea = new List<Polyline>();
        
        /// <summary>
        /// Placement comes from the object's axes, while the outline is gathered from its line
        /// primitives.
        /// </summary>
        public Slab(Dravarel.Adk.Obj obj)
        {            
            m_placement = obj.Axes;
            
            foreach (LinePrimitive pri in obj.GetPrimitives<LinePrimitive>())
            {
                Polyline p = pri.Polyline;
                // Only polylines whose first and last points compare equal (closed outlines)
                // become swept areas; open polylines are skipped.
                if (p.Points[0] == p.Points[p.Points.Count - 1])
                {
                    m_sweptArea.Add(p);
                }
            }
            
            m_linestyle = obj.StrVal("IfcSlab#MGDSLinestyle");
            m_offsetFromReferenceLine = obj.LenVal("IfcMaterialLayerSetUsage#OffsetFromReferenceLine", 0.0);
              
            // Layers are read from the object's own attributes, not from its primitives.
            m_materialLayerSet = new MaterialLayerSet(obj); 
            
        }

        public Dravarel.Adk.Axes Placement
        {
            get
            {
                return m_placement;
            }
        }

        public IEnumerable<Polyline> SweptArea
        {
            get
            {
                return m_sweptArea;
            }
        }

        public double OffsetFromReferenceLine
        {
            get
            {
                return m_offsetFromReferenceLine;
            }
        }

        public string Linestyle
        {
            get
            {
                return m_linestyle;
            }
        }

        public MaterialLayerSet MaterialLayerSet
        {
            get
            {
                return m_materialLayerSet;
            }
        }

        public Dravarel.Adk.Vector ExtrudedDirection
        {
            // Extrusion runs along the placement's Z axis.
            get
            {
                return m_placement.ZAxis;
            }
        }

        /// <summary>
        /// The slab depth, taken as the total thickness of the material layer set
        /// </summary>
        public double Depth
        {
            // Gives 0 when the object has no layer at index 1.
            get
            {
                return m_materialLayerSet.TotalThickness;
            }
        }
    }

    /// <summary>
    /// Common placement logic for doors and windows. Subclasses must set m_w and m_h, and may call
    /// alignAxes once the base constructor has computed m_l and m_r.
    /// </summary>
    public class WallOpening
    {
        protected bool m_inWall;

        private Dravarel.Adk.Axes m_axes;
        protected BaseHeightMode m_MGDSBaseHeightMode;
        protected double m_MGDSBaseHeight;
        protected double m_l;
        protected double m_r;
        protected double m_w;
        protected double m_h;

        protected WallOpening(Dravarel.Adk.Obj obj)
        {
            // These defaults hold when the opening is not linked to a wall line: the object's own
            // axes and 50 on each side.
            m_inWall = false;
            m_axes = obj.Axes;
            m_l = 50.0;
            m_r = 50.0;
            m_MGDSBaseHeightMode = obj.EnumVal<BaseHeightMode>("IfcOpening#MGDSBaseHeightMode", BaseHeightMode.CONSTRAINED);
            m_MGDSBaseHeight = obj.LenVal("IfcOpening#MGDSBaseHeight", 0.0);
            
            // Only the first link hit is used, and only a hit that carries a line-segment position
            // moves the opening onto the wall.
            LinkAttributeDatum a = obj.AttributeData["*IOIInsertedIn"] as LinkAttributeDatum;
            if (a != null && a.Count > 0)
            {
                Dravarel.Adk.UI.Hit h = a[0];
                if ((h.HitGeometry & Dravarel.Adk.UI.HitGeometry.LineSegmentPosition) == Dravarel.Adk.UI.HitGeometry.LineSegmentPosition)
                {
                    m_inWall = true;
                    LengthAttributeDatum lad = h.Primitive.AttributeData["*IOILeftOffset"] as LengthAttributeDatum;
                    LengthAttributeDatum rad = h.Primitive.AttributeData["*IOIRightOffset"] as LengthAttributeDatum;
                    // Offsets read from the hit primitive replace the 50 defaults; an offset that
                    // is missing becomes 0.
                    m_l = (lad == null) ? 0.0 : lad[0];
                    m_r = (rad == null) ? 0.0 : rad[0];
                    Arc a0 = h.LinePrimitive.Polyline.Arcs[h.LineSegmentNumber];
                    double t0, t1;
                    Dravarel.Adk.Point p;
                    Dravarel.Adk.Vector u;
                    // Splits the hit arc at the hit distance, giving the point p on the wall line
                    // and the tangent u there.
                    a0.Split(h.LineSegmentDistanceAlong, out t0, out p, out u, out t1);
                    // In FREE mode the base height is recomputed as the object's origin height
                    // above p along its Z axis; other modes keep the stored value. For example, an
                    // origin 900 above p along Z gives 900, and p is then raised by 900.
                    if (m_MGDSBaseHeightMode == BaseHeightMode.FREE)
                    {
                        m_MGDSBaseHeight = m_axes.ZAxis.Dot(m_axes.Origin - p);
                    }
                    p += m_axes.ZAxis * m_MGDSBaseHeight;
                    // The tangent is turned to point along the object's X axis. Reversing it swaps
                    // which side is left, so the offsets are swapped to match.
                    if (u.Dot(m_axes.XAxis) < 0)
                    {
                        u = -u;
                        double sw = m_l;
                        m_l = m_r;
                        m_r = sw;
                    }
                    // Mirrored axes swap left and right once more, so a reversed tangent on
                    // mirrored axes leaves the offsets as read.
                    if (m_axes.Handedness < 0)
                    {
                        double sw = m_l;
                        m_l = m_r;
                        m_r = sw;                    
                    }
                    // The axes are rebuilt at the raised point p with u as direction and the
                    // original handedness.
                    m_axes = new Dravarel.Adk.Axes(p, 1.0, u, m_axes.Handedness);
                }
            }
        }
        /// <summary>
        /// Moves the origin along -Y by disp = r - align*(l + r - thick) and shifts disp from r to
        /// l, so l + r is unchanged. With l=150, r=100 and thick=50: align 0 gives r=0 and l=250,
        /// while align 1 gives r=200 and l=50. This has no effect unless the opening was placed on
        /// a wall line.
        /// </summary>
        protected void alignAxes(double thick, double align)
        {
            if (m_inWall)
            {
                double disp = m_r - align * (m_l + m_r - thick);
                Dravarel.Adk.Point p = m_axes.Origin - disp * m_axes.YAxis.Unit;
                m_axes = new Dravarel.Adk.Axes(p, 1.0, m_axes.XAxis, m_axes.Handedness);
                m_r -= disp;
                m_l += disp;
            }
        }

        public Dravarel.Adk.Axes Axes
        {
            get
            {
                return m_axes;
            }
        }

        public BaseHeightMode MGDSBaseHeightMode
        {
            get
            {
                return m_MGDSBaseHeightMode;
            }
        }

        public double MGDSBaseHeight
        {
            get
            {
                return m_MGDSBaseHeight;
            }
        }

        public double Left
        {
            get
            {
                return m_l;
            }
        }

        public double Right
        {
            get
            {
                return m_r;
            }
        }

        public double OverallWidth
        {
            get
            {
                return m_w;
            }
        }

        public double OverallHeight
        {
            get
            {
                return m_h;
            }
        }
    }

    /// <summary>
    /// Plain fields filled in by the Door constructor. The nullable ones stay null when their
    /// attribute is absent.
    /// </summary>
    public class DoorLiningProperties
    {
        public double LiningDepth;
        public double? LiningThickness;
        public double LiningOffset;

        public double ThresholdDepth;
        public double? ThresholdThickness;
        public double ThresholdOffset;

        public double? TransomThickness;
        public double? TransomOffset;

        public double? CasingDepth;
        public double? CasingThickness;

        public string LiningMaterial;
        public string CasingMaterial;
        public string TransomMaterial;
        public string ThresholdMaterial;
    }

    public class DoorPanelProperties
    {
        private double m_panelDepth;
        private DoorPanelOperation m_panelOperation;
        private double m_panelWidth;
        private DoorPanelPosition m_panelPosition;
        private double m_openAngle;
        private double m_openAnglePersp;
        private PanelSwing m_panelSwing;
        private string m_material;

        /// <summary>
        /// Every attribute is read with the panel index pIndex, using the given defaults. Position,
        /// operation and swing come from the caller, not from attributes. The perspective angle
        /// defaults to angle0, not to the stored open angle.
        /// </summary>
        public DoorPanelProperties(Dravarel.Adk.Obj obj, DoorPanelPosition dpp, DoorPanelOperation dpo, PanelSwing ps, double depth0, double width0, double angle0, string material0, int pIndex)
        {
            m_panelDepth = obj.LenVal("IfcDoorPanelProperties#PanelDepth", pIndex, depth0);
            m_panelOperation = dpo;
            m_panelWidth = obj.DoubleVal("IfcDoorPanelProperties#PanelWidth", pIndex, width0);
            m_panelPosition = dpp;
            m_openAngle = obj.DoubleVal("IfcDoorPanelProperties#MGDSOpenAngle", pIndex, angle0);
            m_openAnglePersp = obj.DoubleVal("IfcDoorPanelProperties#MGDSOpenAnglePersp", pIndex, angle0);
            m_material = obj.StrVal("IfcDoorPanelProperties#MGDSMaterial", pIndex, material0);
            m_panelSwing = ps;
        }

        public double PanelDepth
        {
            get
            {
                return m_panelDepth;
            }
        }

        public DoorPanelOperation PanelOperation
        {
            get
            {
                return m_panelOperation;
            }
        }

        public double PanelWidth
        {
            get
            {
                return m_panelWidth;
            }
        }

        public DoorPanelPosition PanelPosition
        {
            get
            {
                return m_panelPosition;
            }
        }

        public double OpenAngle
        {
            get
            {
                return m_openAngle;
            }
        }

        public double OpenAnglePersp
        {
            get
            {
                return m_openAnglePersp;
            }
        }

        public PanelSwing PanelSwing
        {
            get
            {
                return m_panelSwing;
            }
        }

        public string Material
        {
            get
            {
                return m_material;
            }
        }

    }

    public class Door : WallOpening
    {
        private DoorStyleOperation m_operationType;
        private DoorStyleConstruction m_constructionType;
        private DoorLiningProperties m_doorLining = new DoorLiningProperties();
        private List<DoorPanelProperties> m_doorPanels = new List<DoorPanelProperties>();

        public Door(Dravarel.Adk.Obj obj)
            : base(obj)
        {
            // Height and width fall back to 2250 and 1000.
            m_h = obj.LenVal("IfcDoor#OverallHeight", 2250.0);
            m_w = obj.LenVal("IfcDoor#OverallWidth", 1000.0);


            m_operationType = obj.EnumVal("IfcDoorStyle#OperationType", DoorStyleOperation.NOTDEFINED);
            m_constructionType = obj.EnumVal("IfcDoorStyle#ConstructionType", DoorStyleConstruction.NOTDEFINED);
            // Lining and threshold depth default to l + r from the base constructor, which is 100
            // when the door is not on a wall line.
            m_doorLining.LiningDepth = obj.LenVal("IfcDoorLiningProperties#LiningDepth", m_l + m_r);
            m_doorLining.LiningThickness = obj.LenVal("IfcDoorLiningProperties#LiningThickness");
            m_doorLining.LiningOffset = obj.LenVal("IfcDoorLiningProperties#LiningOffset", 0.0);
            m_doorLining.ThresholdDepth = obj.LenVal("IfcDoorLiningProperties#ThresholdDepth", m_l + m_r);
            m_doorLining.ThresholdThickness = obj.LenVal("IfcDoorLiningProperties#ThresholdThickness");
            m_doorLining.ThresholdOffset = obj.LenVal("IfcDoorLiningProperties#ThresholdOffset", 0.0);
            m_doorLining.TransomThickness = obj.LenVal("IfcDoorLiningProperties#TransomThickness");
            m_doorLining.TransomOffset = obj.LenVal("IfcDoorLiningProperties#TransomOffset");
            m_doorLining.CasingDepth = obj.LenVal("IfcDoorLiningProperties#CasingDepth");
            m_doorLining.CasingThickness = obj.LenVal("IfcDoorLiningProperties#CasingThickness");
            m_doorLining.LiningMaterial = obj.StrVal("IfcDoorLiningProperties#MGDSLiningMaterial", null as string);
            // Threshold, transom and casing materials fall back to the lining material, which may
            // itself be null.
            m_doorLining.ThresholdMaterial = obj.StrVal("IfcDoorLiningProperties#MGDSThresholdMaterial", m_doorLining.LiningMaterial);
            m_doorLining.TransomMaterial = obj.StrVal("IfcDoorLiningProperties#MGDSTransomMaterial", m_doorLining.LiningMaterial);
            m_doorLining.CasingMaterial = obj.StrVal("IfcDoorLiningProperties#MGDSCasingMaterial", m_doorLining.LiningMaterial);
            DoorPanelProperties d0 = null;
            DoorPanelProperties d1 = null;
            // Single-leaf styles, USERDEFINED and NOTDEFINED create one panel read at index 1 with
            // a default width of 1.0. Double-door styles add a second panel at index 2, whose
            // defaults come from the first. For example, a first width of 0.6 gives the second a
            // default of 0.4. Any other style leaves the panel list empty.
            switch (m_operationType)
            {
                case DoorStyleOperation.SINGLE_SWING_LEFT:
                case DoorStyleOperation.USERDEFINED:
                case DoorStyleOperation.NOTDEFINED:
                    d0 = new DoorPanelProperties(obj, DoorPanelPosition.MIDDLE, DoorPanelOperation.SWINGING, PanelSwing.LEFT, 50.0, 1.0, 90.0, null, 1);
                    break;
                case DoorStyleOperation.SINGLE_SWING_RIGHT:
                    d0 = new DoorPanelProperties(obj, DoorPanelPosition.MIDDLE, DoorPanelOperation.SWINGING, PanelSwing.RIGHT, 50.0, 1.0, 90.0, null, 1);
                    break;
                case DoorStyleOperation.DOUBLE_SWING_LEFT:
                    d0 = new DoorPanelProperties(obj, DoorPanelPosition.MIDDLE, DoorPanelOperation.DOUBLE_ACTING, PanelSwing.LEFT, 50.0, 1.0, 90.0, null, 1);
                    break;
                case DoorStyleOperation.DOUBLE_SWING_RIGHT:
                    d0 = new DoorPanelProperties(obj, DoorPanelPosition.MIDDLE, DoorPanelOperation.DOUBLE_ACTING, PanelSwing.RIGHT, 50.0, 1.0, 90.0, null, 1);
                    break;
                case DoorStyleOperation.DOUBLE_DOOR_SINGLE_SWING:
                    d0 = new DoorPanelProperties(obj, DoorPanelPosition.LEFT, DoorPanelOperation.SWINGING, PanelSwing.LEFT, 50.0, 0.5, 90.0, null, 1);
                    d1 = new DoorPanelProperties(obj, DoorPanelPosition.RIGHT, DoorPanelOperation.SWINGING, PanelSwing.RIGHT, d0.PanelDepth, 1.0 - d0.PanelWidth, d0.OpenAngle, d0.Material, 2);
                    break;
                case DoorStyleOperation.DOUBLE_DOOR_SINGLE_SWING_OPPOSITE_LEFT:
                    d0 = new DoorPanelProperties(obj, DoorPanelPosition.LEFT, DoorPanelOperation.SWINGING, PanelSwing.LEFT, 50.0, 0.5, 90.0, null, 1);
                    d1 = new DoorPanelProperties(obj, DoorPanelPosition.RIGHT, DoorPanelOperation.SWINGING, PanelSwing.BACK_RIGHT, d0.PanelDepth, 1.0 - d0.PanelWidth, d0.OpenAngle, d0.Material, 2);
                    break;
                case DoorStyleOperation.DOUBLE_DOOR_SINGLE_SWING_OPPOSITE_RIGHT:
                    d0 = new DoorPanelProperties(obj, DoorPanelPosition.LEFT, DoorPanelOperation.SWINGING, PanelSwing.BACK_LEFT, 50.0, 0.5, 90.0, null, 1);
                    d1 = new DoorPanelProperties(obj, DoorPanelPosition.RIGHT, DoorPanelOperation.SWINGING, PanelSwing.RIGHT, d0.PanelDepth, 1.0 - d0.PanelWidth, d0.OpenAngle, d0.Material, 2);
                    break;
                case DoorStyleOperation.DOUBLE_DOOR_DOUBLE_SWING:
                    d0 = new DoorPanelProperties(obj, DoorPanelPosition.LEFT, DoorPanelOperation.DOUBLE_ACTING, PanelSwing.LEFT, 50.0, 0.5, 90.0, null, 1);
                    d1 = new DoorPanelProperties(obj, DoorPanelPosition.RIGHT, DoorPanelOperation.DOUBLE_ACTING, PanelSwing.RIGHT, d0.PanelDepth, 1.0 - d0.PanelWidth, d0.OpenAngle, d0.Material, 2);
                    break;
            }
            if (d0 != null)
            {
                m_doorPanels.Add(d0);
            }
            if (d1 != null)
            {
                m_doorPanels.Add(d1);
            }
            // Alignment 0 puts the whole wall thickness into Left and leaves Right at 0.
            alignAxes(m_doorLining.LiningDepth, 0.0);
        }

        public DoorLiningProperties DoorLining
        {
            get
            {
                return m_doorLining;
            }
        }

        public IEnumerable<DoorPanelProperties> DoorPanels
        {
            get
            {
                return m_doorPanels;
            }
        }

        public DoorStyleOperation OperationType
        {
            get
            {
                return m_operationType;
            }
        }

        public DoorStyleConstruction ConstructionType
        {
            get
            {
                return m_constructionType;
            }
        }
    }

    public class WindowLiningProperties
    {
        public double LiningDepth;
        public double LiningThickness;
        public double MullionThickness;
        public double FirstMullionOffset;
        public double SecondMullionOffset;
        public double TransomThickness;
        public double FirstTransomOffset;
        public double SecondTransomOffset;

        public string Material;

        /// <summary>
        /// Reads unindexed attributes. The offsets use DoubleVal, so they must be stored as plain
        /// doubles, not lengths, or their defaults of 0.5 and 0.75 apply. Lengths default to 50.
        /// </summary>
        public WindowLiningProperties(Dravarel.Adk.Obj obj)
        {
            LiningDepth = obj.LenVal("IfcWindowLiningProperties#LiningDepth", 50.0);
            LiningThickness = obj.LenVal("IfcWindowLiningProperties#LiningThickness", 50.0);
            MullionThickness = obj.LenVal("IfcWindowLiningProperties#MullionThickness", 50.0);
            FirstMullionOffset = obj.DoubleVal("IfcWindowLiningProperties#FirstMullionOffset", 0.5);
            SecondMullionOffset = obj.DoubleVal("IfcWindowLiningProperties#SecondMullionOffset", 0.75);
            TransomThickness = obj.LenVal("IfcWindowLiningProperties#TransomThickness", 50.0);
            FirstTransomOffset = obj.DoubleVal("IfcWindowLiningProperties#FirstTransomOffset", 0.5);
            SecondTransomOffset = obj.DoubleVal("IfcWindowLiningProperties#SecondTransomOffset", 0.75);
            Material = obj.StrVal("IfcWindowLiningProperties#MGDSMaterial", null as string);
        }
    }

    public class Window : WallOpening
    {
        public WindowOperationType OperationType;
        public double MGDSAlignment;
        public WindowLiningProperties WindowLining;

        public Window(Dravarel.Adk.Obj obj)
            : base(obj)
        {
            // Height and width default to 50 and alignment to 0.5. Alignment is passed to
            // alignAxes with the lining depth after the base constructor has set the offsets.
            OperationType = obj.EnumVal("IfcWindowStyle#OperationType", WindowOperationType.SINGLE_PANEL);
            m_h = obj.LenVal("IfcWindow#OverallHeight", 50.0);
            m_w = obj.LenVal("IfcWindow#OverallWidth", 50.0);
            MGDSAlignment = obj.DoubleVal("IfcWindow#MGDSAlignment", 0.5);
            WindowLining = new WindowLiningProperties(obj);
            alignAxes(WindowLining.LiningDepth, MGDSAlignment);
        }

    }
}
