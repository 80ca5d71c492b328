/*
 * Publish options for one format that add nothing to Publish.Options; Create hands XML and the
 * PublishBase extra type list to CreateImp.
 */
using System.Xml.Serialization;

namespace Dravarel.MGDS.Export.EMF
{
  /// <summary>Publish to EMF options</summary>
  [XmlType(TypeName="EMF.Options")]
  public class Options : Dravarel.MGDS.Export.Publish.Options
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
