/*
 * Holds the settings shared by the DXF and DWG option classes. Six families of settings (style
 * mapping, entity mapping, header variables, linetypes, character types and hatch definitions)
 * each have an abstract base and a subclass that names a file, and entity mapping also has an
 * explode variant that holds a wildcard. Options keeps one reference per family, typed as the
 * abstract base, alongside its flags, enums, scales and font settings. Derived classes pass
 * ExtraTypesStatic, the list of the seven concrete subclasses, to CreateImp, and the ExtraTypes
 * override exposes the same list.
 */
using System;
using System.ComponentModel;
using System.Xml.Serialization;
using Dravarel.MGDS.ImportExport;

namespace Dravarel.MGDS.Export.DXFDWG
{
  #region StyleMapping

  /// <summary>
  /// The converter lets a property grid expand whichever subclass is assigned and edit its members
  /// in place; every abstract family base below carries the same attribute.
  /// </summary>
  [TypeConverter(typeof(ExpandableObjectConverter))]
  public abstract class StyleMapping
  {
    protected StyleMapping()
    {
    }
  }

  /// <summary>File name for ordered list of TrueType fonts</summary>
  public class StyleMappingFile : StyleMapping
  {
    /// <summary>Filename for ordered list of TrueType fonts</summary>
    public string Filename
    {
      get { return m_Filename; }
      set { m_Filename = value; }
    }
    /// <summary>
    /// Starts null and is stored exactly as given, with no path handling.
    /// </summary>
    private string m_Filename;
  }

  #endregion StyleMapping
  #region EntityMapping

  [TypeConverter(typeof(ExpandableObjectConverter))]
  public abstract class EntityMapping
  {
    protected EntityMapping()
    {
    }
  }

  /// <summary>File for entity mapping</summary>
  public class EntityMappingFile : EntityMapping
  {
    /// <summary>Filename for entity mapping</summary>
    public string Filename
    {
      get { return m_Filename; }
      set { m_Filename = value; }
    }
    private string m_Filename;
  }

  /// <summary>
  /// An entity-mapping choice that holds a wildcard instead of a file name; it is one of the types
  /// listed in ExtraTypesStatic.
  /// </summary>
  public class EntityMappingExplode : EntityMapping
  {
    public string ExplodeOCDWild
    {
      get { return m_ExplodeOCDWild; }
      set { m_ExplodeOCDWild = value; }
    }
    /// <summary>
    /// Starts as the two-asterisk pattern when no other value is set.
    /// </summary>
    private string m_ExplodeOCDWild= "**";
  }

  #endregion EntityMapping
  #region HeaderVariables

  [TypeConverter(typeof(ExpandableObjectConverter))]
  public abstract class HeaderVariables
  {
    protected HeaderVariables()
    {
    }
  }

  /// <summary>File for required HEADER variables</summary>
  public class HeaderVariablesFile : HeaderVariables
  {
    /// <summary>Filename for required HEADER variables</summary>
    public string Filename
    {
      get { return m_Filename; }
      set { m_Filename = value; }
    }
    private string m_Filename;
  }

  #endregion HeaderVariables
  #region Linetypes

  [TypeConverter(typeof(ExpandableObjectConverter))]
  public abstract class Linetypes
  {
    protected Linetypes()
    {
    }
  }

  /// <summary>File for required LTYPE entries</summary>
  public class LinetypesFile : Linetypes
  {
    /// <summary>Filename for required LTYPE entries</summary>
    public string Filename
    {
      get { return m_Filename; }
      set { m_Filename = value; }
    }
    private string m_Filename;
  }

  #endregion Linetypes
  #region Chartypes

  [TypeConverter(typeof(ExpandableObjectConverter))]
  public abstract class Chartypes
  {
    protected Chartypes()
    {
    }
  }

  /// <summary>File for required character types</summary>
  public class ChartypesFile : Chartypes
  {
    /// <summary>Filename for required character types</summary>
    public string Filename
    {
      get { return m_Filename; }
      set { m_Filename = value; }
    }
    private string m_Filename;
  }

  #endregion Chartypes
  #region HatchDefinitions

  [TypeConverter(typeof(ExpandableObjectConverter))]
  public abstract class HatchDefinitions
  {
    protected HatchDefinitions()
    {
    }
  }

  /// <summary>File for alternative hatch definitions</summary>
  public class HatchDefinitionsFile : HatchDefinitions
  {
    /// <summary>Filename for alternative hatch definitions</summary>
    public string Filename
    {
      get { return m_Filename; }
      set { m_Filename = value; }
    }
    private string m_Filename;
  }

  #endregion HatchDefinitions

  /// <summary>Save As AutoCad Drawing Exchange Format (DXF)</summary>
  [XmlType(TypeName="DXFDWG.Options")]
  public abstract class Options : ImportExport.Options
  {
    /// <summary>
    /// The initializers fix the defaults of a new instance: Release_2004 here. The bool, enum and
    /// string fields below that have no initializer take false, their enum's zero member, or null.
    /// </summary>
    private Format m_Format = DXFDWG.Format.Release_2004;
    private bool   m_ForcePhotosToXrefs;
    private bool   m_BindXrefs;
    /// <summary>
    /// Both phase flags start true, whereas the publish options start ExportScreenOnlyPhases at
    /// false.
    /// </summary>
    private bool   m_ExportInvisiblePhases = true;
    private bool   m_ExportScreenOnlyPhases = true;
    private bool   m_WriteDimensions = true;
    private bool   m_UseRGB;
    private WhenXrefFileExists m_WhenXrefFileExists = DXFDWG.WhenXrefFileExists.Use;
    /// <summary>
    /// The six family references start null, so a new instance names no mapping file or explode
    /// pattern until one is assigned.
    /// </summary>
    private StyleMapping    m_StyleMapping;
    private EntityMapping   m_EntityMapping;
    private HeaderVariables m_HeaderVariables;
    private Linetypes       m_Linetypes;
    private Chartypes       m_Chartypes;
    private HatchDefinitions m_HatchDefinitions;
    private string          m_ViewportLayer;
    private WhichView       m_WhichView = DXFDWG.WhichView.Current;
    /// <summary>
    /// There is no initializer, so the default is the enum member whose value is 0.
    /// </summary>
    private PaperSpaceUnits m_PaperSpaceUnits;
    /// <summary>
    /// Insertion units default to millimetres, raster paths to absolute, and the model space scale
    /// to 1.0.
    /// </summary>
    private InsertionUnits  m_InsertionUnits = DXFDWG.InsertionUnits.Millimetres;
    private RasterPaths     m_RasterPaths = DXFDWG.RasterPaths.Absolute;
    private double m_ModelSpaceScale = 1.0;
    private string m_Codepage;
    private string m_FontFolder;
    private string m_DefBigFont;
    private string m_DefNormalFont;
    /// <summary>
    /// Dimension undershoot and overshoot default to 1.0 and 2.0.
    /// </summary>
    private double m_DimUnderShoot = 1.0;
    private double m_DimOverShoot = 2.0;
    private bool m_UseWindowScaleAndUnits = true;

    public Format Format
    {
      get { return m_Format; }
      set { m_Format = value; }
    }

    public bool ForcePhotosToXrefs
    {
      get { return m_ForcePhotosToXrefs; }
      set { m_ForcePhotosToXrefs = value; }
    }

    public bool BindXrefs
    {
      get { return m_BindXrefs; }
      set { m_BindXrefs = value; }
    }
    
    public bool UseRGB
    {
      get { return m_UseRGB; }
      set { m_UseRGB = value; }
    }

    public bool ExportInvisiblePhases
    {
      get { return m_ExportInvisiblePhases; }
      set { m_ExportInvisiblePhases = value; }
    }

    public bool ExportScreenOnlyPhases
    {
      get { return m_ExportScreenOnlyPhases; }
      set { m_ExportScreenOnlyPhases = value; }
    }

    public bool WriteDimensions
    {
      get { return m_WriteDimensions; }
      set { m_WriteDimensions = value; }
    }

    /// <summary>
    /// Typed as the abstract base; the concrete classes it may hold are the ones named in
    /// ExtraTypesStatic, here StyleMappingFile.
    /// </summary>
    public StyleMapping StyleMapping
    {
      get { return m_StyleMapping; }
      set { m_StyleMapping = value; }
    }

    /// <summary>
    /// May hold an EntityMappingFile or an EntityMappingExplode, and both are listed in
    /// ExtraTypesStatic.
    /// </summary>
    public EntityMapping EntityMapping
    {
      get { return m_EntityMapping; }
      set { m_EntityMapping = value; }
    }

    public HeaderVariables HeaderVariables
    {
      get { return m_HeaderVariables; }
      set { m_HeaderVariables = value; }
    }

    public Linetypes Linetypes
    {
      get { return m_Linetypes; }
      set { m_Linetypes = value; }
    }

    public Chartypes Chartypes
    {
      get { return m_Chartypes; }
      set { m_Chartypes = value; }
    }

    public HatchDefinitions HatchDefinitions
    {
      get { return m_HatchDefinitions; }
      set { m_HatchDefinitions = value; }
    }

    public string ViewportLayer
    {
      get { return m_ViewportLayer; }
      set { m_ViewportLayer = value; }
    }

    public WhenXrefFileExists WhenXrefFileExists
    {
      get { return m_WhenXrefFileExists; }
      set { m_WhenXrefFileExists = value; }
    }

    public WhichView WhichView
    {
      get { return m_WhichView; }
      set { m_WhichView = value; }
    }

    public PaperSpaceUnits PaperSpaceUnits
    {
      get { return m_PaperSpaceUnits; }
      set { m_PaperSpaceUnits = value; }
    }

    public InsertionUnits InsertionUnits
    {
      get { return m_InsertionUnits; }
      set { m_InsertionUnits = value; }
    }

    public RasterPaths RasterPaths
    {
      get { return m_RasterPaths; }
      set { m_RasterPaths = value; }
    }

    /// <summary>
    /// A plain double, stored as given; 1.0 by default.
    /// </summary>
    public double ModelSpaceScale
    {
      get { return m_ModelSpaceScale; }
      set { m_ModelSpaceScale = value; }
    }

    public string Codepage
    {
      get { return m_Codepage; }
      set { m_Codepage = value; }
    }

    public string FontFolder
    {
      get { return m_FontFolder; }
      set { m_FontFolder = value; }
    }

    public string DefBigFont
    {
      get { return m_DefBigFont; }
      set { m_DefBigFont = value; }
    }

    public string DefNormalFont
    {
      get { return m_DefNormalFont; }
      set { m_DefNormalFont = value; }
    }

    public double DimUnderShoot
    {
      get { return m_DimUnderShoot; }
      set { m_DimUnderShoot = value; }
    }

    public double DimOverShoot
    {
      get { return m_DimOverShoot; }
      set { m_DimOverShoot = value; }
    }

    public bool UseWindowScaleAndUnits
    {
      get { return m_UseWindowScaleAndUnits; }
      set { m_UseWindowScaleAndUnits = value; }
    }

    /// <summary>
    /// Each get builds a fresh array, so a caller that changes it affects no other caller. The
    /// seven entries are every concrete family subclass declared above. Because new hides the
    /// base's static member of the same name, static access through this class or its subclasses
    /// gets this list.
    /// </summary>
    protected static new Type[] ExtraTypesStatic
    {
      get
      {
        return new Type[] {
          typeof(EntityMappingExplode),
          typeof(ChartypesFile),
          typeof(LinetypesFile),
          typeof(HeaderVariablesFile),
          typeof(EntityMappingFile),
          typeof(StyleMappingFile),
          typeof(HatchDefinitionsFile)
        };
      }
    }

    /// <summary>
    /// Inside this class the name Options binds to DXFDWG.Options itself, not to the ImportExport
    /// base, so DXF and DWG instances also report the seven-type list.
    /// </summary>
    protected override Type[] ExtraTypes
    {
      get { return Options.ExtraTypesStatic; }
    }
  }
}
