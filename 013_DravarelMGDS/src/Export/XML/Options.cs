/*
 * Single-user-file export options that add an Encoding, which starts at its type's default value;
 * Create hands XML and the SingleUserFile empty extra type list to CreateImp.
 */
using System.Xml.Serialization;

namespace Dravarel.MGDS.Export.XML
{
  /// <summary>Export Extensible Markup Language (XML)</summary>
  [XmlType(TypeName="XML.Options")]
  public class Options : Dravarel.MGDS.Export.SingleUserFile.Options
  {
    public Encoding Encoding
    {
      get { return m_Encoding; }
      set { m_Encoding = value; }
    }
    private Encoding m_Encoding;

    public new static Options Create(string xml)
    {
      return CreateImp<Options>(xml,
                    Dravarel.MGDS.Export.SingleUserFile.Options.ExtraTypesStatic);
    }

    public Options()
    {
    }
  }
}
