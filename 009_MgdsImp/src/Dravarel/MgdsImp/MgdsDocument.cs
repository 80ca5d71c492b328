/*
 * Adapts a CAD-program document to the MicroGDS document helper interface. Almost every member
 * forwards to the helper taken from the application document when the wrapper is built. The only
 * state kept here is the lazily created selection, the Document back-reference and the Set* values
 * for new content. The domain's session keeps one wrapper per document name and compares the
 * application field by reference to decide whether a cached wrapper is still current or must be
 * replaced.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;

using Dravarel.Adk;
using Dravarel.Adk.Internal;
using Path = Dravarel.Adk.Path;

namespace Dravarel.MgdsImp {
  /// <summary>
  /// One of the CAD program's documents as a MicroGDS document of this domain: the document's own
  /// calls go to the application's document, and the current settings for new content are kept here.
  /// </summary>
  internal class MgdsDocument : Dravarel.Adk.MicroGDS.IDocumentHelper {
    /// <summary>
    /// The domain's session compares this by reference with the documents open in the application.
    /// That comparison drives both whether a cached wrapper is reused and when it is forgotten.
    /// </summary>
    internal readonly Dravarel.Adk.Document application;
    /// <summary>
    /// Read once from application.Helper in the constructor; every forwarded member below goes
    /// through this same instance.
    /// </summary>
    readonly Dravarel.Adk.Internal.IDocumentHelper grin;
    Dravarel.Adk.Selection selection;

    internal MgdsDocument(Dravarel.Adk.Document application) {
      this.application = application;
      this.grin = application.Helper;
    }

    /// <summary>
    /// Not assigned by this class; it stays null until code outside sets it.
    /// </summary>
    public Dravarel.Adk.Document Document { get; set; }

    /// <summary>
    /// The selection is created on the first read, over the application document rather than over
    /// Document, and the same instance is returned afterwards.
    /// </summary>
    public Dravarel.Adk.Selection Selection => selection ?? (selection = new Dravarel.Adk.Selection(application));
    /// <summary>
    /// These Set* values are only stored here, and nothing in this class reads them. Each starts
    /// out null.
    /// </summary>
    public Obj SetObj { get; set; }
    public ILayerLike SetLayerLike { get; set; }
    public string SetLinestyleName { get; set; }
    public string SetCharstyleName { get; set; }
    public string SetLightstyleName { get; set; }
    public string SetMaterialName { get; set; }

    /// <summary>
    /// Handlers are attached to the helper itself, so they are raised when the application
    /// document's helper is disposed, not just this wrapper.
    /// </summary>
    public event EventHandler Disposed {
      add { grin.Disposed += value; }
      remove { grin.Disposed -= value; }
    }
    /// <summary>
    /// Disposing the wrapper disposes the application document's helper, not only the wrapper.
    /// </summary>
    public void Dispose() => grin.Dispose();

    public ColorMap ColorMap => grin.ColorMap;
    public string DocumentLabel { get => grin.DocumentLabel; set => grin.DocumentLabel = value; }
    public FileState FileState => grin.FileState;
    public Guid Guid => grin.Guid;
    public int HighestLayerLinkNumber => grin.HighestLayerLinkNumber;
    public bool IsModified => grin.IsModified;
    public bool IsProject => grin.IsProject;
    public string Name { get => grin.Name; set => grin.Name = value; }
    public Dravarel.Adk.Point Origin { get => grin.Origin; set => grin.Origin = value; }
    public Window PrincipalWindow => grin.PrincipalWindow;
    public string ProjectWorkspaceLabel { get => grin.ProjectWorkspaceLabel; set => grin.ProjectWorkspaceLabel = value; }
    public ISession Session => grin.Session;
    public bool ShowThousandsSeparator { get => grin.ShowThousandsSeparator; set => grin.ShowThousandsSeparator = value; }
    public bool ShowTrailingZeros { get => grin.ShowTrailingZeros; set => grin.ShowTrailingZeros = value; }
    public string StylePath { get => grin.StylePath; set => grin.StylePath = value; }
    public bool UseObjectScale { get => grin.UseObjectScale; set => grin.UseObjectScale = value; }
    public void CopyTo(Stream stream, string basePathOrUri) => grin.CopyTo(stream, basePathOrUri);
    public void CopyTo(Stream stream, string basePathOrUri, System.Collections.IEnumerable selection) => grin.CopyTo(stream, basePathOrUri, selection);
    /// <summary>
    /// The checkpoint belongs to the application document, so restoring it affects that document
    /// directly.
    /// </summary>
    public Checkpoint GetCheckpoint() => grin.GetCheckpoint();
    public IEnumerable<LayerDescriptor> GetLayerDescriptors(string aliasSearchPattern, string nameSearchPattern) => grin.GetLayerDescriptors(aliasSearchPattern, nameSearchPattern);
    public LayerDescriptor GetLayerDescriptor(int linkNumber) => grin.GetLayerDescriptor(linkNumber);
    public void PasteFrom(Stream stream, string basePathOrUri) => grin.PasteFrom(stream, basePathOrUri);
    public void Save() => grin.Save();
    public void SaveAs(string pathname) => grin.SaveAs(pathname);
    public void SetPrincipalWindow(Window existing) => grin.SetPrincipalWindow(existing);

    public LayerEnumerator LayerEnumerator() => grin.LayerEnumerator();
    public WindowEnumerator WindowEnumerator() => grin.WindowEnumerator();
    public void Adopt(Layer existing) => grin.Adopt(existing);
    public void Adopt(Window existing) => grin.Adopt(existing);
    public Layer CreateLayer(string name) => grin.CreateLayer(name);
    public Layer CreateLayer(Layer existing) => grin.CreateLayer(existing);
    public Window CreateWindow(string name) => grin.CreateWindow(name);
    public Window CreateWindow(string name, Stream stream) => grin.CreateWindow(name, stream);
    public Window CreateWindow(string name, Window existing) => grin.CreateWindow(name, existing);
    public IEnumerable<Alias> GetAliases(int aliasType) => grin.GetAliases(aliasType);
    public IEnumerable<Alias> GetAliases(int aliasType, string aliasSearchPattern) => grin.GetAliases(aliasType, aliasSearchPattern);
    public Alias CreateAlias(int aliasType, string name, string pathOrUri, bool Expandable) => grin.CreateAlias(aliasType, name, pathOrUri, Expandable);
    public string ResolvePath(int aliasType, Path path) => grin.ResolvePath(aliasType, path);
    public Path GetPath(int aliasType, string filename, string aliasHint) => grin.GetPath(aliasType, filename, aliasHint);
    public Alias GetAlias(int aliasType, string name) => grin.GetAlias(aliasType, name);
    public Layer OpenLayer(int linkNumber, RequiredFileState requiredState) => grin.OpenLayer(linkNumber, requiredState);
    public Window OpenWindow(string name, RequiredFileState requiredState) => grin.OpenWindow(name, requiredState);
    public CharstyleEnumerator CharstyleEnumerator() => grin.CharstyleEnumerator();
    public Charstyle FindCharstyle(string name) => grin.FindCharstyle(name);
    public LightstyleEnumerator LightstyleEnumerator() => grin.LightstyleEnumerator();
    public Lightstyle FindLightstyle(string name) => grin.FindLightstyle(name);
    public LinestyleEnumerator LinestyleEnumerator() => grin.LinestyleEnumerator();
    public Linestyle FindLinestyle(string name) => grin.FindLinestyle(name);
    public MaterialEnumerator MaterialEnumerator() => grin.MaterialEnumerator();
    public Material FindMaterial(string name) => grin.FindMaterial(name);
    public MnemonicEnumerator MnemonicEnumerator() => grin.MnemonicEnumerator();
    public Mnemonic FindMnemonic(MnemonicApplicability applicability, string name) => grin.FindMnemonic(applicability, name);
    public SchemaEnumerator SchemaEnumerator() => grin.SchemaEnumerator();
    public Schema FindSchema(string name) => grin.FindSchema(name);
    /// <summary>
    /// The address is passed on unchanged, and the helper resolves it.
    /// </summary>
    public Window GetWindow(UInt64 drgAddr) => grin.GetWindow(drgAddr);
    public Obj GetObj(UInt64 objAddr) => grin.GetObj(objAddr);
    public Dravarel.Adk.UI.Hit GetHit(IntPtr link) => grin.GetHit(link);
    public Linestyle CreateLinestyle(string name) => grin.CreateLinestyle(name);
    public Charstyle CreateCharstyle(string name) => grin.CreateCharstyle(name);
    public Mnemonic CreateMnemonic(MnemonicApplicability applicability, string name) => grin.CreateMnemonic(applicability, name);
    /// <summary>
    /// This selection comes from the helper and is separate from the lazily created Selection
    /// property above.
    /// </summary>
    public Dravarel.Adk.Internal.ISelection CreateSelection() => grin.CreateSelection();
  }
}
