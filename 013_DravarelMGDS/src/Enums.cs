/*
 * Declares the enum types that the Cad wrappers' signatures and the tests name. Most of them have
 * no members and exist only as types. A few carry just the values in use. Members that share a
 * value are the same value, so code can't tell them apart: Snapped.Point equals Snapped.RealPoint,
 * and both are 1.
 */
namespace Dravarel.MGDS {
	// The Cad API's enums that the wrappers and their callers use, with the members the callers name;
	// a name the VB programs use for the same value stands beside the other.
	public enum AliasName { anWindow = 1 }
	/// <summary>
	/// These are the error halves of the (type, error) code pairs a failing call carries. The tests
	/// build exceptions holding 205 and 206 and expect RequiresDocument and InvalidPhaseNum to
	/// match them.
	/// </summary>
	public enum AppError { RequiresDocument = 205, InvalidPhaseNum = 206, aeAttNotDef = 207 }
	/// <summary>
	/// MGDS and atGeneral are both 0, so ErrorOccurred with either type matches exactly the same
	/// pairs.
	/// </summary>
	public enum AppErrorType { MGDS = 0, atGeneral = 0 }
	public enum Arrange { arDesktop = 1, arToolManager = 2 }
	/// <summary>
	/// An enum with no members still holds any int through a cast, such as (AttributeType)3, so
	/// these empty types can type parameters and results.
	/// </summary>
	public enum AttributeType { }
	public enum AxesHand { }
	public enum AxesRelative { }
	public enum Backup { }
	public enum BifFormat { }
	public enum ButtonVis { }
	public enum Clash { }
	public enum ConfirmFileImport { }
	public enum DXFVersion { }
	public enum Detail { }
	public enum DocViewType { }
	public enum Docking { }
	public enum DragFence { }
	public enum FenceStatus { }
	public enum FindObject { Attribute = 1 }
	public enum GridStatus { }
	public enum GuideStyle { }
	public enum HideMode { }
	public enum HitGeometry { }
	public enum HitRadius { }
	public enum InfoBar { }
	public enum MatSubs { }
	public enum NameAssist { }
	public enum NudgeParam { }
	public enum ObjectSelected { }
	public enum OptWindow { }
	public enum PaperOrient { }
	public enum PasteFormat { }
	public enum PhStat { phStat_Editable = 1, phStat_Background = 2, phStat_Hidden = 3, phStat_Invisible = 4 }
	public enum PhotoKeep { }
	public enum PolyTest { }
	public enum PrefViewControl { }
	public enum Primitive { }
	public enum PrintFlag { }
	public enum Proj { }
	public enum ProjDirn { }
	public enum Quality { }
	public enum RBandArc { }
	public enum RenderConversion { }
	public enum RenderOrient { }
	public enum RenderQuality { }
	public enum RenderSize { }
	public enum RightButton { }
	public enum Save { }
	public enum ScanMode { }
	public enum ScanPoly { }
	public enum Schedule { }
	public enum ScreenUpdate { }
	public enum SectionType { }
	public enum SelectionMode { BREP = 1 }
	public enum SelectionPoly { }
	public enum SetNameFacet { }
	public enum SetNameType { }
	public enum ShowGraffiti { }
	public enum Slice { }
	public enum SmoothFade { }
	/// <summary>
	/// GNone is 0, which is also the value a Snap field or array element has before it is set.
	/// </summary>
	public enum Snap { GNone = 0, iAUTO = 1, iELE = 2 }
	public enum SnapCycle { }
	/// <summary>
	/// The tests expect Cad.GetArg to give Point for a scripted point pick and Quit for a scripted
	/// quit. Point and RealPoint share 1, and Quit and iQUIT share 2, so a switch can't have a case
	/// label for both names of one value.
	/// </summary>
	public enum Snapped { Point = 1, RealPoint = 1, Quit = 2, iQUIT = 2, Escape = 3, iDATA = 4, iERROR = 5 }
	public enum Snip { }
	public enum StartFileType { }
	public enum Style { Line = 1, Character = 2, Attribute = 3 }
	public enum Sys { }
}
