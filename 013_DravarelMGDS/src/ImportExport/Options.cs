using System;
using System.IO;
using System.Xml.Serialization;

namespace Dravarel.MGDS.ImportExport
{
  /// <summary>Base class of the import and export options, read from XML</summary>
  public abstract class Options
  {
    /// <summary>The concrete types the XML serializer must know for this class's properties.</summary>
    protected abstract Type[] ExtraTypes { get; }

    protected static Type[] ExtraTypesStatic
    {
      get { return new Type[] {}; }
    }

    public static Options Create(string xml)
    {
      return CreateImp<Options>(xml, ExtraTypesStatic);
    }

    protected static T CreateImp<T>(string xml, Type[] extraTypes)
    {
      using (StringReader reader = new StringReader(xml))
      {
        return (T)new XmlSerializer(typeof(T), extraTypes).Deserialize(reader);
      }
    }
  }
}
