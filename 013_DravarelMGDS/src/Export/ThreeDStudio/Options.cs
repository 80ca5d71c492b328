/*
 * Export options built directly on ImportExport.Options that add a SmoothGroups flag, which starts
 * true. Create hands XML and this class's own empty extra type list to CreateImp, and ExtraTypes
 * returns the same list.
 */
using System;
using System.Xml.Serialization;
using Dravarel.MGDS.ImportExport;

namespace Dravarel.MGDS.Export.ThreeDStudio
{
  /// <summary>Save As Autodesk 3D Studio Max (3DS)</summary>
  [XmlType(TypeName="ThreeDStudio.Options")]
  public class Options : Dravarel.MGDS.ImportExport.Options
  {
    public bool SmoothGroups
    {
      get { return m_SmoothGroups; }
      set { m_SmoothGroups = value; }
    }
    private bool m_SmoothGroups = true;

    public static Options Create(string xml)
    {
      return CreateImp<Options>(xml, ExtraTypesStatic);
    }

    protected static new Type[] ExtraTypesStatic
    {
      get { return new Type[] {}; }
    }

    protected override Type[] ExtraTypes
    {
      get { return Options.ExtraTypesStatic; }
    }
  }
}
