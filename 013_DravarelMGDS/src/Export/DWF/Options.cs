/*
 * Publish options for one format that add nothing to PublishEx.Options; Create hands XML and the
 * PublishBase extra type list to CreateImp.
 */
using System.Xml.Serialization;

namespace Dravarel.MGDS.Export.DWF
{
  /// <summary>Publish to DWF options</summary>
  [XmlType(TypeName="DWF.Options")]
  public class Options : Dravarel.MGDS.Export.PublishEx.Options
  {
    public Options()
    {
    }

    public new static Options Create(string xml)
    {
      return CreateImp<Options>(xml, Dravarel.MGDS.Export.PublishBase.Options.ExtraTypesStatic);
    }
  }
}
