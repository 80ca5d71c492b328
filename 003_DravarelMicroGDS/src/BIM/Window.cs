/*
 * Rebuilds a window object's geometry from its window data on every edit. OnEditImp reads an
 * Ifc.Window, adopts its axes, stores its base height, deletes all existing primitives and calls
 * createCuttersAndMasks. It then emits a lining clump tagged "DEP" and plan lines tagged "G". All
 * shapes are drawn in window-local coordinates and mapped by localPlacement. WindowPanes supplies
 * the clump profiles: the outer frame first, then one reversed rectangle per pane, laid out by
 * operation type and the mullion and transom offsets.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Dravarel.Adk;
using static Dravarel.MicroGDS.BIM.Utils;

namespace Dravarel.MicroGDS.BIM
{
    public class Window : WallOpening
    {
        protected override void OnEditImp(PlainObj obj)
        {
            Ifc.Window w = new Ifc.Window(obj);
            // Built from the window's axes and a default Axes. Every generated shape is multiplied
            // by it to move from window-local coordinates into place.
            Transformation localPlacement = new Transformation(w.Axes, new Axes());


            obj.Axes = w.Axes;
            AttVal.Length("IfcOpening#MGDSBaseHeight", w.MGDSBaseHeight).StoreTo(obj);

            // Removing every primitive first means each edit regenerates the geometry instead of
            // adding to it.
            foreach (Primitive p in obj.GetPrimitives<Primitive>())
                p.Delete();

            // Runs after the deletion, so whatever it creates is not removed.
            createCuttersAndMasks(obj, w);

            #region Solids and Lines
            {
                
                #region BaseCA
                {
                    double outerLowY = 0;
                    double outerHighY = w.OverallWidth;

                    // Inner edges are inset by the lining thickness. For example, width 1200 and
                    // thickness 50 give an inner span of 50 to 1150.
                    double innerLowY = outerLowY + w.WindowLining.LiningThickness;
                    double innerHighY = outerHighY - w.WindowLining.LiningThickness;

                    double lowZ = 0;
                    double highZ = w.WindowLining.LiningDepth;
                    // The mid-depth of the lining. A depth of 100 gives 50, so the two lines below
                    // sit at 40 and 60.
                    double depth = (lowZ + highZ) / 2;
                    
                    // With zero lining depth, no clump or rectangles are made; only the two lines
                    // remain, at -10 and +10.
                    if (w.WindowLining.LiningDepth != 0)
                    {
                        // The pane profiles are extruded through the lining depth by ExtrudeY. A
                        // null lining material falls back to DEFAULT.
                        CreateClump(obj, null, ExtrudeY(lowZ, highZ, localPlacement, WindowPanes(w)),
                            w.WindowLining.Material == null ? "DEFAULT" : w.WindowLining.Material, "DEFAULT", Reps("DEP"));

                        #region Top
                        CreateLine(obj,
                            Rectangle(innerLowY, lowZ, innerHighY, highZ) * localPlacement, "SOLID", Reps("G"));
                        #endregion Top

                        #region Bottom
                        
                        CreateLine(obj,
                            Rectangle(outerLowY, lowZ, outerHighY, highZ) * localPlacement, "SOLID", Reps("G"));
                        #endregion Bottom
                    }
                    #region BaseX
                    // These two lines, 20 apart about mid-depth across the inner width, are drawn
                    // whatever the lining depth.
                    CreateLine(obj,
                        new Polyline(new Point(innerLowY, depth -10, 0), new Point(innerHighY, depth -10, 0)) * localPlacement, "DEFAULT", Reps("G"));
                    CreateLine(obj,
                        new Polyline(new Point(innerLowY, depth + 10, 0), new Point(innerHighY, depth + 10, 0)) * localPlacement, "DEFAULT", Reps("G"));
                    #endregion
                }
                #endregion
            }
            #endregion

        }

        /// <summary>
        /// Yields lazily. The outer frame comes first, and every pane rectangle is reversed so it
        /// winds opposite to the frame.
        /// </summary>
        private IEnumerable<Polyline> WindowPanes(Ifc.Window w)
        {
            #region BaseCA
            {
                double outerLowY = 0;
                double outerHighY = w.OverallWidth;
                double innerLowY = outerLowY + w.WindowLining.LiningThickness;
                double innerHighY = outerHighY - w.WindowLining.LiningThickness;
                double outerLowZ1 = 0;
                double outerHighZ1 = w.OverallHeight;
                double innerLowZ = outerLowZ1 + w.WindowLining.LiningThickness;
                double innerHighZ = outerHighZ1 - w.WindowLining.LiningThickness;

                yield return Rectangle(outerLowY, outerLowZ1, outerHighY, outerHighZ1);

                // The mullion is centred at the width fraction FirstMullionOffset. Width 1200,
                // offset 0.5 and thickness 60 give 570 to 630. Transoms work the same way over the
                // height.
                double midLowY = w.OverallWidth * w.WindowLining.FirstMullionOffset -
                                   w.WindowLining.MullionThickness /2;
                double midHighY = midLowY + w.WindowLining.MullionThickness;
                double midLowZ = w.OverallHeight * w.WindowLining.FirstTransomOffset -
                                   w.WindowLining.TransomThickness/2;
                double midHighZ = midLowZ + w.WindowLining.TransomThickness;

                double secondLowY = w.OverallWidth * w.WindowLining.SecondMullionOffset -
                                   w.WindowLining.MullionThickness/2;
                double secondHighY = secondLowY + w.WindowLining.MullionThickness;
                double secondLowZ = w.OverallHeight * w.WindowLining.SecondTransomOffset -
                                    w.WindowLining.TransomThickness/2;
                double secondHighZ = secondLowZ + w.WindowLining.TransomThickness;

                // Vertical layouts split across the width at mullions, and horizontal ones split
                // across the height at transoms. The second offsets are used only by
                // TRIPLE_PANEL_VERTICAL and TRIPLE_PANEL_HORIZONTAL.
                switch (w.OperationType)
                {
                    case Ifc.WindowOperationType.DOUBLE_PANEL_VERTICAL:
                        yield return Rectangle(innerLowY, innerLowZ, midLowY, innerHighZ).Reverse();

                        yield return Rectangle(midHighY, innerLowZ, innerHighY, innerHighZ).Reverse();

                        break;
                    case Ifc.WindowOperationType.DOUBLE_PANEL_HORIZONTAL:
                        yield return Rectangle(innerLowY, innerLowZ, innerHighY, midLowZ).Reverse();

                        yield return Rectangle(innerLowY, midHighZ, innerHighY, innerHighZ).Reverse();

                        break;
                    case Ifc.WindowOperationType.TRIPLE_PANEL_VERTICAL:
                        yield return Rectangle(innerLowY, innerLowZ, midLowY, innerHighZ).Reverse();

                        yield return Rectangle(midHighY, innerLowZ, secondLowY, innerHighZ).Reverse();

                        yield return Rectangle(secondHighY, innerLowZ, innerHighY, innerHighZ).Reverse();

                        break;
                    case Ifc.WindowOperationType.TRIPLE_PANEL_HORIZONTAL:
                        yield return Rectangle(innerLowY, innerLowZ, innerHighY, midLowZ).Reverse();

                        yield return Rectangle(innerLowY, midHighZ, innerHighY, secondLowZ).Reverse();

                        yield return Rectangle(innerLowY, secondHighZ, innerHighY, innerHighZ).Reverse();

                        break;
                    // One full-width pane below the first transom and two panes above it, split by
                    // the first mullion.
                    case Ifc.WindowOperationType.TRIPLE_PANEL_BOTTOM:
                        yield return Rectangle(innerLowY, innerLowZ, innerHighY, midLowZ).Reverse();

                        yield return Rectangle(innerLowY, midHighZ, midLowY, innerHighZ).Reverse();

                        yield return Rectangle(midHighY, midHighZ, innerHighY, innerHighZ).Reverse();

                        break;
                    // One full-width pane above the first transom and two panes below it, split by
                    // the first mullion.
                    case Ifc.WindowOperationType.TRIPLE_PANEL_TOP:
                        yield return Rectangle(innerLowY, midHighZ, innerHighY, innerHighZ).Reverse();

                        yield return Rectangle(innerLowY, innerLowZ, midLowY, midLowZ).Reverse();

                        yield return Rectangle(midHighY, innerLowZ, innerHighY, midLowZ).Reverse();

                        break;
                    // One full-height pane left of the first mullion; the right part is split by
                    // the first transom.
                    case Ifc.WindowOperationType.TRIPLE_PANEL_LEFT:
                        yield return Rectangle(innerLowY, innerLowZ, midLowY, innerHighZ).Reverse();

                        yield return Rectangle(midHighY, innerLowZ, innerHighY, midLowZ).Reverse();

                        yield return Rectangle(midHighY, midHighZ, innerHighY, innerHighZ).Reverse();

                        break;
                    // One full-height pane right of the first mullion; the left part is split by
                    // the first transom.
                    case Ifc.WindowOperationType.TRIPLE_PANEL_RIGHT:
                        yield return Rectangle(midHighY, innerLowZ, innerHighY, innerHighZ).Reverse();

                        yield return Rectangle(innerLowY, innerLowZ, midLowY, midLowZ).Reverse();

                        yield return Rectangle(innerLowY, midHighZ, midLowY, innerHighZ).Reverse();

                        break;
                    case Ifc.WindowOperationType.SINGLE_PANEL:
                    case Ifc.WindowOperationType.USERDEFINED:
                    case Ifc.WindowOperationType.NOTDEFINED:
                        // A single pane fills the whole lining interior.
                        yield return Rectangle(innerLowY, innerLowZ, innerHighY, innerHighZ).Reverse();

                        break;
                    // Any other operation type yields only the outer frame.
                    default:
                        break;
                }
            }
            #endregion
        }
    }
}
