using System;
using System.ComponentModel.Design.Serialization;
using System.Drawing.Drawing2D;
using System.IO.Compression;
using System.Reflection;
using System.Windows.Forms;
using System.Text;
using System.Resources;
using System.Security;
using System.Xml.Serialization;
using System.Security.Permissions;
namespace Dravarel.MGDS {
	/// <summary>
	/// Identifies the type of a toolbar item: see TMA_BarItem
	/// </summary>
	[System.Serializable]
	public enum TBar {
		/// <summary>
		/// Toolbar push button
		/// </summary>
		PushButton =	1,
		/// <summary>
		/// Toolbar check button
		/// </summary>
		CheckButton=	2,
		/// <summary>
		/// Toolbar static text item
		/// </summary>
		StaticText=	3,
		/// <summary>
		/// Toolbar editable text item
		/// </summary>
		EditText=	4,
		/// <summary>
		/// Toolbar read-only editable text item
		/// </summary>
		EditTextReadOnly=	5,
		/// <summary>
		/// Toolbar static drop-down combo list
		/// </summary>
		StaticCombo=	6,
		/// <summary>
		/// Toolbar editable drop-down combo list
		/// </summary>
		EditCombo=	7,
		/// <summary>
		/// Toolbar item separator
		/// </summary>
		Separator = 8,
		/// <summary>
		/// Toolbar text label for previous toolbar item
		/// </summary>
		StatusLabel=	100,
		/// <summary>
		/// Toolbar editable text showing the current real current line style
		/// </summary>
		StatusLineStyle=	101,
		/// <summary>
		/// Toolbar editable text showing the current real current character style
		/// </summary>
		StatusCharStyle=	102,
		/// <summary>
		/// Toolbar editable text showing the current real current material
		/// </summary>
		StatusMatStyle=	103,
		/// <summary>
		/// Toolbar editable text showing the current real current light
		/// </summary>
		StatusLightStyle=	104,
		/// <summary>
		/// Toolbar editable text showing the current real current colour
		/// </summary>
		StatusColour=	105,
		/// <summary>
		/// Toolbar text item showing the current scale factor
		/// </summary>
		StatusScale=	106,
		/// <summary>
		/// Toolbar text item showing the current rotation angle
		/// </summary>
		StatusAngle=	107,
		/// <summary>
		/// Toolbar text item showing the current current units
		/// </summary>
		StatusUnits=	108,
		/// <summary>
		/// Toolbar text item showing the number of display places
		/// </summary>
		StatusPlaces=	109,
		/// <summary>
		/// Toolbar text item showing the current design file name
		/// </summary>
		StatusFile=	110,
		/// <summary>
		/// Toolbar editable text item showing the current layer.
		/// </summary>
		StatusLayer=	111,
		/// <summary>
		/// Toolbar text item showing the current object type
		/// </summary>
		StatusObject=	112,
		/// <summary>
		/// Toolbar text item showing the number of items selected
		/// </summary>
		StatusSelected=	113,
		/// <summary>
		/// Toolbar text item showing the justification state
		/// </summary>
		Status_Justify_Left=	114,
		/// <summary>
		/// Toolbar text item showing the justification state
		/// </summary>
		Status_Justify_Centre=	115,
		/// <summary>
		/// Toolbar text item showing the justification state
		/// </summary>
		Status_Justify_Right=	116,
		/// <summary>
		/// Toolbar text item showing the current X trap status
		/// </summary>
		StatusTrapX=	117,
		/// <summary>
		/// Toolbar text item showing the current Y trap status
		/// </summary>
		StatusTrapY=	118,
		/// <summary>
		/// Toolbar text item showing the current Z trap status
		/// </summary>
		StatusTrapZ=	119,
		/// <summary>
		/// Toolbar editable text item showing the current automation phase
		/// </summary>
		StatusPhase=	120
	}
	/// <summary>
	/// Identifies the kind of button on a toolbar: see MGDSNet.TBar
	/// </summary>
	[System.Serializable]
	public enum TBarButton {
		/// <summary>
		/// Push and Check have the same values as TBar.PushButton and TBar.CheckButton, so a cast
		/// between the two enums keeps the button kind. Changing either number would break that
		/// correspondence.
		/// </summary>
		Push=	1,
		/// <summary>
		/// This must stay equal to TBar.CheckButton.
		/// </summary>
		Check=	2
	}
	/// <summary>
	/// Identifies the way that the position and look controls are displayed when the view controls are visible.
	/// </summary>
	[System.Serializable]
	public enum ViewControlOrient {
		/// <summary>
		/// the view controls are displayed one above the other.
		/// </summary>
		Vertical=	0,
		/// <summary>
		/// the view controls are displayed one on each side of the 3D drawing space.
		/// </summary>
		Horizontal=	1
	}
	/// <summary>
	/// The ways in which a 3D view can be fixed.
	/// </summary>
	[System.Serializable]
	public enum ViewFix {
		/// <summary>
		/// The view is not fixed.
		/// </summary>
		None=	0,
		/// <summary>
		/// Fixes the relative LOS vector from the model origin to the eye: the distance and direction remain constant.
		/// </summary>
		LOS=	1,
		/// <summary>
		/// Fixes the look position in model space.
		/// </summary>
		Look=	2,
		/// <summary>
		/// Fixes the position of the eye in model space: the distance and direction from the look position remain constant.
		/// </summary>
		Eye=	4
	}
	/// <summary>
	/// Specifies the navigation mode applied by touch gesture.
	/// </summary>
	[System.Serializable]
	public enum ViewNudge {
		/// <summary>
		/// When nudging using touch, the eye position will move in the same plane as the monitor screen.
		/// </summary>
		Swing3D=	1,
		/// <summary>
		/// When nudging using touch, the look and eye positions will move in the same plane as the monitor screen.
		/// </summary>
		Walk3D=	2,
		/// <summary>
		/// When nudging using touch, the eye will slide from view to view whilst the look position will not move at all.
		/// </summary>
		Slide3D=	3
	}
	/// <summary>
	/// see view types
	/// </summary>
	[System.Serializable]
	public enum WndDimension {
		/// <summary>
		/// the view is for printing.
		/// </summary>
		Print=	1,
		/// <summary>
		/// the view is 2D.
		/// </summary>
		TwoD=	2,
		wdTwoDim=	TwoD,
		/// <summary>
		/// the view is 3D.
		/// </summary>
		ThreeD=	3,
		wd3Dim=	ThreeD
	}
	/// <summary>
	/// see view types
	/// </summary>
	[System.Serializable]
	public enum WndProjection {
		/// <summary>
		/// a plane isometric view
		/// </summary>
		Iso=	0,
		/// <summary>
		/// a dimetric view
		/// </summary>
		DiX=	1,
		/// <summary>
		/// a dimetric view
		/// </summary>
		DiY=	2,
		/// <summary>
		/// a plano view on the X axis
		/// </summary>
		PlanoX=	3,
		/// <summary>
		/// a plano view on the Y axis
		/// </summary>
		PlanoY=	4,
		/// <summary>
		/// a cabinet view on the X axis
		/// </summary>
		Cabinet=	5,
		/// <summary>
		/// a cavalier view on the X axis
		/// </summary>
		Cavalier=	6,
		/// <summary>
		/// a trimetric view
		/// </summary>
		Tri=	7,
		/// <summary>
		/// a perspective view
		/// </summary>
		Perspective=	8
	}
}
namespace Dravarel.MGDS.Export.DWGPublish {
	/// <summary>
	/// Identifies the DWG file format: see TMA_Format
	/// </summary>
	public enum Format {
		/// <summary>
		/// AutoCAD release 11.
		/// </summary>
		Release_11=	0,
		/// <summary>
		/// AutoCAD release 13.
		/// </summary>
		Release_13=	1,
		/// <summary>
		/// AutoCAD release 14.
		/// </summary>
		Release_14=	2,
		/// <summary>
		/// AutoCAD release 2000.
		/// </summary>
		Release_2000=	3,
		/// <summary>
		/// AutoCAD release 2004.
		/// </summary>
		Release_2004=	4,
		/// <summary>
		/// AutoCAD 2005 release.
		/// </summary>
		Release_2005=	5,
		/// <summary>
		/// AutoCAD 2007 release.
		/// </summary>
		Release_2007=	6,
		/// <summary>
		/// AutoCAD 2008 release.
		/// </summary>
		Release_2008=	7,
		/// <summary>
		/// AutoCAD 2010 release.
		/// </summary>
		Release_2010=	8,
		/// <summary>
		/// AutoCAD 2011 release.
		/// </summary>
		Release_2011=	9
	}
}
namespace Dravarel.MGDS.Export.DXFDWG {
	/// <summary>
	/// Identifies the DWG file format: see TMA_Format
	/// </summary>
	public enum Format {
		/// <summary>
		/// AutoCAD release 11.
		/// </summary>
		Release_11=	0,
		/// <summary>
		/// AutoCAD release 13.
		/// </summary>
		Release_13=	1,
		/// <summary>
		/// AutoCAD release 14.
		/// </summary>
		Release_14=	2,
		/// <summary>
		/// AutoCAD release 2000.
		/// </summary>
		Release_2000=	3,
		/// <summary>
		/// AutoCAD release 2004.
		/// </summary>
		Release_2004=	4,
		/// <summary>
		/// AutoCAD 2005 release.
		/// </summary>
		Release_2005=	5,
		/// <summary>
		/// AutoCAD 2007 release.
		/// </summary>
		Release_2007=	6,
		/// <summary>
		/// AutoCAD 2008 release.
		/// </summary>
		Release_2008=	7,
		/// <summary>
		/// AutoCAD 2010 release.
		/// </summary>
		Release_2010=	8,
		/// <summary>
		/// AutoCAD 2011 release.
		/// </summary>
		Release_2011=	9
	}
	/// <summary>
	/// Specifies the field InsertionUnits
	/// </summary>
	public enum InsertionUnits {
		/// <summary>
		/// The members run in an unbroken sequence from 0 to 20, and the number is what gets stored
		/// and exchanged. Add new units at the end and never renumber existing ones.
		/// </summary>
		Unitless=	0,
		Inches=	1,
		Feet=	2,
		Miles=	3,
		Millimetres=	4,
		Centimetres=	5,
		Metres=	6,
		Kilometres=	7,
		Microinches=	8,
		Mils=	9,
		Yards=	10,
		Angstroms=	11,
		Nanometres=	12,
		Microns=	13,
		Decimetres=	14,
		Decametres=	15,
		Hectometres=	16,
		Gigametres=	17,
		AstronomicalUnits=	18,
		LightYears=	19,
		Parsecs=	20
	}
	/// <summary>
	/// Identifies paper space units in [DESIGN_PARAMETERS] of DXF files.
	/// </summary>
	public enum PaperSpaceUnits {
		/// <summary>
		/// Paper space unit with the value 0 is millimetres (mm) regardless of real world units.
		/// </summary>
		mm=	0,
		/// <summary>
		/// Paper space unit with the value 1 is inches regardless of real world units.
		/// </summary>
		Inches=	1
	}
	/// <summary>
	/// Specifies the field RasterPaths
	/// </summary>
	public enum RasterPaths {
		/// <summary>
		/// None is 0, so an unset field gives no raster paths.
		/// </summary>
		None=	0,
		Relative=	1,
		Absolute=	2
	}
	/// <summary>
	/// Specifies the field WhenXrefFileExists
	/// </summary>
	public enum WhenXrefFileExists {
		/// <summary>
		/// Ignore is 0 and is what an unset field gives. Prompt may need someone to answer, so
		/// avoid it in unattended runs.
		/// </summary>
		Ignore=	0,
		Replace=	1,
		Use=	2,
		Browse=	3,
		Prompt=	4
	}
	/// <summary>
	/// Identifies which view to export in a DXF file.
	/// </summary>
	public enum WhichView {
		/// <summary>
		/// Export the view that is currently saved in the design file.
		/// </summary>
		Saved=	0,
		/// <summary>
		/// Export the current view.
		/// </summary>
		Current=	1
	}
}
namespace Dravarel.MGDS.Export.PDF {
	/// <summary>
	/// Enumeration defining Access Security mode
	/// </summary>
	public enum ChangeSecurity {
		/// <summary>
		/// None is 0, so an unset value allows the fewest changes among these members.
		/// </summary>
		None=	0,
		Annotation=	1,
		Assembly=	2,
		Any=	3
	}
	/// <summary>
	/// Enumeration defining Access Security mode
	/// </summary>
	public enum ContentSecurity {
		/// <summary>
		/// None is 0, so an unset value is the most restrictive here.
		/// </summary>
		None=	0,
		Accessability=	1,
		Any=	2
	}
	/// <summary>
	/// Identifies the PDF format: see TMA_Format
	/// </summary>
	public enum Format {
		/// <summary>
		/// PDF/A-1
		/// </summary>
		PDF_A_1=	0,
		/// <summary>
		/// PDF 1.6
		/// </summary>
		PDF_1_6=	1
	}
	/// <summary>
	/// Enumeration defining the layer creation levels for PDF printing
	/// </summary>
	public enum LayerCreation {
		/// <summary>
		/// None is 0, so by default no layers are created.
		/// </summary>
		None=	0,
		Visible=	1,
		All=	2
	}
	/// <summary>
	/// Enumeration defining the various printing security flags
	/// </summary>
	public enum PrintSecurity {
		/// <summary>
		/// None is 0, so an unset value gives the least printing permission listed.
		/// </summary>
		None=	0,
		LowResolution=	1,
		Normal=	2
	}
}
namespace Dravarel.MGDS.Export.Print {
	/// <summary>
	/// This has the same numbers as PublishBase.PenColours (0 colour, 1 black, 2 from view), but
	/// BlackAndWhite here is named Black there. The two types are separate, so converting between
	/// them needs an explicit cast.
	/// </summary>
	public enum ColourMode {
		/// <summary>
		/// the plot will be plotted in colour according to the TMA_PlotOptions class parameters.
		/// </summary>
		Colour=	0,
		/// <summary>
		/// the plot will be plotted in black and white.
		/// </summary>
		BlackAndWhite=	1,
		/// <summary>
		/// colour control is imported from the 2D window settings.
		/// </summary>
		FromView=	2
	}
	/// <summary>
	/// Portrait is 0 and is therefore the default for an unset field.
	/// </summary>
	public enum Orientation {
		/// <summary>
		/// Indicates a portarit page orientation.
		/// </summary>
		Portrait=	0,
		/// <summary>
		/// Indicates a landscape page orientation.
		/// </summary>
		Landscape=	1
	}
	/// <summary>
	/// The values run row by row across a 3x3 grid, top to bottom and left to right. Value divided
	/// by 3 gives the row and value modulo 3 gives the column. For example, 5 is row 1 and column
	/// 2, which is CentreRight.
	/// </summary>
	public enum PrintAlignment {
		/// <summary>
		/// Position on top left corner.
		/// </summary>
		TopLeft=	0,
		/// <summary>
		/// Position on top center.
		/// </summary>
		TopCentre=	1,
		/// <summary>
		/// Position on top right corner.
		/// </summary>
		TopRight=	2,
		/// <summary>
		/// Position on left side center.
		/// </summary>
		CentreLeft=	3,
		/// <summary>
		/// Position on page center.
		/// </summary>
		CentreCentre=	4,
		/// <summary>
		/// Position on right side center.
		/// </summary>
		CentreRight=	5,
		/// <summary>
		/// Position on bottom left corner.
		/// </summary>
		BottomLeft=	6,
		/// <summary>
		/// Position on bottom center.
		/// </summary>
		BottomCentre=	7,
		/// <summary>
		/// Position on bottom right corner.
		/// </summary>
		BottomRight=	8
	}
	/// <summary>
	/// ScalingNone is 0, so an unset mode produces a single plot with no scaling.
	/// </summary>
	public enum ScalingMode {
		/// <summary>
		/// a single plot is produced without any scaling.
		/// </summary>
		ScalingNone=	0,
		/// <summary>
		/// plots are scaled to fit within a larger media or will be broken up into tiled plots if they don't fit within the media.
		/// </summary>
		ScalingShrink=	1,
		/// <summary>
		/// tiled plots are scaled to larger media.
		/// </summary>
		ScalingFit=	2
	}
}
namespace Dravarel.MGDS.Export.Publish {
	/// <summary>
	/// Identifies the fidelity for loading: see MGDSNet.TMA_LinestyleLoad
	/// </summary>
	public enum LinestyleFidelity
	{
		/// <summary>
		/// Preserve old linestyle dimensions and appearance.
		/// </summary>
		Structure=	0,
		/// <summary>
		/// Preserve current linestyle dimensions scaled by merge current factor to gives the same visible plot as saved.
		/// </summary>
		Appearance=	1
	}
}
namespace Dravarel.MGDS.Export.PublishBase {
	/// <summary>
	/// Colour is 0, so an unset value gives colour output.
	/// </summary>
	public enum OutputColours {
		/// <summary>
		/// The plot will be plotted in colour according to the TMA_PlotMapping parameters.
		/// </summary>
		Colour=	0,
		/// <summary>
		/// The plot will be plotted in greyscale.
		/// </summary>
		Grey=	1,
		/// <summary>
		/// The plot will be plotted in monochrome blue.
		/// </summary>
		Monochrome=	2
	}
	/// <summary>
	/// This matches Print.ColourMode value for value. Keep the two aligned if either changes.
	/// </summary>
	public enum PenColours {
		/// <summary>
		/// the plot will be plotted in colour according to the TMA_PlotOptions class parameters.
		/// </summary>
		Colour=	0,
		/// <summary>
		/// the plot will be plotted in black and white.
		/// </summary>
		Black=	1,
		/// <summary>
		/// colour control is imported from the 2D window settings.
		/// </summary>
		FromView=	2
	}
}
namespace Dravarel.MGDS.Export.SVG {
	/// <summary>
	/// This shares its name and values with Export.XML.Encoding and also with System.Text.Encoding.
	/// Where more than one of these namespaces is imported, qualify the name.
	/// </summary>
	public enum Encoding {
		/// <summary>
		/// UTF8 is 0, so it is what an unset field gives.
		/// </summary>
		UTF8=	0,
		UTF16=	1
	}
}
namespace Dravarel.MGDS.Export.SingleUserFile {
	/// <summary>
	/// Original is 0 and is what an unset field gives.
	/// </summary>
	public enum PhotoOptions {
		Original=	0,
		Copied=	1,
		Discard=	2
	}
}
namespace Dravarel.MGDS.Export.XML {
	/// <summary>
	/// This is a separate type from Export.SVG.Encoding even though the numbers match. A value of
	/// one is not accepted where the other is expected without a cast.
	/// </summary>
	public enum Encoding {
		UTF8=	0,
		UTF16=	1
	}
}
namespace Dravarel.MGDS.Import.DXFDWG {
	/// <summary>
	/// DXF units conversions
	/// </summary>
	public enum Units
	{
		/// <summary>
		/// These import units use their own numbering, not that of Export.DXFDWG.InsertionUnits.
		/// For example, Inches is 2 here but 1 there, and Feet is 5 here but 2 there. Converting
		/// between the two by casting the number would pick the wrong unit, so map them by name.
		/// </summary>
		mm=	0,
		cm=	1,
		Inches=	2,
		m=	3,
		km=	4,
		Feet=	5,
		FeetInch=	6,
		Imperial=	7,
		Mile=	8,
		Ken=	9,
		Shaku=	10,
		Sun=	11,
		Bu=	12,
		NauticalMiles=	13
	}
}
namespace Dravarel.MGDS.Import.SingleUserFile {
	/// <summary>
	/// Enumeration defining the mnemonics character translation rules in a single user file.
	/// </summary>
	public enum WhenMnemonicClash {
		/// <summary>
		/// Prompt on clash.
		/// </summary>
		Prompt=	0,
		/// <summary>
		/// Import regardless.
		/// </summary>
		Import=	1,
		/// <summary>
		/// Ignore.
		/// </summary>
		Ignore=	2
	}
}
namespace Dravarel.MGDS.ImportExport {
	/// <summary>
	/// Identifies how a file was obtained.
	/// </summary>
	public enum FileType {
		/// <summary>
		/// a file type of created
		/// </summary>
		Created=	0,
		/// <summary>
		/// a file type of referenced
		/// </summary>
		Referenced=	1
	}
}
