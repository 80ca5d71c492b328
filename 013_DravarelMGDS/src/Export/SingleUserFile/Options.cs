/*
 * Abstract base for the MAN and XML export options. It holds how internal and external photos are
 * handled, and an empty extra type list that those classes' Create methods pass on.
 */
using System;
using System.Xml.Serialization;

namespace Dravarel.MGDS.Export.SingleUserFile
{
  /// <summary>Base class for MicroGDS.Export of single user files.</summary>
  [XmlType(TypeName="SingleUserFile.Options")]
  public abstract class Options : Dravarel.MGDS.ImportExport.Options
  {
    public PhotoOptions InternalPhotos
    {
      get { return m_InternalPhotos; }
      set { m_InternalPhotos = value; }
    }
    private PhotoOptions m_InternalPhotos = PhotoOptions.Copied;

    public PhotoOptions ExternalPhotos
    {
      get { return m_ExternalPhotos; }
      set { m_ExternalPhotos = value; }
    }
    /// <summary>
    /// Internal photos default to Copied; external ones take the PhotoOptions member whose value is
    /// 0.
    /// </summary>
    private PhotoOptions m_ExternalPhotos;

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
