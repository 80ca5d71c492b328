/*
 * Publish options for PDF output, built on PublishEx.Options: version, layer creation,
 * compression, encryption with two passwords, and print, change and content permission levels.
 * Create hands XML and the PublishBase extra type list to CreateImp.
 */
using System.Xml.Serialization;

namespace Dravarel.MGDS.Export.PDF
{
  /// <summary>Publish to PDF options</summary>
  [XmlType(TypeName="PDF.Options")]
  public class Options : Dravarel.MGDS.Export.PublishEx.Options
  {
    public Options()
    {
    }

    public Format Format
    {
      get { return m_Format; }
      set { m_Format = value; }
    }
    /// <summary>
    /// The defaults are version PDF_1_6, all layers created, compression on and encryption off.
    /// </summary>
    private Format m_Format = Format.PDF_1_6;

    public LayerCreation LayerCreation
    {
      get { return m_LayerCreation; }
      set { m_LayerCreation = value; }
    }
    private LayerCreation m_LayerCreation = LayerCreation.All;

    public bool Compressed
    {
      get { return m_Compressed; }
      set { m_Compressed = value; }
    }
    private bool m_Compressed = true;

    public bool Encrypt
    {
      get { return m_Encrypt; }
      set { m_Encrypt = value; }
    }
    private bool m_Encrypt;

    public string UserPassword
    {
      get { return m_UserPassword; }
      set { m_UserPassword = value; }
    }
    /// <summary>
    /// Both passwords start null and are stored independently of Encrypt; this class does not
    /// relate them.
    /// </summary>
    private string m_UserPassword;

    public string OwnerPassword
    {
      get { return m_OwnerPassword; }
      set { m_OwnerPassword = value; }
    }
    private string m_OwnerPassword;

    public PrintSecurity PrintSecurity
    {
      get { return m_PrintSecurity; }
      set { m_PrintSecurity = value; }
    }
    /// <summary>
    /// Print security starts at Normal, while change and content security start at Any.
    /// </summary>
    private PrintSecurity m_PrintSecurity = PrintSecurity.Normal;

    public ChangeSecurity ChangeSecurity
    {
      get { return m_ChangeSecurity; }
      set { m_ChangeSecurity = value; }
    }
    private ChangeSecurity m_ChangeSecurity = ChangeSecurity.Any;

    public ContentSecurity ContentSecurity
    {
      get { return m_ContentSecurity ; }
      set { m_ContentSecurity  = value; }
    }
    private ContentSecurity m_ContentSecurity = ContentSecurity.Any;

    public new static Options Create(string xml)
    {
      return CreateImp<Options>(xml, Dravarel.MGDS.Export.PublishBase.Options.ExtraTypesStatic);
    }
  }
}
