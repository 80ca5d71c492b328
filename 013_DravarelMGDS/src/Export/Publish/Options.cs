/*
 * Abstract publish layer that adds LinestyleFidelity, Appearance by default, beneath the SVG, EMF,
 * DWGPublish and PublishEx option classes.
 */
using System.Xml.Serialization;

namespace Dravarel.MGDS.Export.Publish
{
  /// <summary>Publish2D options base class</summary>
  [XmlType(TypeName="Publish.Options")]
  public abstract class Options : Dravarel.MGDS.Export.PublishBase.Options
  {
    public LinestyleFidelity LinestyleFidelity
    {
      get { return m_LinestyleFidelity; }
      set { m_LinestyleFidelity = value; }
    }
    private LinestyleFidelity m_LinestyleFidelity = LinestyleFidelity.Appearance;
  }
}
