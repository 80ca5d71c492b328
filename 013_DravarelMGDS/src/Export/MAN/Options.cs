/*
 * Single-user-file export options that add nothing to their base; Create hands XML and that base's
 * empty extra type list to CreateImp.
 */
using System.Xml.Serialization;

namespace Dravarel.MGDS.Export.MAN
{
  /// <summary>Export MicroGDS style files (MAN)</summary>
  [XmlType(TypeName="MAN.Options")]
  public class Options : Dravarel.MGDS.Export.SingleUserFile.Options
  {
    public new static Options Create(string xml)
    {
      return CreateImp<Options>(xml,
                    Dravarel.MGDS.Export.SingleUserFile.Options.ExtraTypesStatic);
    }
  }
}
