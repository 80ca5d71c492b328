/*
 * Reads DXF export options from XML. Each xsi:type attribute picks the concrete mapping class for
 * StyleMapping and EntityMapping, which the XmlSerializer can only do for types passed to it as
 * extra types.
 */
using Xunit;
using Dravarel.MGDS.Export.DXFDWG;

namespace Dravarel.MGDS.Tests
{
  public class OptionsTests
  {
    /// <summary>
    /// Declares the xsi prefix so that the xsi:type attributes in the test XML resolve.
    /// </summary>
    const string Xsi = "xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\"";

    [Fact]
    public void DxfOptionsReadFromXmlWithTheirMappingTypes()
    {
      Export.DXF.Options o = Export.DXF.Options.Create(
        "<DXF.Options " + Xsi + "><Format>Release_2000</Format>" +
        "<StyleMapping xsi:type=\"StyleMappingFile\"><Filename>fonts.txt</Filename></StyleMapping>" +
        "<EntityMapping xsi:type=\"EntityMappingExplode\" /><BinaryDXF>true</BinaryDXF></DXF.Options>");
      Assert.Equal(Format.Release_2000, o.Format);
      Assert.True(o.BinaryDXF);
      Assert.Equal("fonts.txt", Assert.IsType<StyleMappingFile>(o.StyleMapping).Filename);
      // The XML gives no ExplodeOCDWild, so this value comes from EntityMappingExplode's own
      // initialisation.
      Assert.Equal("**", Assert.IsType<EntityMappingExplode>(o.EntityMapping).ExplodeOCDWild);
      // what the XML leaves out keeps the class's defaults
      Assert.Equal(1.0, o.ModelSpaceScale);
      Assert.Equal(WhichView.Current, o.WhichView);
    }
  }
}
