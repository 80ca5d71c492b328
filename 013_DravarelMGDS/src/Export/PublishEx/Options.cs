/*
 * Abstract publish layer that adds DownsampleImages, false by default, beneath the DWF and PDF
 * option classes.
 */
using System.Xml.Serialization;

namespace Dravarel.MGDS.Export.PublishEx
{
  /// <summary>Publish2D options base class</summary>
  [XmlType(TypeName="PublishEx.Options")]
  public abstract class Options : Dravarel.MGDS.Export.Publish.Options
  {
    public bool DownsampleImages
    {
      get { return m_DownsampleImages; }
      set { m_DownsampleImages = value; }
    }
    private bool m_DownsampleImages;
  }
}
