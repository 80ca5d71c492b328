/*
 * Drawing-export options that extend DXFDWG.Options with a ViaBinaryDXF flag, which is true by
 * default; Create passes XML text and the DXFDWG extra type list to CreateImp.
 */
#region Using directives
using System.Xml.Serialization;
using Microsoft.Win32;
using Dravarel.MGDS.Export.DXF;
#endregion

namespace Dravarel.MGDS.Export.DWG
{
  /// <summary>Save As AutoCAD Drawing (DWG)</summary>
  [XmlType(TypeName="DWG.Options")]
  public class Options : Dravarel.MGDS.Export.DXFDWG.Options
  {
    public Options()
    {
    }

    public bool ViaBinaryDXF
    {
      get { return m_ViaBinaryDXF; }
      set { m_ViaBinaryDXF = value; }
    }
    private bool m_ViaBinaryDXF = true;

    public new static Options Create(string xml)
    {
      return CreateImp<Options>(xml, Dravarel.MGDS.Export.DXFDWG.Options.ExtraTypesStatic);
    }
  }
}
