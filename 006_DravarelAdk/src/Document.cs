namespace Dravarel.Adk;

/// <summary>
///     Main access portal to the object model of a given document.
///     (i.e. 2D-drawing, 3D-model).  Provides properties to access
///     all the top-level document objects, and convenient access
///     functions for document administrative functions.
/// </summary>
public class Document :
    ILayerSet
    , IObjSet
    , IPrimitiveSet
    , Internal.IDocument
    , System.IDisposable
{
    /// <summary>
    /// grin is the only link to the underlying document; every property and operation on Document
    /// forwards to it and it is never replaced after construction.
    /// </summary>
    readonly Internal.IDocumentHelper grin;

    #region IPrimitiveSet Members

    ///<summary>
    ///       Returns an enumerable collection of the <see cref="Dravarel.Adk.Primitive">
    ///Primitive</see> objects in the set. The type of the returned objects is the static return type
    ///       plus any IAttributed objects in the set which are of the static return type or a subclass
    ///       of that type. Class <see cref="Dravarel.Adk.Primitive">Primitive</see> gives the minimal set
    ///       of members available in each member of the return set.
    ///</summary>
    public System.Collections.Generic.IEnumerable<P> GetPrimitives<P>() where P : Primitive
    {
        // Primitives are gathered layer by layer in the order Layers yields them, and lazily, so
        // nothing is read until the caller enumerates.
        foreach (var layer in Layers)
        {
            // Each layer applies the type filter P itself; this loop only joins the per-layer
            // results.
            foreach (var primitive in layer.GetPrimitives<P>())
            {
                yield return primitive;
            }
        }
    }

    #endregion

    #region IObjSet Members

    ///<summary>
    ///       Returns an enumerable collection of the <see cref="Dravarel.Adk.Obj">
    ///Obj</see> objects in the set. The type of the returned objects is the static return type
    ///       plus any IAttributed objects in the set which are of the static return type or a subclass
    ///       of that type. Class <see cref="Dravarel.Adk.Obj">Obj</see> gives the minimal set
    ///       of members available in each member of the return set.
    ///</summary>
    public System.Collections.Generic.IEnumerable<O> GetObjs<O>() where O : Obj
    {
        // Objects are gathered the same lazy way, layer by layer in the order of the Layers
        // collection.
        foreach (var layer in Layers)
        {
            foreach (var obj in layer.GetObjs<O>())
            {
                yield return obj;
            }
        }
    }

    #endregion

    #region ILayerSet Members

    ///<summary>
    ///       Returns an enumerable collection of the <see cref="Dravarel.Adk.Layer">
    ///Layer</see> objects in the set. The type of the returned objects is the static return type
    ///       plus any IAttributed objects in the set which are of the static return type or a subclass
    ///       of that type. Class <see cref="Dravarel.Adk.Layer">Layer</see> gives the minimal set of members
    ///       available in each member of the return set.
    ///</summary>
    public System.Collections.Generic.IEnumerable<Layer> GetLayers()
    {
        // Layers builds a new LayerCollection on each access, so each call gets a fresh wrapper
        // over the same document.
        return Layers;
    }

    #endregion

    /// <summary>
    ///     Indicates when a document is about to be closed.
    /// </summary>
    public event System.EventHandler Disposed;

    /// <summary>
    ///     A document's map between color palette indices and
    ///     color definitions.
    /// </summary>
    /// <value>
    ///     A reference to the const object containing the document's
    ///     color map.
    /// </value>
    public ColorMap ColorMap => grin.ColorMap;

    /// <summary>
    ///     Accesses the window alias entries and their status in the
    ///     parent document.  Window aliases identify groups of folders
    ///     within the Solid Edge part library where window (*.wnd) files
    ///     are found.
    /// </summary>
    /// <value>
    ///     A reference to the one per document collection of all window
    ///     alias entries and their status.
    /// </value>
    public AliasCollection WindowAliases => new AliasCollection(this, 2, !IsProject);

    /// <summary>
    ///     Accesses the layer alias entries and their status in the
    ///     parent document.  Layer aliases identify groups of folders
    ///     within the Solid Edge part library where OLE document (*.ocd)
    ///     files are found.  Layer data is contained in OLE document
    ///     files.
    /// </summary>
    /// <value>
    ///     A reference to the one per document collection of all layer
    ///     alias entries and their status.
    /// </value>
    public AliasCollection LayerAliases => new AliasCollection(this, 0, !IsProject);

    /// <summary>
    ///     Accesses the renderer alias entries and their status in the
    ///     parent document.  Renderer aliases identify groups of folders
    ///     within the Solid Edge part library where render (*.rnd) files
    ///     are found.
    /// </summary>
    /// <value>
    ///     A reference to the one per document collection of all renderer
    ///     alias entries and their status.
    /// </value>
    public AliasCollection RendererAliases => new AliasCollection(this, 6, false);

    /// <summary>
    ///     Accesses the raster alias entries and their status in the
    ///     parent document.  Raster aliases identify groups of folders
    ///     within the Solid Edge part library where .lgo, .rwb, .lxr,
    ///     .lgs, and .lcs files are found.
    /// </summary>
    /// <value>
    ///     A reference to the one per document collection of all raster
    ///     alias entries and their status.
    /// </value>
    public AliasCollection RasterAliases => new AliasCollection(this, 3, false);

    /// <summary>
    ///     Accesses the library alias entries and their status in the
    ///     parent document.  Library aliases identify groups of folders
    ///     within the Solid Edge part library where library documents
    ///     (any files other than window, renderer, layer, or raster
    ///     files) are found.
    /// </summary>
    /// <value>
    ///     A reference to the one per document collection of all library
    ///     alias entries and their status.
    /// </value>
    public AliasCollection LibraryAliases => new AliasCollection(this, 1, false);

    /// <summary>
    ///     Accesses the reference alias entries and their status in the
    ///     parent document.  Reference aliases identify groups of folders
    ///     within the Solid Edge part library where reference documents
    ///     (i.e. library documents used by folios) are found.
    /// </summary>
    /// <value>
    ///     A reference to the one per document collection of all library
    ///     alias entries and their status.
    /// </value>
    public AliasCollection ReferenceAliases => new AliasCollection(this, 4, false);

    /// <summary>
    ///     Human-readable description of the drawing.
    /// </summary>
    /// <value>
    ///     A brief description of the document.
    /// </value>
    public string DocumentLabel
    {
        // The label is stored in the helper, not here; reads and writes pass straight through to
        // it.
        get => grin.DocumentLabel;
        set => grin.DocumentLabel = value;
    }

    /// <summary>
    ///     Get the <c>FileState</c> determining how a document will
    ///     be opened.
    /// </summary>
    /// <value>
    ///     An enum of type FileState: BRIEF, OLDCACHE, NEWCACHE, or
    ///     GRAPHIC.
    /// </value>
    public FileState FileState => grin.FileState;

    /// <summary>
    ///     A globally-unique 16-byte identifier.
    /// </summary>
    /// <value>
    ///     Read-only.
    /// </value>
    public System.Guid Guid => grin.Guid;

    /// <summary>
    ///     The largest link number among all visible layers in
    ///     the parent document.
    /// </summary>
    public int HighestLayerLinkNumber => grin.HighestLayerLinkNumber;

    /// <summary>
    ///     Indicates whether a document contains unsaved changes.
    /// </summary>
    /// <value>
    ///     True if the document contains unsaved changes; false
    ///     if not.
    /// </value>
    public bool IsModified => grin.IsModified;

    /// <summary>
    ///     Indicates whether the document has project-type aliases.
    /// </summary>
    public bool IsProject => grin.IsProject;

    /// <summary>
    ///     Provides reference to the collection of expandable layer
    ///     objects in the document (see <see cref="Dravarel.ADK.Layer">Layer</see>).
    /// </summary>
    /// <value>
    ///     A reference to the collection of all expandable layers
    ///     in the document.
    /// </value>
    public LayerCollection Layers => new LayerCollection(this);

    /// <summary>
    ///     Human-readable name of the document.
    /// </summary>
    /// <remarks>
    ///     For use in documents in which a single window is
    ///     maintained.
    /// </remarks>
    /// <value>
    ///     The principal window object in the document.
    /// </value>
    public string Name
    {
        // Name passes through to the helper in both directions.
        get => grin.Name;
        set => grin.Name = value;
    }

    /// <summary>
    ///     Accesses the origin of the parent document.
    /// </summary>
    public Point Origin
    {
        // Origin is a Point; the getter returns whatever the helper hands back, and the setter
        // passes the new value straight to it.
        get => grin.Origin;
        set => grin.Origin = value;
    }

    /// <summary>Provides reference to the principal window.
    /// </summary>
    /// <remarks>
    ///     Use this property in documents that maintain a single window.
    ///     Parts documents created under Solid Edge versions preceeding
    ///     2.0 maintain a single window.  This property is undefined
    ///     for documents that support multiple windows.
    /// </remarks>
    /// <value>
    ///     The principal window object in the document.
    /// </value>
    public Window PrincipalWindow => grin.PrincipalWindow;

    /// <summary>
    ///     An identifier required by run-time systems to import
    ///     certain documents into projects.
    /// </summary>
    public string ProjectWorkspaceLabel
    {
        // This identifier is kept in the helper; setting it here stores it there.
        get => grin.ProjectWorkspaceLabel;
        set => grin.ProjectWorkspaceLabel = value;
    }

    /// <summary>
    ///     Indicates the session to which a document belongs.
    /// </summary>
    /// <value>
    ///     Reference to the session in which the parent document
    ///     is open.
    /// </value>
    public ISession Session => grin.Session;

    /// <summary>Controls whether dimensions use your Windows locale's
    /// thousands separator.
    /// </summary>
    /// <remarks>If true, any nonblank thousands separator defined to the
    /// Windows locale functions will be inserted between leading digits
    /// in numeric datasets attached to length and length ratio dimensions
    /// wherever the leading digits field is 4 or longer.</remarks>
    [System.ComponentModel.Description("Controls whether dimensions use your Windows locale's thousands separator")]
    [System.ComponentModel.Category("Behavior")]
    public bool ShowThousandsSeparator
    {
        // This is only a display flag held by the helper; reading or writing it does no formatting
        // here.
        get => grin.ShowThousandsSeparator;
        set => grin.ShowThousandsSeparator = value;
    }

    /// <summary>Controls whether numbers show trailing zeros to their
    /// specified precision.
    /// </summary>
    /// <remarks>If true, a length like 12.00 displays 12.00; otherwise
    /// it'll display 12.  2.30 will show 2.30 or 2.3 respectively.  The
    /// only effect is in cosmetics.</remarks>
    [System.ComponentModel.Description("Controls whether numbers show trailing zeros to their specified precision")]
    [System.ComponentModel.Category("Behavior")]
    public bool ShowTrailingZeros
    {
        // The flag goes straight to the helper, which alone decides how numbers are shown.
        get => grin.ShowTrailingZeros;
        set => grin.ShowTrailingZeros = value;
    }

    /// <summary>
    ///     The fully qualified path name of the window use to draw side views.
    /// </summary>
    /// <value>
    ///     The fully qualified path name of the window use to draw side vies.
    /// </value>
    public string StylePath
    {
        // StylePath is passed through to the helper unchanged; no check is made here that the path
        // exists.
        get => grin.StylePath;
        set => grin.StylePath = value;
    }

    /// <summary>
    ///     The character styles defined in the document.
    /// </summary>
    public CharstyleCollection Charstyles => new CharstyleCollection(this);

    /// <summary>
    ///     The light styles defined in the document.
    /// </summary>
    public LightstyleCollection Lightstyles => new LightstyleCollection(this);

    /// <summary>
    ///     The line styles defined in the document.
    /// </summary>
    public LinestyleCollection Linestyles => new LinestyleCollection(this);

    /// <summary>
    ///     The materials defined in the document.
    /// </summary>
    public MaterialCollection Materials => new MaterialCollection(this);

    /// <summary>
    ///     The mnemonics defined in the document.
    /// </summary>
    public MnemonicCollection Mnemonics => new MnemonicCollection(this);

    /// <summary>
    ///     The schemas defined in the document.
    /// </summary>
    public SchemaCollection Schemas => new SchemaCollection(this);

    /// <summary>Controls whether length dimensions use their object's
    /// own scale.
    /// </summary>
    /// <remarks>If true, lengths stored in datasets attached to length
    /// dimensions within an instance object or one of its descendants
    /// will be scaled by each ancestor object's scale factor.</remarks>
    [System.ComponentModel.Description("Controls whether length dimensions use their object's own scale")]
    [System.ComponentModel.Category("Behavior")]
    public bool UseObjectScale
    {
        // Object scaling is a helper setting; this property only forwards it.
        get => grin.UseObjectScale;
        set => grin.UseObjectScale = value;
    }

    /// <summary>
    ///     The window objects defined within the document.
    /// </summary>
    public WindowCollection Windows => new WindowCollection(this);

    /// <summary>
    ///     Close down the document and release all associated memory.
    /// </summary>
    public void Close()
    {
        // The helper is disposed before the handler is detached, so a Disposed event it raises
        // while closing still reaches this document's subscribers.
        grin.Dispose();
        // After detaching, a later disposal of the helper no longer raises Document.Disposed.
        grin.Disposed -= new System.EventHandler(grin_Disposed);
    }

    /// <summary>
    ///     Writes the complete document to an application-supplied
    ///     output stream.  The output stream must be open and ready
    ///     to accept 8-bit writes.
    /// </summary>
    /// <param name="stream">
    ///     A stream to receive the document.
    /// </param>
    /// <param name="basePathOrUri">
    ///     Names a folder in a Solid Edge part library to serve as the
    ///     "base" location for tokenized path names.  The compiler will
    ///     attempt to rewrite the semantic path name parts of tokenized
    ///     names relative to "base".  This parameter may be null, in
    ///     which case the compiler will take no special action with
    ///     respect to semantic path name parts.  If not null, must
    ///     represent an existing folder.
    /// </param>
    public void CopyTo(System.IO.Stream stream, string basePathOrUri)
    {
        ((Internal.IDocument)grin).CopyTo(stream, basePathOrUri);
    }

    /// <summary>
    ///     Writes the selected parts of a document to an application-supplied
    ///     output stream.  The output stream must be open and ready to
    ///     accept 8-bit writes.
    /// </summary>
    /// <param name="stream">
    ///     A stream to receive the selected parts of the document.
    /// </param>
    /// <param name="basePathOrUri">
    ///     Names a folder in a Solid Edge part library to serve as the
    ///     "base" location for tokenized path names.  The compiler will
    ///     attempt to rewrite the semantic path name parts of tokenized
    ///     names relative to "base".  This parameter may be null, in
    ///     which case the compiler will take no special action with
    ///     respect to semantic path name parts.  If not null, must
    ///     represent an existing folder.
    /// </param>
    /// <param name="selection">
    ///     Specifies the parts of the document to be written.  Can be
    ///     a mix of objects.  The only legal patterns are a single window
    ///     object, a single window and some number of layers, some number
    ///     of non-overlapping layers, or one or more objects of the
    ///     appropriate type (i.e. primitives for primitive mode, objects
    ///     for library object mode, layers for library layer mode).
    ///     Primitives and objects must belong to the document being
    ///     copied from; layers can come from any expandable document.
    /// </param>
    public void CopyTo(System.IO.Stream stream, string basePathOrUri, System.Collections.IEnumerable selection)
    {
        ((Internal.IDocument)grin).CopyTo(stream, basePathOrUri, selection);
    }

    /// <summary>
    ///     Create a new empty document.
    /// </summary>
    /// <returns>
    ///     A reference to the newly-created document object.
    /// </returns>
    /// <param name="parent">
    ///     The session to which the new document will belong.
    /// </param>
    /// <param name="name">
    ///     The ICA name of the new document.
    /// </param>
    /// <param name="stream">
    ///     A stream to receive the document for initialization.
    /// </param>
    /// <param name="basePathOrUri">
    ///     Names a folder in a Solid Edge part library to serve as the
    ///     "base" location for tokenized path names.  The compiler will
    ///     attempt to rewrite the semantic path name parts of tokenized
    ///     names relative to "base".  This parameter may be null, in
    ///     which case the compiler will take no special action with
    ///     respect to semantic path name parts.  If not null, must
    ///     represent an existing folder.
    /// </param>
    public static Document Create(ISession parent, string name, System.IO.Stream stream, string basePathOrUri)
    {
        // Unlike CopyTo and PasteFrom, this overload rejects a null basePathOrUri even though the
        // parameter text allows null.
        if (parent == null)
        {
            throw new System.ArgumentNullException("parent");
        }

        // A null name is rejected before the session is asked to create the document.
        if (name == null)
        {
            throw new System.ArgumentNullException("name");
        }

        // The stream is checked for null here; whether it is readable is left to the session.
        if (stream == null)
        {
            throw new System.ArgumentNullException("stream");
        }

        // This check makes basePathOrUri mandatory for Create, whatever the parameter comment
        // says.
        if (basePathOrUri == null)
        {
            throw new System.ArgumentNullException("basePathOrUri");
        }

        // Every ISession passed in must also implement Internal.ISessionHelper, or this cast
        // throws InvalidCastException.
        return ((Internal.ISessionHelper)parent).CreateDocument(name, stream, basePathOrUri);
    }

    /// <summary>
    ///     Create a new empty document.
    /// </summary>
    /// <returns>
    ///     A reference to the newly-created document object.
    /// </returns>
    /// <param name="parent">
    ///     The session to which the new document will belong.
    /// </param>
    /// <param name="name">
    ///     The ICA name of the new document.
    /// </param>
    public static Document Create(ISession parent, string name)
    {
        // The two-argument overload needs only a session and a name.
        if (parent == null)
        {
            throw new System.ArgumentNullException("parent");
        }

        // A null name is refused here before the cast, so the caller gets ArgumentNullException
        // rather than a failure from the session.
        if (name == null)
        {
            throw new System.ArgumentNullException("name");
        }

        // The session builds the empty document and returns its Document wrapper.
        return ((Internal.ISessionHelper)parent).CreateDocument(name);
    }

    /// <summary>
    ///     Close the document and release all associated memory.
    ///     If changes have been made, save them.
    /// </summary>
    public void Dispose()
    {
        // Dispose does nothing but call Close, so calling either one releases the document the
        // same way.
        Close();
    }

    /// <summary>
    ///     Saves the current document state as a checkpoint.
    /// </summary>
    /// <returns>
    ///     Reference to a checkpoint object that records the current
    ///     state of the document.
    /// </returns>
    public Checkpoint GetCheckpoint()
    {
        // The checkpoint object comes from the helper; this class keeps no reference to it.
        return grin.GetCheckpoint();
    }

    /// <summary>
    ///     Retrieves descriptions of layers accessible in a document.
    /// </summary>
    /// <remarks>
    /// 	<para>Both parameters may be null, in which case all layers
    /// 		in the document are returned.</para>
    /// 	<para>The <c>nameSearchPattern</c> is applied only against
    /// 		documents in the path of the alias if available; if the
    /// 		document cannot be read, it too will be enumerated.</para>
    /// 	<para>Items are returned in order of increasing alias.  For
    /// 		identical aliases, items are in order of increasing
    /// 		document name.  For identical aliases and document names,
    /// 		items are in order of increasing layer link number.</para>
    /// 	<para>Preview documents (alias tool OLEDOCUMENTPREVIEW) are
    /// 		not accepted.  Documents in project-type aliases are
    /// 		accepted only if the containing document is a project-type
    /// 		document.  Aliases with pass-through option are treated as
    /// 		aliases with default behavior.</para>
    /// 	<para>Function <c>getLayerDescriptor</c> will locate a
    /// 		specific layer.</para>
    /// </remarks>
    /// <returns>
    ///     A collection of enumerable layer descriptors
    /// </returns>
    /// <param name="aliasSearchPattern">
    ///     Specifies the aliases to be examined, using "glob-style"
    ///     wildcard patterns.  Uses same syntax as function
    ///     <c>nameSearchPattern</c>.
    /// </param>
    /// <param name="nameSearchPattern">
    ///     Specifies the documents to be selected, using "glob-style"
    ///     wildcard patterns.  Legal wildcard characters are asterisk
    ///     (*) which matches any string of characters, question mark
    ///     (?) which matches any single character, and hashmark (#)
    ///     which matches any decimal digit.  The syntax and semantics
    ///     of wildcard pattern strings are summarized in
    ///     <a href="TheAdk.htm#Page_1676">Figure&#160;3:&#160;Syntax
    /// 		and Semantics of Search Pattern Strings</a> in the
    ///     Solid Edge ADK Getting Started guide.
    /// </param>
    public System.Collections.Generic.IEnumerable<LayerDescriptor> GetLayerDescriptors(string aliasSearchPattern,
        string nameSearchPattern)
    {
        // Null patterns are passed on as they are; the helper decides how to treat them.
        return grin.GetLayerDescriptors(aliasSearchPattern, nameSearchPattern);
    }

    /// <summary>
    ///     Locates a particular layer within one or more Solid Edge
    ///     documents.
    /// </summary>
    /// <remarks>
    ///     <para>Preview documents (alias tool OLEDOCUMENTPREVIEW) are
    ///     not accepted.  Documents in project-type aliases are
    ///     accepted only if the containing document is a project-type
    ///     document.  Aliases with pass-through option are treated as
    ///     aliases with default behavior.</para>
    ///     <para>The specified layer link number must be greater than
    ///     or equal to 32768; use function <c>getLayerDescriptors</c>
    ///     to enumerate layers in documents.</para>
    /// </remarks>
    /// <returns>
    ///     A reference to the layer descriptor object.
    /// </returns>
    /// <param name="linkNumber">
    ///     Identifies the layer to be located.
    /// </param>
    public LayerDescriptor GetLayerDescriptor(int linkNumber)
    {
        // linkNumber is not range-checked here; the limit of 32768 and above is left to the
        // helper.
        return grin.GetLayerDescriptor(linkNumber);
    }

    /// <summary>
    /// Lists the .wnd files in one folder and then, for expandable aliases only, walks every
    /// subfolder. relPath grows with each level so that each descriptor carries its path relative
    /// to the alias root.
    /// </summary>
    System.Collections.Generic.IEnumerable<WindowDescriptor> GetWindowDescriptors(Alias aliasInfo, string relPath,
        System.IO.DirectoryInfo folderInfo, string nameSearchPattern)
    {
        // The .wnd extension is appended to the pattern, so a pattern of "plan*" matches
        // "plan1.wnd" but not "plan1.txt". A null pattern becomes just ".wnd".
        foreach (var fileInfo in folderInfo.GetFiles(nameSearchPattern + ".wnd"))
        {
            yield return new WindowDescriptorImp(aliasInfo.Name, relPath, fileInfo);
        }

        // A non-expandable alias yields only the files at its root folder.
        if (aliasInfo.Expandable)
        {

            // Subfolders are walked in the order GetDirectories returns them, and each one is
            // fully listed before the next starts.
            foreach (var subfolderInfo in folderInfo.GetDirectories())
            {
                // With relPath "a" and subfolder "b" this gives "a\b" on Windows; the root call
                // passes "", which gives plain "b".
                var subRelPath = System.IO.Path.Combine(relPath, subfolderInfo.Name);
                // Each nested iterator is re-yielded one item at a time, so the cost per item
                // grows with folder depth.
                foreach (var i in GetWindowDescriptors(aliasInfo, subRelPath, subfolderInfo, nameSearchPattern))
                {
                    yield return i;
                }
            }
        }
    }

    /// <summary>
    ///     Enumerates drawing windows available for importation.
    /// </summary>
    /// <remarks>
    ///     Null patterns are not allowed.  Items are returned in
    ///     order of increasing alias.  For identical aliases,
    ///     items are in order of increasing document path.  Preview
    ///     documents (alias tool OLEDOCUMENTPREVIEW) are not accepted.
    ///     Documents in project-type aliases are accepted only if the
    ///     containing document is a project-type document.  Aliases
    ///     with pass-through option are treated as aliases with default
    ///     behavior.
    /// </remarks>
    /// <returns>
    ///     A collection of enumerable window descriptor objects.
    /// </returns>
    /// <param name="aliasSearchPattern">
    ///     Specifies the aliases to be searched, using "glob-style"
    ///     wildcard patterns.  Uses same syntax as function
    ///     <c>nameSearchPattern</c>.
    /// </param>
    /// <param name="nameSearchPattern">
    ///     Specifies the documents to be selected, using "glob-style"
    ///     wildcard patterns.  Legal wildcard characters are asterisk
    ///     (*) which matches any string of characters, question mark
    ///     (?) which matches any single character, and hashmark (#)
    ///     which matches any decimal digit.  The syntax and semantics
    ///     of wildcard pattern strings are summarized in
    ///     <a href="TheAdk.htm#Page_1676">Figure&#160;3:&#160;Syntax
    /// 		and Semantics of Search Pattern Strings</a> in the
    ///     Solid Edge ADK Getting Started guide.
    /// </param>
    public System.Collections.Generic.IEnumerable<WindowDescriptor> GetWindowDescriptors(string aliasSearchPattern,
        string nameSearchPattern)
    {
        // Alias kind 2 is the same kind WindowAliases uses, so only window aliases are searched.
        foreach (var alias in Helper.GetAliases(2, aliasSearchPattern))
        {
            // Each alias search starts from the alias root with an empty relative path. PathOrUri
            // must name a local folder for DirectoryInfo to read it.
            foreach (var windowDescriptor in GetWindowDescriptors(alias, "",
                         new System.IO.DirectoryInfo(alias.PathOrUri), nameSearchPattern))
            {
                // Nothing is read from disk until the caller enumerates, so a folder that is
                // missing or unreadable fails at enumeration time, not when this method is called.
                yield return windowDescriptor;
            }
        }
    }

    /// <summary>
    ///     Opens an existing Solid Edge document.
    /// </summary>
    /// <returns>
    ///     A reference to the newly-opened document object.
    /// </returns>
    /// <param name="parent">
    ///     The session to which the new document will belong.
    /// </param>
    /// <param name="pathname">
    ///     The pathname of the document to open.
    /// </param>
    /// <param name="requiredState">
    ///     Determines how a document is opened.  Enum of type RequiredFileState:
    ///     BRIEF, CACHE, GRAPHIC, or NEWCACHE.
    /// </param>
    public static Document Open(ISession parent, string pathname) => Open(parent, pathname, RequiredFileState.OwnIfPossible);

    public static Document Open(ISession parent, string pathname, RequiredFileState requiredState)
    {
        // Open refuses a null session before trying the cast to the helper.
        if (parent == null)
        {
            throw new System.ArgumentNullException("parent");
        }

        // Only null is refused here; an empty or missing path is left for the session to report.
        if (pathname == null)
        {
            throw new System.ArgumentNullException("pathname");
        }

        // The session opens the file and returns the document for it.
        return ((Internal.ISessionHelper)parent).OpenDocument(pathname, requiredState);
    }

    /// <summary>
    ///     Unconditionally replaces the contents of the entire
    ///     document with the contents of a specified stream.
    /// </summary>
    /// <remarks>
    ///     This function may only replace nonempty documents
    ///     with documents that are the same kind (i.e. part
    ///     modelling or part drafting).
    /// </remarks>
    /// <param name="stream">
    ///     A stream containing Solid Edge document the contents
    ///     of which are to be read into the target document.
    /// </param>
    /// <param name="basePathOrUri">
    ///     Names a folder in a Solid Edge part library to serve as
    ///     the "base" location for tokenized path names.  The compiler
    ///     will attempt to compile semantic path name parts of tokenized
    ///     names relative to "base".  This parameter may be null, in
    ///     which case the compiler will take no special action with
    ///     respect to semantic path name parts.  If not null, must
    ///     represent an existing folder.
    /// </param>
    public void PasteFrom(System.IO.Stream stream, string basePathOrUri)
    {
        // stream and basePathOrUri are not checked here; null handling is left to the helper.
        grin.PasteFrom(stream, basePathOrUri);
    }

    /// <summary>
    ///     Saves the document using the document name it was created
    ///     (or last saved) with.
    /// </summary>
    public void Save()
    {
        // Save passes straight to the helper, which uses the stored name.
        grin.Save();
    }

    /// <summary>
    ///     Saves the document with a new document name.
    /// </summary>
    /// <param name="pathname">
    ///     The pathname with which to save the document.
    /// </param>
    public void SaveAs(string pathname)
    {
        // The pathname is passed through without checks; any validation happens in the helper.
        grin.SaveAs(pathname);
    }

    /// <summary>
    ///      Designate a window to be the principal window in the document.
    /// </summary>
    /// <remarks>
    /// This function is meaningful only for expandable documents (see
    /// function <see cref="DocumentPolicy.Expandable">
    /// DocumentPolicy.Expandable</see>).  Documents in which only one
    /// window is permitted always have the window defined by property
    /// <see cref="DrawingDocument.PrincipalWindow">
    /// DrawingDocument.PrincipalWindow</see> as their principal window.
    ///
    /// </remarks>
    /// <param name="existing">The window to become the principal window in the
    /// document.</param>
    public void SetPrincipalWindow(Window existing)
    {
        // existing is not checked for null or ownership here; the helper decides.
        grin.SetPrincipalWindow(existing);
    }

    /// <summary>
    /// The only constructor is internal, so Document objects are made only inside this assembly,
    /// around a helper.
    /// </summary>
    internal Document(Internal.IDocumentHelper implementation)
    {
        // The helper is linked back to this wrapper before anything else, so it can reach its
        // Document from the start.
        implementation.Document = this;
        grin = implementation;
        // Subscribing here is what lets a helper disposal surface as Document.Disposed; Close
        // removes the subscription.
        grin.Disposed += grin_Disposed;
    }

    private void grin_Disposed(object sender, System.EventArgs e)
    {
        // The handler is copied to a local first, so a subscriber removed on another thread
        // between the check and the call cannot cause a null call.
        var handler = Disposed;
        if (handler != null)
        {
            // Listeners see the Document as the sender, not the helper that raised the event.
            handler(this, System.EventArgs.Empty);
        }
    }

    /// <summary>
    /// Takes a snapshot of a window file when the descriptor is built. Later changes to the file on
    /// disk do not show up in these fields.
    /// </summary>
    class WindowDescriptorImp : WindowDescriptor
    {
        readonly string m_name;
        readonly Path m_path;
        readonly System.DateTime m_createTimeUtc;
        readonly System.DateTime m_lastWriteTimeUtc;
        readonly long m_length;

        public WindowDescriptorImp(string aliasName, string relPath, System.IO.FileInfo file)
        {
            // Name holds the file's full path on disk, while m_path holds the alias-relative form.
            m_name = file.FullName;
            // The path stored is the alias name plus the file's path relative to the alias root,
            // such as sub\plan.wnd.
            m_path = new Path(aliasName, System.IO.Path.Combine(relPath, file.Name));
            // The times and length are read once here; reading them may throw if the file has been
            // removed since it was listed.
            m_createTimeUtc = file.CreationTimeUtc;
            m_lastWriteTimeUtc = file.LastWriteTimeUtc;
            m_length = file.Length;
        }

        /// <summary>
        /// The FullName of the FileInfo of the window drawing.
        /// </summary>
        public override string Name
        {
            get
            {
                return m_name;
            }
        }

        /// <summary>
        /// The alias/path/file.wnd of the window drawing.
        /// </summary>
        public override Path Path
        {
            get
            {
                return m_path;
            }
        }

        /// <summary>
        /// The CreationTimeUtc of the FileInfo of the window drawing.
        /// </summary>
        public override System.DateTime CreationTimeUtc
        {
            get
            {
                return m_createTimeUtc;
            }
        }

        /// <summary>
        /// The LastWriteTimeUtc of the FileInfo of the window drawing.
        /// </summary>
        public override System.DateTime LastWriteTimeUtc
        {
            get
            {
                return m_lastWriteTimeUtc;
            }
        }

        /// <summary>
        /// The Length of the FileInfo of the window drawing.
        /// </summary>
        public override long Length
        {
            get
            {
                return m_length;
            }
        }
    }

    #region IDocument Members

    /// <summary>
    /// The explicit interface lets code reach the Document itself through Internal.IDocument;
    /// setting it is never supported.
    /// </summary>
    Document Internal.IDocument.Document
    {
        get
        {
            return this;
        }
        set
        {
            // A Document always refers to itself, so there is no valid new value to assign.
            throw new System.NotSupportedException();
        }
    }

    /// <summary>
    /// Helper exposes grin inside the assembly, for example to the alias enumeration in
    /// GetWindowDescriptors.
    /// </summary>
    internal Internal.IDocumentHelper Helper => grin;

    #endregion
}
