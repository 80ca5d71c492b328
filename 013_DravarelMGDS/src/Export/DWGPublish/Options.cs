/*
 * Publish options that add a Format choice, Release_2004 unless set, to Publish.Options; Create
 * hands XML and the PublishBase extra type list to CreateImp.
 */
using System.Xml.Serialization;

namespace Dravarel.MGDS.Export.DWGPublish
{
  /// <summary>Publish to DWG options</summary>
  [XmlType(TypeName="DWGPublish.Options")]
  public class Options : Dravarel.MGDS.Export.Publish.Options
  {
    public Format Format
    {
      get { return m_Format; }
      set { m_Format = value; }
    }
    private Format m_Format = Format.Release_2004;

   public Options()
    {
    }

    public new static Options Create(string xml)
    {
      return CreateImp<Options>(xml, Dravarel.MGDS.Export.PublishBase.Options.ExtraTypesStatic);
    }
  }
}
