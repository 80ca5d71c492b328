/*
 * Publish options that add an Encoding, which starts at its type's default value, to
 * Publish.Options; Create hands XML and the PublishBase extra type list to CreateImp.
 */
using System.Xml.Serialization;
using Dravarel.MGDS.ImportExport;

namespace Dravarel.MGDS.Export.SVG
{
  /// <summary>Save As Scalable Vector Graphics (SVG)</summary>
  [XmlType(TypeName="SVG.Options")]
  public class Options : Dravarel.MGDS.Export.Publish.Options
  {
    public Options()
    {
    }

    public Encoding Encoding
    {
      get { return m_Encoding; }
      set { m_Encoding = value; }
    }
    private Encoding m_Encoding;

    public new static Options Create(string xml)
    {
      return CreateImp<Options>(xml, Dravarel.MGDS.Export.PublishBase.Options.ExtraTypesStatic);
    }
  }
}
