/*
 * Defines the settings common to the publish option classes: resolution, line thickness, pen and
 * output colours, whether screen-only phases export, and three paper-size groups.
 * TwoDThreeDPaperSize serves twice, once for the TwoDThreeDPaperSize property and once for
 * perspective, and PrintLayoutPaperSize serves once. Field initializers create all three groups,
 * so a new instance never starts with a null group. The DefaultValue attributes record the values
 * that designers and the XML serializer treat as defaults.
 */
using System;
using System.ComponentModel;
using System.Xml.Serialization;
using Dravarel.MGDS.ImportExport;

namespace Dravarel.MGDS.Export.PublishBase
{
  [TypeConverter(typeof(ExpandableObjectConverter))]
  public class TwoDThreeDPaperSize
  {
    /// <summary>
    /// Only Enlargement has a value, 1.0; the paper sizes and margins start null, which is distinct
    /// from a value of 0.
    /// </summary>
    private double?    m_Enlargement = 1.0;
    private double?    m_PaperWidth;
    private double?    m_PaperHeight;
    private double?    m_MarginLeft;
    private double?    m_MarginRight;
    private double?    m_MarginTop;
    private double?    m_MarginBottom;
    private bool       m_AutoRotate = true;
    private bool       m_FillPage;

    /// <summary>
    /// The attribute values match the initializers, so an untouched instance holds only defaults.
    /// </summary>
    [DefaultValue(1.0)]
    public double? Enlargement
    {
      get { return m_Enlargement; }
      set { m_Enlargement = value; }
    }

    [DefaultValue(null)]
    public double? PaperWidth
    {
      get { return m_PaperWidth; }
      set { m_PaperWidth = value; }
    }

    [DefaultValue(null)]
    public double? PaperHeight
    {
      get { return m_PaperHeight; }
      set { m_PaperHeight = value; }
    }

    [DefaultValue(null)]
    public double? MarginLeft
    {
      get { return m_MarginLeft; }
      set { m_MarginLeft = value; }
    }

    [DefaultValue(null)]
    public double? MarginRight
    {
      get { return m_MarginRight; }
      set { m_MarginRight = value; }
    }

    [DefaultValue(null)]
    public double? MarginTop
    {
      get { return m_MarginTop; }
      set { m_MarginTop = value; }
    }

    [DefaultValue(null)]
    public double? MarginBottom
    {
      get { return m_MarginBottom; }
      set { m_MarginBottom = value; }
    }

    [DefaultValue(true)]
    public bool AutoRotate
    {
      get { return m_AutoRotate; }
      set { m_AutoRotate = value; }
    }

    [DefaultValue(false)]
    public bool FillPage
    {
      get { return m_FillPage; }
      set { m_FillPage = value; }
    }
  }

  /// <summary>
  /// Unlike TwoDThreeDPaperSize, Enlargement here is a plain double that cannot be null, there are
  /// no margins and no FillPage, and the width and height carry no DefaultValue attribute.
  /// </summary>
  [TypeConverter(typeof(ExpandableObjectConverter))]
  public class PrintLayoutPaperSize
  {
    [DefaultValue(1.0)]
    public double Enlargement
    {
      get { return m_Enlargement; }
      set { m_Enlargement = value; }
    }
    private double m_Enlargement = 1.0;

    public double? PaperWidth
    {
      get { return m_PaperWidth; }
      set { m_PaperWidth = value; }
    }
    private double? m_PaperWidth;

    public double? PaperHeight
    {
      get { return m_PaperHeight; }
      set { m_PaperHeight = value; }
    }
    private double? m_PaperHeight;

    [DefaultValue(true)]
    public bool AutoRotate
    {
      get { return m_AutoRotate; }
      set { m_AutoRotate = value; }
    }
    private bool m_AutoRotate = true;
  }

  /// <summary>Publish2D options base class</summary>
  [XmlType(TypeName="PublishBase.Options")]
  public abstract class Options : ImportExport.Options
  {
    [DefaultValue(600)]
    public double ResolutionDPI
    {
      get { return m_ResolutionDPI; }
      set { m_ResolutionDPI = value; }
    }
    private double m_ResolutionDPI = 600.0;

    [DefaultValue(false)]
    public bool ExportScreenOnlyPhases
    {
      get { return m_ExportScreenOnlyPhases; }
      set { m_ExportScreenOnlyPhases = value; }
    }
    /// <summary>
    /// Starts false, which differs from the drawing-export options, where it starts true.
    /// </summary>
    private bool   m_ExportScreenOnlyPhases;

    [DefaultValue(0.18)]
    public double LineThickness
    {
      get { return m_LineThickness; }
      set { m_LineThickness = value; }
    }
    private double m_LineThickness = 0.18;

    [DefaultValue(PenColours.FromView)]
    public PenColours PenColours
    {
      get { return m_PenColours; }
      set { m_PenColours = value; }
    }
    private PenColours m_PenColours = PenColours.FromView;

    [DefaultValue(OutputColours.Colour)]
    public OutputColours OutputColours
    {
      get { return m_OutputColours; }
      set { m_OutputColours = value; }
    }
    /// <summary>
    /// There is no initializer, so this starts at the OutputColours member whose value is 0.
    /// </summary>
    private OutputColours m_OutputColours;

    public TwoDThreeDPaperSize TwoDThreeDPaperSize
    {
      get { return m_TwoDThreeDPaperSize; }
      set { m_TwoDThreeDPaperSize = value; }
    }
    /// <summary>
    /// Each paper-size property gets its own instance, so changing the perspective settings leaves
    /// the other group untouched; the setters accept null.
    /// </summary>
    private TwoDThreeDPaperSize m_TwoDThreeDPaperSize = new TwoDThreeDPaperSize();

    public TwoDThreeDPaperSize PerspectivePaperSize
    {
      get { return m_PerspectivePaperSize; }
      set { m_PerspectivePaperSize = value; }
    }
    private TwoDThreeDPaperSize m_PerspectivePaperSize = new TwoDThreeDPaperSize();

    public PrintLayoutPaperSize PrintLayoutPaperSize
    {
      get { return m_PrintLayoutPaperSize; }
      set { m_PrintLayoutPaperSize = value; }
    }
    private PrintLayoutPaperSize m_PrintLayoutPaperSize = new PrintLayoutPaperSize();

    /// <summary>
    /// Returns a new empty array on each call; the DWF, DWGPublish, EMF, PDF and SVG Create methods
    /// pass it to CreateImp.
    /// </summary>
    protected static new Type[] ExtraTypesStatic
    {
      get
      {
        return new Type[] {
        };
      }
    }

    /// <summary>
    /// Options here names this class, so derived publish instances report the empty list.
    /// </summary>
    protected override Type[] ExtraTypes
    {
      get { return Options.ExtraTypesStatic; }
    }
  }
}
