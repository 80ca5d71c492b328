/*
 * Drawing-export options that add a BinaryDXF flag, false by default, to DXFDWG.Options; Create
 * hands XML and the DXFDWG extra type list to CreateImp.
 */
using System.Xml.Serialization;
using Dravarel.MGDS.ImportExport;

namespace Dravarel.MGDS.Export.DXF
{
  /// <summary>Save As AutoCad Drawing Exchange Format (DXF)</summary>
  [XmlType(TypeName="DXF.Options")]
  public class Options : DXFDWG.Options
  {
    public Options()
    {
    }

    public bool BinaryDXF
    {
      get { return m_BinaryDXF; }
      set { m_BinaryDXF = value; }
    }
    private bool m_BinaryDXF;

    public new static Options Create(string xml)
    {
      return CreateImp<Options>(xml, DXFDWG.Options.ExtraTypesStatic);
    }
  }
}
