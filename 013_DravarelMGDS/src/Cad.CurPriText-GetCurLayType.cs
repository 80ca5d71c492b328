using System.Text;
using System.Windows.Forms;

namespace Dravarel.MGDS
{
    public partial class Cad
    {
        #region Metafiles

        /// <summary>
        /// <c>CurPriText</c> sets the currently selected primitive text to a given string.
        /// </summary>
        /// <param name='priText'><c>priText</c> is the text of the primitive.</param>
        public static void CurPriText(string priText)
        {
            // Every wrapper in this file clears the native error state before its call. Any error
            // seen afterwards then belongs to that call alone and not to an earlier one. A zero
            // return code counts as failure throughout, except where a method below tests for -1
            // instead.
            MCad.CadClearErrors();
            int rc = CadCurPriTextW(priText);
            if (rc == 0) ApiErrorException("Cad.CurPriText");
        }

        /// <summary>
        /// <c>CurPriTextAxes</c> sets the axes of the currently selected text primitive (dependent on the value of the relevant preference).
        /// </summary>
        /// <param name='axes'><c>axes</c> is a structure of type <see cref="Dravarel.MGDS.Cad.Axes"/>.</param>
        /// <param name='yFactor'><c>yFactor</c> is a value between 0.0 to 2.0 used to control the position of the origin relative to the size of the text.</param>
        public static void CurPriTextAxes(Axes axes, double yFactor)
        {
            MCad.CadClearErrors();
            // The ref only hands the native side the address of this method's copy of axes. The
            // caller's own Axes variable is a separate value.
            int rc = MCad.CadCurPriTextAxes(ref axes, yFactor);
            if (rc == 0) ApiErrorException("Cad.CurPriTextAxes");
        }

        /// <summary>
        /// <c>CurPriTextProperty</c> sets the text properties of the currently selected text primitive. The properties are a subset of those specified by Preferences.
        /// </summary>
        /// <param name='options'><c>options</c> is a string of characters that determines the properties to change.</param>
        public static void CurPriTextProperty(string options)
        {
            MCad.CadClearErrors();
            int rc = MCad.CadCurPriTextPropertyW(options);
            if (rc == 0) ApiErrorException("Cad.CurPriTextProperty");
        }

        /// <summary>
        /// <c>CurPriTrim</c> performs a trim operations on 'infinite' lines.
        /// </summary>
        /// <param name='fromPos'>
        /// Upon entry <c>fromPos</c> specifies a point on the <c>xy</c> plane of the current work plane. Specifies the point which will be joined by a straight line to <c>toPos</c>.
        /// Upon exit <c>fromPos</c> represents the location of the fromPos which has been snapped by the snapping mechanism.
        /// </param>
        /// <param name='toPos'>
        /// Upon entry <c>toPos</c> specifies a point on the <c>xy</c> plane of the current work plane.
        /// Upon exit <c>toPos</c> contains the location of <c>toPos</c> after snapping.
        /// </param>
        public static void CurPriTrim(Vector fromPos, Vector toPos)
        {
            MCad.CadClearErrors();
            int rc = MCad.CadCurPriTrim(ref fromPos, ref toPos);
            if (rc == 0) ApiErrorException("Cad.CurPriTrim");
        }

        /// <summary>
        /// Sets the wrap width (the maximum width of a line of text in primitive text).
        /// </summary>
        /// <param name='wrap'>
        /// <c>wrap</c> is a positive value representing the width of the text.
        /// If <c>wrap</c> is zero it makes no adjustment to the size of the text block.
        /// If the value is negative, then <c>CurPriWrap</c> sets the wrap width value in global units to the wrap value multiplied by the text height.
        /// A positive value is the wrap width in global units.
        /// </param>
        public static void CurPriWrap(double wrap)
        {
            MCad.CadClearErrors();
            int rc = MCad.CadCurPriWrap(wrap);
            if (rc == 0) ApiErrorException("Cad.CurPriWrap");
        }

        /// <summary>
        /// <c>CurPrjLabel</c> sets or modifies the current projection label. The projection label displayed in the headings of design windows printed as orthographic projections showing its only when the Show Projection Label preference is chekced.
        /// </summary>
        /// <param name='prjLabel'>
        /// <c>prjLabel</c> is the label to use. If a string with a value of <c>NULL</c> or <c>""</c> is given, the projection label is removed and the actual projection name is shown in its place.
        /// The actual projection name will also be shown if the string of a '\ $' is given.
        /// </param>
        public static void CurPrjLabel(string prjLabel)
        {
            MCad.CadClearErrors();
            int rc = MCad.CadCurPrjLabelW(prjLabel);
            if (rc == 0) ApiErrorException("Cad.CurPrjLabel");
        }

        /// <summary>
        /// <c>CurProjectionFromSetWndView</c> sets the active window projection from a named setwindow view.
        /// </summary>
        /// <param name='viewName'><c>viewName</c> is the name of the view to import into the current active window.</param>
        public static void CurProjectionFromSetWndView(string viewName)
        {
            MCad.CadClearErrors();
            int rc = MCad.CadCurProjectionFromSetWndViewW(viewName);
            if (rc == 0) ApiErrorException("Cad.CurProjectionFromSetWndView");
        }

        /// <summary>
        /// Used to set or modify the current view so that the the active view is displayed with a cubic section view.
        /// </summary>
        /// <param name='centre'><c>centre</c> is a structure of type <see cref="Dravarel.MGDS.Cad.Vector"/>.</param>
        /// <param name='halfX'><c>halfX</c> is a structure of type <see cref="Dravarel.MGDS.Cad.Vector"/>.</param>
        /// <param name='halfY'><c>halfY</c> is a structure of type <see cref="Dravarel.MGDS.Cad.Vector"/>.</param>
        /// <param name='halfZ'><c>halfZ</c> is a structure of type <see cref="Dravarel.MGDS.Cad.Vector"/>.</param>
        public static void CurProjectionSectionCube(Vector centre, Vector halfX, Vector halfY, Vector halfZ)
        {
            MCad.CadClearErrors();
            int rc = MCad.CadCurProjectionSectionCube(ref centre, ref halfX, ref halfY, ref halfZ);
            if (rc == 0) ApiErrorException("Cad.CurProjectionSectionCube");
        }

        /// <summary>
        /// Used to turn off sectioning for the active window.
        /// </summary>
        public static void CurProjectionSectionNone()
        {
            MCad.CadClearErrors();
            int rc = MCad.CadCurProjectionSectionNone();
            if (rc == 0) ApiErrorException("Cad.CurProjectionSectionNone");
        }

        /// <summary>
        /// Used to turn on section view in the active window, with the sectioning region defined by a plane.
        /// </summary>
        /// <param name='iPlane'>
        /// <c>iPlane</c> is an integer value that corresponds to one of the planes to use.
        /// Specify plane <c>iPlane</c> as one of the six member planes of a sectionable window.
        /// Setting <c>iPlane</c> to a value between -2 and -6 inclusive defines one of the largest coordinate planes (XY,XZ,YZ) parallel to the actual screen. Values of 0, and 2 to 5 produce the same result.
        /// Iplane=-2 // XY
        /// iPlane=-3 // XZ
        /// iPlane=-4 // YZ
        /// iPlane=-5 // AUTO-XY
        /// iPlane=-6 // AUTO-XZ
        /// iPlane=-7 // AUTO-YZ
        /// </param>
        /// <param name='pointInPlane'><c>pointInPlane</c> is a structure of type <see cref="Dravarel.MGDS.Cad.Vector"/>.</param>
        /// <param name='normal'><c>normal</c> is a structure of type <see cref="Dravarel.MGDS.Cad.Vector"/>.</param>
        public static void CurProjectionSectionPlane(int iPlane, Vector pointInPlane, Vector normal)
        {
            MCad.CadClearErrors();
            int rc = MCad.CadCurProjectionSectionPlane(iPlane, ref pointInPlane, ref normal);
            if (rc == 0) ApiErrorException("Cad.CurProjectionSectionPlane");
        }

        /// <summary>
        /// Sets the style to apply to closing sectioned smooth objects, and also allows cross-sectional faces of non-smooth objects to be closed.
        /// </summary>
        /// <param name='closeCutFaces'><c>closeCutFaces</c> specifies whether (<c>true</c>) or not (<c>false</c>) to close the cut faces in sectioning views.</param>
        /// <param name='cutFaceMatstyle'><c>cutFaceMatstyle</c> represents the material style used for cut faces of objects.</param>
        /// <param name='cutFaceLinestyle'><c>cutFaceLinestyle</c> represents the line style used to display section edges.</param>
        public static void CurProjectionSectionStyle(bool closeCutFaces, string cutFaceMatstyle, string cutFaceLinestyle)
        {
            MCad.CadClearErrors();
            int rc = MCad.CadCurProjectionSectionStyleW(closeCutFaces, cutFaceMatstyle, cutFaceLinestyle);
            if (rc == 0) ApiErrorException("Cad.CurProjectionSectionStyle");
        }

        /// <summary>
        /// <c>CurProjectionBlackAndWhite</c> sets/modifies the 'Black and White' flag of the current projection.
        /// </summary>
        /// <param name='enable'>
        /// <c>true</c> turns on black and white mode.
        /// <c>false</c> turns off black and white mode.
        /// </param>
        public static void CurProjectionBlackAndWhite(bool enable)
        {
            MCad.CadClearErrors();
            int rc = MCad.CadCurProjectionBlackAndWhite(enable);
            if (rc == 0) ApiErrorException("Cad.CurProjectionBlackAndWhite");
        }

        /// <summary>
        /// Sets/modifies the current projection as default.
        /// </summary>
        /// <param name='dimension'><c>dimension</c> is a value of '2' or '3'.</param>
        public static void CurProjectionDefault(int dimension)
        {
            MCad.CadClearErrors();
            int rc = MCad.CadCurProjectionDefault(dimension);
            if (rc == 0) ApiErrorException("Cad.CurProjectionDefault");
        }

        /// <summary>
        /// Sets/modifies the current projection object LOD.
        /// </summary>
        /// <param name='cpdetail'><c>cpdetail</c> is of type <see cref="Dravarel.MGDS.Detail"/>.</param>
        public static void CurProjectionDetail(Detail cpdetail)
        {
            MCad.CadClearErrors();
            int rc = MCad.CadCurProjectionDetail(cpdetail);
            if (rc == 0) ApiErrorException("Cad.CurProjectionDetail");
        }

        /// <summary>
        /// Sets or modifies the current projection expanded flag of the projection to expanded or off.
        /// </summary>
        /// <param name='expand'><c>true</c> turns on to expanded view. <c>false</c> turns off expanded view.</param>
        public static void CurProjectionExpandView(bool expand)
        {
            MCad.CadClearErrors();
            int rc = MCad.CadCurProjectionExpandView(expand);
            if (rc == 0) ApiErrorException("Cad.CurProjectionExpandView");
        }

        /// <summary>
        /// Sets/modifies the viewing extent of the current projection window. Setting a <c>window</c> extent influences the apparent shape of the window.
        /// </summary>
        /// <param name='lo'><c>lo</c> is the lower-left rear corner of the window.</param>
        /// <param name='hi'><c>hi</c> is the upper-right front corner of the window.</param>
        /// <param name='angle'>
        /// <c>angle</c> is the pointer-angle of rotation of the window. The value <c>angle</c> must be in the range [-180;180].
        /// Setting the Extent of the window influences the apparent shape of the window.
        /// </param>
        public static void CurProjectionExtent(Vector lo, Vector hi, double angle)
        {
            MCad.CadClearErrors();
            int rc = MCad.CadCurProjectionExtent(ref lo, ref hi, angle);
            if (rc == 0) ApiErrorException("Cad.CurProjectionExtent");
        }

        /// <summary>
        /// Sets the current projection from current photo.
        /// </summary>
        public static void CurProjectionFromCurPhoto()
        {
            MCad.CadClearErrors();
            int rc = MCad.CadCurProjectionFromCurPhoto();
            if (rc == 0) ApiErrorException("Cad.CurProjectionFromCurPhoto");
        }

        /// <summary>
        /// Sets/Modifies the current projection from the last set window.
        /// </summary>
        public static void CurProjectionFromSetWnd()
        {
            MCad.CadClearErrors();
            int rc = MCad.CadCurProjectionFromSetWnd();
            if (rc == 0) ApiErrorException("Cad.CurProjectionFromSetWnd");
        }

        /// <summary>
        /// Sets/Modifies the graffiti editing modes for the projection.
        /// </summary>
        /// <param name='flags'><c>flags</c> is of type <see cref="Dravarel.MGDS.ShowGraffiti"/></param>
        public static void CurProjectionGraffiti(ShowGraffiti flags)
        {
            MCad.CadClearErrors();
            int rc = MCad.CadCurProjectionGraffiti(flags);
            if (rc == 0) ApiErrorException("Cad.CurProjectionGraffiti");
        }

        /// <summary>
        /// Sets/Modifies the eye and look points of the current perspective projection. Sets the line of sight of the window (the direction of view of the current perspective projection).
        /// </summary>
        /// <param name='eye'>
        /// <c>eye</c> is a structure of type <see cref="Dravarel.MGDS.Cad.Vector"/>.
        /// <c>eye</c> sets the eye point in a perspective projection. In a perspective projection, three things define the point of view; the eye point, the look (or target) point and the perspective angle.
        /// Together these values specify an imaginary cone as used in the derivation of the projection.
        /// </param>
        /// <param name='look'><c>look</c> is a structure of type <see cref="Dravarel.MGDS.Cad.Vector"/>.</param>
        public static void CurProjectionLOS(Vector eye, Vector look)
        {
            MCad.CadClearErrors();
            int rc = MCad.CadCurProjectionLOS(ref eye, ref look);
            if (rc == 0) ApiErrorException("Cad.CurProjectionLOS");
        }

        /// <summary>
        /// Sets/Modifies the perspective angle of the current perspective projection.
        /// </summary>
        /// <param name='angle'>
        /// <c>angle</c> is the perspective angle expressed as a double float value in the range [2; 180].
        /// In a perspective projection, three things define the point of view; the eye point, the look (or target) point and the perspective angle.
        /// Together these values specify an imaginary cone as used in the derivation of the projection.
        /// </param>
        public static void CurProjectionPerspAngle(double angle)
        {
            MCad.CadClearErrors();
            int rc = MCad.CadCurProjectionPerspAngle(angle);
            if (rc == 0) ApiErrorException("Cad.CurProjectionPerspAngle");
        }

        /// <summary>
        /// Sets/Modifies the render style for the current projection.
        /// </summary>
        /// <param name='style'><c>style</c> is a value of <c>HIDE_DOTS</c>, <c>HIDE_PAINT</c>  or <c>NO_HIDE</c>.</param>
        public static void CurProjectionRenderStyle(HideMode style)
        {
            MCad.CadClearErrors();
            int rc = MCad.CadCurProjectionRenderStyle(style);
            if (rc == 0) ApiErrorException("Cad.CurProjectionRenderStyle");
        }

        /// <summary>
        /// <c>CurProjectionRotation</c> sets/modifies the rotation and roll of the current projection.
        /// </summary>
        /// <param name='rotation'><c>rotation</c> is in the range [-180;180] to represent the new pointer rotation angle in degrees.</param>
        /// <param name='roll'><c>roll</c> is the roll by which the current projections' axes are to be rotated (in degrees).</param>
        public static void CurProjectionRotation(double rotation, double roll)
        {
            MCad.CadClearErrors();
            int rc = MCad.CadCurProjectionRotation(rotation, roll);
            if (rc == 0) ApiErrorException("Cad.CurProjectionRotation");
        }

        /// <summary>
        /// Sets/Modifies the line of sight of the current projection (the direction of view of the current projection) based on the standard isometric direction types.
        /// </summary>
        /// <param name='dirn'><c>dirn</c> is one of the six <see cref="ProjDirn"/> types.</param>
        public static void CurProjectionStandardDirection(ProjDirn dirn)
        {
            MCad.CadClearErrors();
            int rc = MCad.CadCurProjectionStandardDirection(dirn);
            if (rc == 0) ApiErrorException("Cad.CurProjectionStandardDirection");
        }

        /// <summary>
        /// Sets the current projection type for the active design window to perspective or orthographic.
        /// </summary>
        /// <param name='projType'><c>projType</c> is a <see cref="Dravarel.MGDS.Proj"/> value representing the type of projection to use.</param>
        public static void CurProjectionType(Proj projType)
        {
            MCad.CadClearErrors();
            int rc = MCad.CadCurProjectionType(projType);
            if (rc == 0) ApiErrorException("Cad.CurProjectionType");
        }

        /// <summary>
        /// Sets the current projection to an xy plan view .
        /// </summary>
        public static void CurProjectionViewAxesXY()
        {
            MCad.CadClearErrors();
            int rc = MCad.CadCurProjectionViewAxesXY();
            if (rc == 0) ApiErrorException("Cad.CurProjectionViewAxesXY");
        }

        /// <summary>
        /// Sets/Modifies the extent of the current design window to contain the given bounding box.
        /// </summary>
        /// <param name='lo'><c>lo</c> is the lower-left rear corner of the window.</param>
        /// <param name='hi'><c>hi</c> is the upper-right front corner of the window.</param>
        /// <param name='limit'>
        /// <c>limit</c> is a <see cref="Dravarel.MGDS.ViewFix"/> type used to specify the axis to which the size and position
        /// of the window will be constrained when the axonometric projection is defined by the apparent direction of the line of sight of the window.
        /// </param>
        public static void CurProjectionViewBox(Vector lo, Vector hi, ViewFix limit)
        {
            MCad.CadClearErrors();
            int rc = MCad.CadCurProjectionViewBox(ref lo, ref hi, limit);
            if (rc == 0) ApiErrorException("Cad.CurProjectionViewBox");
        }

        /// <summary>
        /// Sets the current projection such that the work plane extent of the current projection fits exactly into the specified bounds.
        /// </summary>
        /// <param name='xlo'><c>xlo</c> is the lower x value.</param>
        /// <param name='ylo'><c>ylo</c> is the lower y value.</param>
        /// <param name='xhi'><c>xhi</c> is the upper x value.</param>
        /// <param name='yhi'><c>yhi</c> is the upper y value.</param>
        public static void CurProjectionZoomExtent(double xlo, double ylo, double xhi, double yhi)
        {
            MCad.CadClearErrors();
            int rc = MCad.CadCurProjectionZoomExtent(xlo, ylo, xhi, yhi);
            if (rc == 0) ApiErrorException("Cad.CurProjectionZoomExtent");
        }

        #endregion

        #region EditingExecution

        /// <summary>
        /// Cuts the selection to the clipboard.
        /// </summary>
        public static void CutSelection()
        {
            MCad.CadClearErrors();
            int rc = MCad.CadCutSelection();
            if (rc == 0) ApiErrorException("Cad.CutSelection");
        }

        /// <summary>
        /// Cuts the selection to the clipboard, but doesn't include any linked OLE items.
        /// </summary>
        public static void CutSelectionNoOLE()
        {
            MCad.CadClearErrors();
            int rc = MCad.CadCutSelectionNoOLE();
            if (rc == 0) ApiErrorException("Cad.CutSelectionNoOLE");
        }

        /// <summary>
        /// Deletes a layer given the specified <c>llink</c> <c>llink</c>.
        /// </summary>
        /// <param name='llink'>A variable specifying the unique layer-link identifier.</param>
        /// <param name='saveFlag">Controls whether prompting for file-overwrite-confirmation is output. <see cref="Dravarel.MGDS.Save"/>.</param>
        public static void DeleteLayer(int llink, Save saveFlag)
        {
            MCad.CadClearErrors();
            int rc = MCad.CadDeleteLayer(llink, saveFlag);
            if (rc == 0) ApiErrorException("Cad.DeleteLayer");
        }

        /// <summary>
        /// Links to an external database using the specified name.
        /// </summary>
        /// <param name='nameOfLink'>A name that is associated with a connection that is created. 
        /// You can select and edit this to your Preferences in MGDS, or it can also be changed  
        /// in Preferences using the PUTPREF option. The connection path can also be changed  through 
        /// Preferences. By default the name of the link is 'default, unless you update your  
        /// Preferences configurations during start-up (by adding the following set of commands to your
        /// mg.cfg file : 
        /// +db_tool -db_filename1 odbc -db_url 'DSN=; UID=; PWD=' -db_table sqlresult -db_key_column wwd_key_column
        /// You can add the following configurations: 
        /// -db_filename2
        /// -db_url2
        /// -db_table2
        /// -db_key_column2</param>
        /// <param name='connection'>An ODBC database connection string of the form 'DSN=datasoure;UID=userid;PWD=password'
        /// which will connect to the database. The demo database shipped is currently dBASE, but you may also
        /// make connection to a MS SQL Server or an Oracle Database. You may do this in 2 ways: 
        /// •along with the command itself, like in example (1), or
        /// •you can setup the database connection in Preferences (ie mg.cfg file), as described in the 
        /// -db_table section above. 
        /// (1) Connection Model One (example usage:'CadDatabaseLinkW("atrium.mdb","Exdsn=atrium")
        /// Example usage:
        /// <pre>
        /// CadDatabaseLinkW("atrium","DSN=atrium");
        /// </pre>
        /// (2) Connection Model Two (without a connection string)
        /// At the successful creation of a connection using the connection string, the  window view
        /// is given by the first_name field. The primitives (possibly textblocks) are located by
        /// their x and y fields. You must use the object link specified by the olink field as the object.
        /// Example usage: 'CadDatabaseLinkW("cginfo") only if you edited the 
        /// below lines in the mg.cfg file'
        /// </param>
        public static void DatabaseLink(string nameOfLink, string connection)
        {
            MCad.CadClearErrors();
            int rc = MCad.CadDatabaseLinkW(nameOfLink, connection);
            if (rc == 0) ApiErrorException("Cad.DatabaseLink");
        }

        /// <summary>
        /// Deletes an Alias definition.
        /// </summary>
        /// <param name='aliasType'>Specifies one of the various alias types</param>
        /// <param name='nameOfAlias'>Specifies the name of the alias to delete.</param>
        public static void DeleteAliasDefinition(AliasName aliasType, string nameOfAlias)
        {
            MCad.CadClearErrors();
            int rc = MCad.CadDeleteAliasDefinitionW(aliasType, nameOfAlias);
            if (rc == 0) ApiErrorException("Cad.DeleteAliasDefinition");
        }

        /// <summary>
        /// Deletes a database-link.
        /// </summary>
        /// <param name='nameOfLink'>The name of previously created iconnection to an external database using CadDatabaseLink.</param>
        public static void DeleteDatabaseLink(string nameOfLink)
        {
            MCad.CadClearErrors();
            int rc = MCad.CadDeleteDatabaseLinkW(nameOfLink);
            if (rc == 0) ApiErrorException("Cad.DeleteDatabaseLink");
        }

        /// <summary>
        /// Deletes an object given the layer-link and object-link.
        /// </summary>
        /// <param name='llink'>A variable specifying the unique layer-link identifier.</param>
        /// <param name='olink'>A variable specifying the unique object-link identifier.</param>
        public static void DeleteObject(int llink, int olink)
        {
            MCad.CadClearErrors();
            int rc = MCad.CadDeleteObject(llink, olink);
            if (rc == 0) ApiErrorException("Cad.DeleteObject");
        }

        /// <summary>
        /// Deletes the specified phase from the layer, or deletes all phases if no index is given.
        /// </summary>
        /// <param name='phaseNum'>An index specifying the phase to be deleted, passing '0', will delete all phases in the layer.</param>
        /// <param name='saveFlag">Controls whether <see cref="Dravarel.MGDS.Save"/>.</param>
        public static void DeletePhase(int phaseNum, Save saveFlag)
        {
            MCad.CadClearErrors();
            int rc = MCad.CadDeletePhase(phaseNum, saveFlag);
            if (rc == 0) ApiErrorException("Cad.DeletePhase");
        }

        /// <summary>
        /// Deletes a primitive using the specified layer-link, object-link and primitve-link.
        /// </summary>
        /// <param name='llink'>A variable specifying the unique layer-link identifier.</param>
        /// <param name='olink'>A variable specifying the unique object-link identifier.</param>
        /// <param name='plink'>A variable specifying the unique primitive-link identifier.</param>
        public static void DeletePrimitive(int llink, int olink, int plink)
        {
            MCad.CadClearErrors();
            int rc = MCad.CadDeletePrimitive(llink, olink, plink);
            if (rc == 0) ApiErrorException("Cad.DeletePrimitive");
        }

        /// <summary>
        /// <c>DeleteSelection</c> deletes the currently selected object from a MicroGDS design.
        /// It has no effect if any MicroGDS work session has not been loaded or if not item has been selected to delete.
        /// </summary>
        public static void DeleteSelection()
        {
            MCad.CadClearErrors();
            int rc = MCad.CadDeleteSelection();
            if (rc == 0) ApiErrorException("Cad.DeleteSelection");
        }

        /// <summary>
        /// Deletes a style of specified <c>styleType</c>.
        /// </summary>
        /// <param name='styleType'>Represents the style type of <see cref="Dravarel.MGDS.Style"/>>.</param>
        /// <param name='sName'>Represents the style of the object.</param>
        public static void DeleteStyle(Style styleType, string sName)
        {
            MCad.CadClearErrors();
            int rc = MCad.CadDeleteStyleW(styleType, sName);
            if (rc == 0) ApiErrorException("Cad.DeleteStyle");
        }

        /// <summary>
        /// Delete a setwindow.
        /// </summary>
        /// <param name='windowName'>Represents the name of the setwindow to delete.</param>
        public static void DeleteWndName(string windowName)
        {
            MCad.CadClearErrors();
            int rc = MCad.CadDeleteWndNameW(windowName);
            if (rc == 0) ApiErrorException("Cad.DeleteWndName");
        }

        /// <summary>
        /// <c>DeselectAll</c> deselects any previous object selection.
        /// It has no effect if no MicroGDS work session has been loaded or if nothing has been selected. Note that this action is accomplished through the user interface,
        /// but not through Microstation even if a MicroGDS work session is active.
        /// </summary>
        public static void DeselectAll()
        {
            MCad.CadClearErrors();
            int rc = MCad.CadDeselectAll();
            if (rc == 0) ApiErrorException("Cad.DeselectAll");
        }

        /// <summary>
        /// Disassociates a layer from the master design.
        /// </summary>
        /// <param name='llink'>A variable representing the layer-link.</param>
        /// <param name='saveFlag'><c>true</c> - prompting for file-overwrite-confirmation is output.</param>
        public static void DisownLayer(int llink, Save saveFlag)
        {
            MCad.CadClearErrors();
            int rc = MCad.CadDisownLayer(llink, saveFlag);
            if (rc == 0) ApiErrorException("Cad.DisownLayer");
        }

        /// <summary>
        /// Disowns all the layers connected to the current setwindow.
        /// </summary>
        /// <param name='saveFlag'>true - Prompts for confirmation when overwiting existing files and non-server write permissions.</param>
        public static void DisownSetWndLayers(Save saveFlag)
        {
            MCad.CadClearErrors();
            int rc = MCad.CadDisownSetWndLayers(saveFlag);
            if (rc == 0) ApiErrorException("Cad.DisownSetWndLayers");
        }

        #endregion

        #region Documents
        /// <summary>
        /// Activates the design and makes it the current document.
        /// </summary>
        /// <param name='docName'>Represents the name of the current document.</param>
        public static void DocActivate(out string docName)
        {
            // This is the grow-and-retry pattern that every string getter here uses. The method
            // calls into the native side, and if the result may have been cut short it doubles the
            // buffer and calls again. Names and paths start at WIN_MAX_PATH characters.
            StringBuilder sbDocName = new StringBuilder(WIN_MAX_PATH);
            int rc;
            bool lReturn;
            do
            {
                // Assume this pass is the last one. The size check below clears the flag when
                // another pass is needed.
                lReturn = true;
                // The error state is cleared on every pass, because each retry is a fresh native
                // call with its own errors.
                MCad.CadClearErrors();
                // A retry repeats the whole native call, so the activation is requested again on
                // each pass, not only the name re-read.
                rc = MCad.CadDocActivateWF(sbDocName, sbDocName.Capacity);
                if (rc == 0) ApiErrorException("Cad.DocActivate");
                // One of the Capacity characters holds the terminating null, so a result of
                // Capacity - 1 characters or more may have been truncated. A name that fits
                // exactly is retried as well, since the two cases look the same from here.
                if (sbDocName.Length >= sbDocName.Capacity - 1)
                {
                    // Raising Capacity keeps the builder's current text, and the next call
                    // overwrites it. Capacities run 1x, 2x, 4x the start size until a result ends
                    // short of the last usable slot.
                    sbDocName.Capacity = sbDocName.Capacity * 2;
                    lReturn = false;
                }
            } while (!lReturn);
            docName = sbDocName.ToString();
        }

        /// <summary>
        /// Activates a doc and makes it current document.
        /// </summary>
        public static void DocActivatePrj()
        {
            // This is a plain single call with no output, so none of the retry logic applies.
            MCad.CadClearErrors();
            int rc = MCad.CadDocActivatePrj();
            if (rc == 0) ApiErrorException("Cad.DocActivatePrj");
        }

        /// <summary>
        /// Closes a document.
        /// </summary>
        /// <param name='drgSave'>
        /// MiroGDS asks for document save-confirmation. If <c>false</c> user can choose <c>Yes</c> or <c>No</c> to whether to save or not.
        /// If <c>true</c> the method saves the document automatically.
        /// </param>
        public static DialogResult DocClose(Save drgSave)
        {
            // The save behaviour is carried by drgSave. Only the return code decides between an
            // exception and a DialogResult.
            MCad.CadClearErrors();
            int rc = MCad.CadDocClose(drgSave);
            if (rc == 0) ApiErrorException("Cad.DocClose");
            // Only nonzero codes reach FN.DialogResult, which turns the native code into the
            // DialogResult returned to the caller.
            return FN.DialogResult(rc, "Cad.DocClose");
        }

        /// <summary>
        /// Finds a document and makes it the current document.
        /// </summary>
        /// <param name='byName'><c>true</c> den sökningen på sträng som ska vara ett dokumentnamn,
        /// <c>false</c> sökningen på strängen för id:t.</param>
        /// <param name='docNameOrID'>Represents document name.</param>
        public static void DocFind(bool byName, string docNameOrID)
        {
            MCad.CadClearErrors();
            int rc = MCad.CadDocFindW(byName, docNameOrID);
            if (rc == 0) ApiErrorException("Cad.DocFind");
        }

        /// <summary>
        /// Returns the name of the first document in the list of open documents. NameOfDocument is the ID field (which can be 0)
        /// </summary>
        /// <param name='docID'>Represents document ID field.</param>
        /// <returns>ID of the first document in the list of open documents.</returns>
        public static bool DocFirst(out string docID)
        {
            // This uses the same retry pattern as DocActivate, sized for a path because the first
            // entry's text is read back here.
            StringBuilder sbDocID = new StringBuilder(WIN_MAX_PATH);
            int rc;
            bool lReturn;
            do
            {
                lReturn = true;
                MCad.CadClearErrors();
                rc = MCad.CadDocFirstWF(sbDocID, sbDocID.Capacity);
                // A zero result while the RequiresDocument error is recorded means there is no
                // open document to list. That case is not thrown and reaches the caller as false.
                // Any other zero result goes to ApiErrorExceptionIfAny.
                if (rc == 0 && MCad.CadErrorOccurred(AppErrorType.MGDS, AppError.RequiresDocument) == 0)
                {
                    ApiErrorExceptionIfAny("Cad.DocFirst");
                }
                // The size check runs even after a zero result. An empty buffer passes it, so a
                // false return needs only one pass.
                if (sbDocID.Length >= sbDocID.Capacity - 1)
                {
                    sbDocID.Capacity = sbDocID.Capacity * 2;
                    lReturn = false;
                }
            } while (!lReturn);
            docID = sbDocID.ToString();
            // The method returns true only when the native call gave a nonzero code, meaning a
            // first entry was produced.
            return rc != 0;
        }

        /// <summary>
        /// Gets the id of the current document.
        /// </summary>
        /// <param name='docID'>Represents document ID field.</param>
        public static void DocGetCurID(out string docID)
        {
            // IDs start from a 128-character buffer rather than a path-sized one. An ID of 127
            // characters or more causes a second pass at 256, then 512, and so on.
            StringBuilder sbDocID = new StringBuilder(128);
            int rc;
            bool lReturn;
            do
            {
                lReturn = true;
                MCad.CadClearErrors();
                rc = MCad.CadDocGetCurIDWF(sbDocID, sbDocID.Capacity);
                if (rc == 0) ApiErrorException("Cad.DocGetCurID");
                if (sbDocID.Length >= sbDocID.Capacity - 1)
                {
                    sbDocID.Capacity = sbDocID.Capacity * 2;
                    lReturn = false;
                }
            } while (!lReturn);
            docID = sbDocID.ToString();
        }

        /// <summary>
        /// Gets the full path name of the current document.
        /// </summary>
        /// <param name='docName'>Represents document name.</param>
        public static void DocGetCurName(out string docName)
        {
            // This follows the same pattern as DocActivate. The full path name starts at
            // WIN_MAX_PATH characters.
            StringBuilder sbDocName = new StringBuilder(WIN_MAX_PATH);
            int rc;
            bool lReturn;
            do
            {
                lReturn = true;
                MCad.CadClearErrors();
                rc = MCad.CadDocGetCurNameWF(sbDocName, sbDocName.Capacity);
                if (rc == 0) ApiErrorException("Cad.DocGetCurName");
                if (sbDocName.Length >= sbDocName.Capacity - 1)
                {
                    sbDocName.Capacity = sbDocName.Capacity * 2;
                    lReturn = false;
                }
            } while (!lReturn);
            docName = sbDocName.ToString();
        }

        /// <summary>
        /// Gets the id of the document.
        /// </summary>
        /// <param name='docID'>Represents document ID field.</param>
        public static void DocGetID(out string docID)
        {
            // This follows the same pattern and starting size as DocGetCurID.
            StringBuilder sbDocID = new StringBuilder(128);
            int rc;
            bool lReturn;
            do
            {
                lReturn = true;
                MCad.CadClearErrors();
                rc = MCad.CadDocGetIDWF(sbDocID, sbDocID.Capacity);
                if (rc == 0) ApiErrorException("Cad.DocGetID");
                if (sbDocID.Length >= sbDocID.Capacity - 1)
                {
                    sbDocID.Capacity = sbDocID.Capacity * 2;
                    lReturn = false;
                }
            } while (!lReturn);
            docID = sbDocID.ToString();
        }

        /// <summary>
        /// Gets the full path name of the document which is returned in parameter <c>docName</c>.
        /// </summary>
        /// <param name='docName'>Represents document name.</param>
        public static void DocGetName(out string docName)
        {
            // This follows the same pattern and starting size as DocGetCurName.
            StringBuilder sbDocName = new StringBuilder(WIN_MAX_PATH);
            int rc;
            bool lReturn;
            do
            {
                lReturn = true;
                MCad.CadClearErrors();
                rc = MCad.CadDocGetNameWF(sbDocName, sbDocName.Capacity);
                if (rc == 0) ApiErrorException("Cad.DocGetName");
                if (sbDocName.Length >= sbDocName.Capacity - 1)
                {
                    sbDocName.Capacity = sbDocName.Capacity * 2;
                    lReturn = false;
                }
            } while (!lReturn);
            docName = sbDocName.ToString();
        }

        /// <summary>
        /// Gets the current document view type.
        /// </summary>
        /// <returns><c>Dravarel.MGDS.DocViewType</c> View type of the current document.</returns>
        public static DocViewType DocGetViewType()
        {
            MCad.CadClearErrors();
            // The native result is tested for zero as failure before it becomes a DocViewType. As a
            // result, a DocViewType member whose value is 0 is never returned from here.
            int rc = MCad.CadDocGetViewType();
            if (rc == 0) ApiErrorException("Cad.DocGetViewType");
            return (DocViewType)rc;
        }

        /// <summary>
        /// Gets next document in the list of open documents.
        /// </summary>
        /// <param name='docID'>Represents document name.</param>
        /// <returns>The ID of the next document in the list of open documents. NameOfDocument is the ID field (which can be 0).</returns>
        public static bool DocNext(out string docID)
        {
            StringBuilder sbDocID = new StringBuilder(WIN_MAX_PATH);
            int rc;
            bool lReturn;
            do
            {
                lReturn = true;
                MCad.CadClearErrors();
                // Each pass repeats the native call. A retry for a longer ID therefore asks for
                // the next entry again rather than re-reading the same one.
                rc = MCad.CadDocNextWF(sbDocID, sbDocID.Capacity);
                // Zero is not thrown by itself. Only a recorded error is raised; otherwise false
                // goes back to the caller, which is how a DocFirst/DocNext loop stops.
                if (rc == 0) ApiErrorExceptionIfAny("Cad.DocNext");
                if (sbDocID.Length >= sbDocID.Capacity - 1)
                {
                    sbDocID.Capacity = sbDocID.Capacity * 2;
                    lReturn = false;
                }
            } while (!lReturn);
            docID = sbDocID.ToString();
            return rc != 0;
        }

        /// <summary>
        /// Adds missing member planes and removes redundant ones from sectionable setwindows.
        /// </summary>
        public static void DocResynch()
        {
            MCad.CadClearErrors();
            int rc = MCad.CadDocResynch();
            if (rc == 0) ApiErrorException("Cad.DocResynch");
        }

        /// <summary>
        /// <c>DocSave</c> saves all the changes made to the current document without closing it.
        /// </summary>
        public static DialogResult DocSave()
        {
            MCad.CadClearErrors();
            // The document stays open. A nonzero code is mapped to a DialogResult below.
            int rc = MCad.CadDocSave();
            if (rc == 0) ApiErrorException("Cad.DocSave");
            // As in DocClose, only nonzero codes reach FN.DialogResult.
            return FN.DialogResult(rc, "Cad.DocSave");
        }

        /// <summary>
        /// Gets the first of open views in the current document.
        /// </summary>
        /// <param name='viewID'>The ID of the first window in the list of open design windows.</param>
        /// <returns>Is the item inside the collection.</returns>
        public static bool DocViewFirst(out int viewID)
        {
            // Cleared first so that a zero result below can be told apart from a stale error left
            // by an earlier call.
            MCad.CadClearErrors();   
            int rc = MCad.CadDocViewFirst(out viewID);
            // Zero comes back as false unless an error was recorded. viewID holds whatever the
            // native call wrote to it.
            if (rc == 0) ApiErrorExceptionIfAny("Cad.DocViewFirst");
            return rc != 0;
        }

        /// <summary>
        /// Gets the next view in the collection inside the current document.
        /// </summary>
        /// <param name='viewID'>The ID of the next window in the list of open design windows.</param>
        /// <returns>Is the item inside the collection.</returns>
        public static bool DocViewNext(out int viewID)
        {
            MCad.CadClearErrors();  
            int rc = MCad.CadDocViewNext(out viewID);
            // As with DocViewFirst, the caller sees false at the end of the list and an exception
            // only when an error was recorded.
            if (rc == 0) ApiErrorExceptionIfAny("Cad.DocViewNext");
            return rc != 0;
        }

        #endregion

        #region Drawing

        /// <summary>
        /// <c> DragSelection</c> sets the given bounding box as the displayed work-space of the specified window in real world units.
        /// </summary>
        /// <param name='toPos'>Upon exit is a structure of type <see cref="Dravarel.MGDS.Cad.Vector"/>.</param>
        /// <param name='snap'>Represents a value of type <see cref="Dravarel.MGDS.Snap"/>. </param>
        /// <param name='prompt'>
        /// Represents the dynamic prompt output while dragging.
        /// If <c>null</c> is given the default drag prompting is used. If an empty string <c>""</c> is given no prompting is output.
        /// </param>
        /// <param name='snapType'>Represents the <see cref="Dravarel.MGDS.Snap"/> type to drag the selected objects using.</param>
        /// <param name='fromPt'>Represents the start point for the drag.</param>
        /// <param name='useSelection'>Represents the drag using selection set.</param>
        /// <param name='useFence'>Represents the use fences <see cref="Dravarel.MGDS.DragFence"/>.</param>
        /// <param name='dragOptions'>The object properties to be displayed during the dynamic prompting.</param>
        /// <returns>Returns the snapping aspect of toPos, which is a value of type <see cref="Dravarel.MGDS.Snapped"/>.</returns>
        public static Snapped DragSelection(out Vector toPos, ref string snap, string prompt, Snap snapType, Vector fromPt, bool useSelection, DragFence useFence, string dragOptions)
        {
            // The builder starts with the caller's snap text, so that text goes to the native call
            // as input as well as receiving the result. A null snap starts it empty. A snap longer
            // than TINY_BUFSIZE raises the starting capacity to fit it.
            StringBuilder sbSnap = new StringBuilder(snap, TINY_BUFSIZE);
            int rc;
            bool lReturn;
            do
            {
                lReturn = true;
                MCad.CadClearErrors();
                // Each retry repeats the whole drag, not only the read of snap. toPos is
                // overwritten on every pass, and the last pass's value is the one returned.
                rc = MCad.CadDragSelectionWF(out toPos, sbSnap, sbSnap.Capacity, prompt, snapType, ref fromPt, useSelection, useFence, dragOptions);
                if (rc == 0) ApiErrorException("Cad.DragSelection");
                // The check uses the same Capacity - 1 rule as the other getters. On a retry the
                // grown builder still holds the previous pass's result, and that text is sent back
                // in as input.
                if (sbSnap.Length >= sbSnap.Capacity - 1)
                {
                    sbSnap.Capacity = sbSnap.Capacity * 2;
                    lReturn = false;
                }
            } while (!lReturn);
            snap = sbSnap.ToString();
            // The nonzero return code itself is the snapping aspect. Zero never gets here because
            // it is thrown above.
            return (Snapped)rc;
        }

        /// <summary>
        /// Updates the current view of the current document to fit the actual visible work-space extent of the document into the currently open work sessions.
        /// </summary>
        public static void DrawExtent()
        {
            MCad.CadClearErrors();
            int rc = MCad.CadDrawExtent();
            if (rc == 0) ApiErrorException("Cad.DrawExtent");
        }

        /// <summary>
        /// Updates the current view of the document to fit the previous visisble extent of the document into all open design windows.
        /// </summary>
        public static void DrawLastView()
        {
            MCad.CadClearErrors();
            int rc = MCad.CadDrawLastView();
            if (rc == 0) ApiErrorException("Cad.DrawLastView");
        }

        /// <summary>
        /// Outputs a message to the MicroGDS message line. This message will then be scrolled off the top of the message line and remain in the output history logfile.
        /// </summary>
        /// <param name='echoStr'>The message string to output.</param>
        public static void Echo(string echoStr)
        {
            MCad.CadClearErrors();
            int rc = MCad.CadEchoW(echoStr);
            if (rc == 0) ApiErrorException("Cad.Echo");
        }

        /// <summary>
        /// Draw an ellipse given its center, its major axis, and its minor axis.
        /// </summary>
        /// <param name='centre'>Upper-left rear corner of the window, where values must be in accordance with working units, not global.</param>
        /// <param name='majorAxis'>Upper-right front corner of the window, , where values must be in accordance with working units, not global.</param>
        /// <param name='minorAxis'>Is a CAD minor axis structure. The components xo,yo,zo, of the origin form the ellipse's center, and its components xx,xy,xz,yx,yy,yz, represent the major axes
        /// which correspond to the diameters of the ellipse. The z values in this structure are currently unused.</param>
        public static void Ellipse(Vector centre, Vector majorAxis, Vector minorAxis)
        {
            MCad.CadClearErrors();
            int rc = MCad.CadEllipse(ref centre, ref majorAxis, ref minorAxis);
            if (rc == 0) ApiErrorException("Cad.Ellipse");
        }

        /// <summary>
        /// This method enables a menu button that already exists on the Title menu.
        /// </summary>
        /// <param name='menuName'>Specifies a valid Title menu text.</param>
        /// <param name='enable'>Represents that the menu exist.</param>
        public static void EnableMenuCommand(string menuName, bool enable)
        {
            MCad.CadClearErrors();
            int rc = MCad.CadEnableMenuCommandW(menuName, enable);
            if (rc == 0) ApiErrorException("Cad.EnableMenuCommand");
        }

        /// <summary>
        /// Will shut down the current design work session and exit Title and MicroGDS.
        /// 
        /// Will work in an MicroGDS session (the drgsave only applies to MicroGDS design work sessions).
        /// </summary>
        /// <param name='drgSave'>
        /// Controls whether or not a requirement exists to save/discard any currently open MicroGDS files on exit.
        /// Behaves like a switch and will either save or discard the original file.
        /// These are members of the enum type <see cref="Dravarel.MGDS.Save"/>.
        /// </param>
        /// <param name='prefSave'>
        /// Controls whether or not a requirement exists to save/discard any preference changes made during the current session to the preference file on exit.
        /// These are members of the enum type <see cref="Dravarel.MGDS.Save"/>.</param>
        public static void Exit(Save drgSave, Save prefSave)
        {
            MCad.CadClearErrors();
            int rc = MCad.CadExit(drgSave, prefSave);
            if (rc == 0) ApiErrorException("Cad.Exit");
        }

        /// <summary>
        /// Zooms, expands or contracts the current design window depending on the parameters given.
        /// </summary>
        public static void ExpandView()
        {
            MCad.CadClearErrors();
            int rc = MCad.CadExpandView();
            if (rc == 0) ApiErrorException("Cad.ExpandView");
        }

        /// <summary>
        /// Calls the function CadExpandViewIsActive which will return the state of the Expand View tool and you can check the state against the constant EXP_MODE_ON.
        /// </summary>
        public static bool ExpandViewIsActive()
        {
            MCad.CadClearErrors();
            int rc = MCad.CadExpandViewIsActive();
            // This call reports failure as -1, not 0, because 0 is a valid answer here and becomes
            // false.
            if (rc == -1) ApiErrorException("Cad.ExpandViewIsActive");
            // Any result other than 0 and -1 is returned as true, not only one particular "on"
            // value.
            return rc != 0;
        }

        /// <summary>
        /// Allows you to export the current document view as a Windows Metafile.
        /// </summary>
        /// <param name='fileName'>The target file name, excluding the file extension.</param>
        /// <param name='formatOptions">To export files to use a string of the form 'wmff='DN'. 
        /// See the API manual for a description of the options and format strings.</param>
        public static void ExportView(string fileName, string formatOptions)
        {
            MCad.CadClearErrors();
            int rc = MCad.CadExportViewW(fileName, formatOptions);
            if (rc == 0) ApiErrorException("Cad.ExportView");
        }

        /// <summary>
        /// Allows you to export the current design in a number of available formats.
        /// </summary>
        /// <param name='fileName'>The target file name.</param>
        /// <param name='formatOptions'>
        /// Specifies the target file format type and various options that apply to the chosen format.
        /// Each format implies a three character option.
        /// <list type="table">
        /// <listheader>
        /// <term>Option</term>
        /// <description>Format Name</description>
        /// </listheader>
        /// <item>
        /// <term>DXF</term>
        /// <description>AutoCAD Drawing Exchange Files</description>
        /// </item>
        /// <item>
        /// <term>VRM</term>
        /// <description>Virtual Reality Modeling Language Files</description>
        /// </item>
        /// <item>
        /// <term>SET</term>
        /// <description>Set Windows Files</description>
        /// </item>
        /// <item>
        /// <term>WMF</term>
        /// <description>Microsoft Windows Metafile Files</description>
        /// </item>
        /// <item>
        /// <term>EDIF</term>
        /// <description>Electronic Design Interchange Format Files</description>
        /// </item>
        /// <item>
        /// <term>IGES</term>
        /// <description>Initial Graphics Exchange Standard Files</description>
        /// </item>
        /// </list>
        /// 
        /// Each string is separated by a '=', i.e.: <c>formatOptions</c> := 'out:'<format_name>'='<option_string>'='<format_name>'='<option_string>
        /// 
        /// For example: <c>formatOptions</c> := 'dxf=dn,ext=30,fh=2,cs=g3'+'='+'wmf=aep=true,bl=false,tp=true,sd=0,hi=true,oh=5,threeD=true,showBackFacing=false,twoD=.6,twoT=.5,oe=0.01,tt=2101,fs=true,hs=true,rp=5,ds=0'
        /// 
        /// When <c>EDIF</c>, <c>IGES</c> or <c>WMF</c> are used as format strings <c>NULL</c> should be used as the target file name.
        /// The exported file will be named to match the name of the design file, but with its extension replaced by the correct format type.
        /// For <c>SET</c>, the set window view name should be passed.
        /// When one these are specified in the settings string this bypasses the use of the <c>fileName</c> in the function call.
        /// 
        /// If the <c>dnf</c> options takes effect, a default <c>DN.HDR</c> is used. It is used in conjunction with<c>.HDR</c> files.
        /// 
        /// Not all options will work with all supported formats.
        /// To find out more about these options see in the MGDS Technical Guides, the sections that relates to the following exports types or API commands:
        /// <list type="table">
        /// <listheader>
        /// <term>Option</term>
        /// <description>API Command</description>
        /// </listheader>
        /// <item>
        /// <term>EDIF</term>
        /// <description>The EDIF Viewer</description>
        /// </item>
        /// <item>
        /// <term>IGES</term>
        /// <description>The MicroGDS Command-Line Utility iges</description>
        /// </item>
        /// <item>
        /// <term>DNF</term>
        /// <description>The DNF Standard</description>
        /// </item>
        /// <item>
        /// <term>DXF</term>
        /// <description>DXF Export</description>
        /// </item>
        /// <item>
        /// <term>VRML</term>
        /// <description>VRML Export</description>
        /// </item>
        /// <item>
        /// <term>WMF</term>
        /// <description>Windows Metafile Export</description>
        /// </item>
        /// <item>
        /// <term>SET</term>
        /// <description>SetWindow Export</description>
        /// </item>
        /// </list>
        /// </param>
        /// <returns>The text returned by the export.</returns>
        public static string Export(string fileName, string formatOptions)
        {
            MCad.CadClearErrors();
            // The export text is read from a single LONG_BUFSIZE buffer after one call.
            StringBuilder sb = new StringBuilder(LONG_BUFSIZE);
            int rc = CadExportWF(fileName, formatOptions, sb, sb.Capacity);
            if (rc == 0) ApiErrorException("Cad.Export");
            return sb.ToString();
        }

        #endregion

        #region External objects

        /// <summary>
        /// Copies an object of an external design file.
        /// </summary>
        /// <param name='filename'>The name of the external design file.</param>
        /// <param name='llink'>The layer-link of the object.</param>
        /// <param name='olink'>The object-link of the object.</param>
        public static void ExtCopyObject(string filename, int llink, int olink)
        {
            MCad.CadClearErrors();
            int rc = MCad.CadExtCopyObjectW(filename, llink, olink);
            if (rc == 0) ApiErrorException("Cad.ExtCopyObject");
        }

        /// <summary>
        /// Instances an object of an external design file.
        /// </summary>
        /// <param name='filename'>The name of the external design file.</param>
        /// <param name='lname'>The name of the layer.</param>
        /// <param name='llink'>The layer-link of the object.</param>
        /// <param name='oname'>The name of the object.</param>
        /// <param name='olink'>The object-link of the object.</param>
        public static void ExtInstanceObject(string filename, string lname, int llink, string oname, int olink)
        {
            MCad.CadClearErrors();
            int rc = MCad.CadExtInstanceObjectW(filename, lname, llink, oname, olink);
            if (rc == 0) ApiErrorException("Cad.ExtInstanceObject");
        }

        /// <summary>
        /// Extrudes the selection from one position to another.
        /// </summary>
        /// <param name='fromPos'>The start position of the extrusion.</param>
        /// <param name='toPos'>The end position of the extrusion.</param>
        public static void ExtrudeSel(Vector fromPos, Vector toPos)
        {
            MCad.CadClearErrors();
            int rc = MCad.CadExtrudeSel(ref fromPos, ref toPos);
            if (rc == 0) ApiErrorException("Cad.ExtrudeSel");
        }

        /// <summary>
        /// Extrudes the selection by a vector, scaling it about a position.
        /// </summary>
        /// <param name='extruVec'>The extrusion vector.</param>
        /// <param name='scalePos'>The position to scale about.</param>
        /// <param name='scaleVal'>The scale factor.</param>
        /// <param name='copy'>Whether to extrude a copy of the selection.</param>
        public static void ExtrudeSelBy(Vector extruVec, Vector scalePos, double scaleVal, bool copy)
        {
            MCad.CadClearErrors();
            int rc = MCad.CadExtrudeSelBy(ref extruVec, ref scalePos, scaleVal, copy);
            if (rc == 0) ApiErrorException("Cad.ExtrudeSelBy");
        }

        /// <summary>
        /// Extrudes the selection along a vector up to a plane.
        /// </summary>
        /// <param name='alongVec'>The direction of the extrusion.</param>
        /// <param name='planePos'>A point in the plane.</param>
        /// <param name='planeNormal'>The normal of the plane.</param>
        /// <param name='copy'>Whether to extrude a copy of the selection.</param>
        public static void ExtrudeSelToPlane(Vector alongVec, Vector planePos, Vector planeNormal, bool copy)
        {
            MCad.CadClearErrors();
            int rc = MCad.CadExtrudeSelToPlane(ref alongVec, ref planePos, ref planeNormal, copy);
            if (rc == 0) ApiErrorException("Cad.ExtrudeSelToPlane");
        }

        /// <summary>
        /// Splats an instance of an external design file.
        /// </summary>
        /// <param name='filename'>The name of the external design file.</param>
        /// <param name='lname'>The name of the layer.</param>
        /// <param name='llink'>The layer-link of the object.</param>
        /// <param name='oname'>The name of the object.</param>
        /// <param name='olink'>The object-link of the object.</param>
        public static void ExtSplatInstance(string filename, string lname, int llink, string oname, int olink)
        {
            MCad.CadClearErrors();
            int rc = MCad.CadExtSplatInstanceW(filename, lname, llink, oname, olink);
            if (rc == 0) ApiErrorException("Cad.ExtSplatInstance");
        }

        /// <summary>
        /// Splats an object of an external design file.
        /// </summary>
        /// <param name='filename'>The name of the external design file.</param>
        /// <param name='llink'>The layer-link of the object.</param>
        /// <param name='olink'>The object-link of the object.</param>
        public static void ExtSplatObject(string filename, int llink, int olink)
        {
            MCad.CadClearErrors();
            int rc = MCad.CadExtSplatObjectW(filename, llink, olink);
            if (rc == 0) ApiErrorException("Cad.ExtSplatObject");
        }

        /// <summary>
        /// Places a transformed instance of an external design file.
        /// </summary>
        /// <param name='filename'>The name of the external design file.</param>
        /// <param name='lname'>The name of the layer.</param>
        /// <param name='llink'>The layer-link of the object.</param>
        /// <param name='oname'>The name of the object.</param>
        /// <param name='olink'>The object-link of the object.</param>
        /// <param name='axes'>The transformation axes.</param>
        public static void ExtTransformInstance(string filename, string lname, int llink, string oname, int olink, ref Axes axes)
        {
            MCad.CadClearErrors();
            // Here axes arrives by ref from the caller, so the native call works on the caller's
            // own variable. Whatever it leaves there is visible to the caller after return.
            int rc = MCad.CadExtTransformInstanceW(filename, lname, llink, oname, olink, ref axes);
            if (rc == 0) ApiErrorException("Cad.ExtTransformInstance");
        }

        /// <summary>
        /// Places a transformed object of an external design file.
        /// </summary>
        /// <param name='filename'>The name of the external design file.</param>
        /// <param name='llink'>The layer-link of the object.</param>
        /// <param name='olink'>The object-link of the object.</param>
        /// <param name='axes'>The transformation axes.</param>
        public static void ExtTransformObject(string filename, int llink, int olink, ref Axes axes)
        {
            MCad.CadClearErrors();
            // As in ExtTransformInstance, axes is the caller's variable passed straight through.
            int rc = MCad.CadExtTransformObjectW(filename, llink, olink, ref axes);
            if (rc == 0) ApiErrorException("Cad.ExtTransformObject");
        }

        #endregion

        #region Faces and clumps

        /// <summary>
        /// Moves to the next loop of the current face.
        /// </summary>
        /// <returns>Whether there was a next loop.</returns>
        public static bool FaceNextLoop()
        {
            MCad.CadClearErrors();
            int rc = MCad.CadFaceNextLoop();
            // Zero is returned as false unless an error was recorded, which lets a loop over the
            // loops of a face stop cleanly. FaceScanLoop starts the walk and this call advances
            // it.
            if (rc == 0) ApiErrorExceptionIfAny("Cad.FaceNextLoop");
            return rc != 0;
        }

        /// <summary>
        /// Starts scanning the loops of the current face.
        /// </summary>
        /// <returns>Whether there was a loop.</returns>
        public static bool FaceScanLoop()
        {
            MCad.CadClearErrors();
            int rc = MCad.CadFaceScanLoop();
            // Same zero handling as FaceNextLoop. A face reported with no loop gives false here
            // without an exception.
            if (rc == 0) ApiErrorExceptionIfAny("Cad.FaceScanLoop");
            return rc != 0;
        }

        /// <summary>
        /// Fragments the selection.
        /// </summary>
        public static void FragmentSel()
        {
            MCad.CadClearErrors();
            int rc = MCad.CadFragmentSel();
            if (rc == 0) ApiErrorException("Cad.FragmentSel");
        }

        /// <summary>
        /// Gets a position from the user.
        /// </summary>
        /// <param name='argPos'>Upon exit the position given.</param>
        /// <param name='snap'>The snap used.</param>
        /// <param name='prompt'>The prompt to show.</param>
        /// <param name='snapType'>The <see cref="Dravarel.MGDS.Snap"/> type to use.</param>
        /// <returns>The snapping aspect of the position.</returns>
        public static Snapped GetArg(out Vector argPos, ref string snap, string prompt, Snap snapType = Snap.GNone)
        {
            // As in DragSelection, snap seeds the buffer and the result replaces it. A retry
            // repeats the native call, so the position is requested again on that pass.
            StringBuilder sbSnap = new StringBuilder(snap, TINY_BUFSIZE);
            int rc;
            bool lReturn;
            do
            {
                lReturn = true;
                MCad.CadClearErrors();
                rc = MCad.CadGetArgWF(out argPos, sbSnap, sbSnap.Capacity, prompt, snapType);
                if (rc == 0) ApiErrorException("Cad.GetArg");
                if (sbSnap.Length >= sbSnap.Capacity - 1)
                {
                    sbSnap.Capacity = sbSnap.Capacity * 2;
                    lReturn = false;
                }
            } while (!lReturn);
            snap = sbSnap.ToString();
            // The nonzero code is the snapping aspect of argPos, and zero has already been thrown.
            return (Snapped)rc;
        }

        /// <summary>
        /// Gets an alias definition.
        /// </summary>
        /// <param name='aliasType'>Specifies one of the various alias types.</param>
        /// <param name='nameOfAlias'>The name of the alias.</param>
        /// <param name='path'>Upon exit the path of the alias.</param>
        /// <param name='expandable'>Upon exit whether the alias is expandable.</param>
        public static void GetAliasDefinition(AliasName aliasType, string nameOfAlias, out string path, out bool expandable)
        {
            // Alias paths start at 1024 characters. A path of 1023 characters or more causes a
            // second pass at 2048.
            StringBuilder sbPath = new StringBuilder(1024);
            int rc;
            bool lReturn;
            do
            {
                lReturn = true;
                MCad.CadClearErrors();
                // expandable is rewritten on every pass, and the value from the last pass is the
                // one the caller receives.
                rc = MCad.CadGetAliasDefinitionWF(aliasType, nameOfAlias, sbPath, sbPath.Capacity, out expandable);
                if (rc == 0) ApiErrorException("Cad.GetAliasDefinition");
                if (sbPath.Length >= sbPath.Capacity - 1)
                {
                    sbPath.Capacity = sbPath.Capacity * 2;
                    lReturn = false;
                }
            } while (!lReturn);
            path = sbPath.ToString();
        }

        /// <summary>
        /// Gets a position from the user while dragging the given primitives.
        /// </summary>
        /// <param name='argPos'>Upon exit the position given.</param>
        /// <param name='snap'>Upon exit the snap used.</param>
        /// <param name='allowSnaps'>The snaps allowed.</param>
        /// <param name='prompt'>The prompt to show.</param>
        /// <param name='snapType'>The <see cref="Dravarel.MGDS.Snap"/> type to use.</param>
        /// <param name='options'>The drag options.</param>
        /// <param name='sourceAxes'>The source axes.</param>
        /// <param name='destAxes'>The destination axes.</param>
        /// <param name='nItems'>The number of items in <c>itemArray</c> to use.</param>
        /// <param name='itemArray'>The primitives to drag.</param>
        /// <returns>The snapping aspect of the position.</returns>
        public static unsafe Snapped GetArgDrag(out Vector argPos, out string snap, string allowSnaps, string prompt, Snap snapType, string options, Axes sourceAxes, ref Axes destAxes, int nItems, PriTriple[] itemArray)
        {
            // snap is out-only in this method, so the buffer starts empty instead of being seeded
            // from the caller as in GetArg.
            StringBuilder sbSnap = new StringBuilder(TINY_BUFSIZE);
            // The native call receives only nItems and a pointer, so it cannot see the array's
            // length itself. The check keeps nItems within itemArray. A null itemArray throws
            // NullReferenceException at this line.
            if (itemArray.Length < nItems) ApiArraySizeError("Cad.GetArgDrag", "itemArray");
            int rc;
            bool lReturn;
            do
            {
                lReturn = true;
                MCad.CadClearErrors();
                // fixed pins itemArray so the garbage collector cannot move it while the native
                // call holds pItems. The pin ends with the block, and each retry pins the array
                // again.
                fixed (PriTriple* pItems = itemArray)
                {
                    // destAxes is the caller's own variable passed by ref, while sourceAxes is
                    // this method's copy. argPos and destAxes therefore reflect the last pass.
                    rc = MCad.CadGetArgDragWF(out argPos, sbSnap, sbSnap.Capacity, allowSnaps, prompt, snapType, options, ref sourceAxes, ref destAxes, nItems, pItems);
                }
                if (rc == 0) ApiErrorException("Cad.GetArgDrag");
                if (sbSnap.Length >= sbSnap.Capacity - 1)
                {
                    sbSnap.Capacity = sbSnap.Capacity * 2;
                    lReturn = false;
                }
            } while (!lReturn);
            snap = sbSnap.ToString();
            return (Snapped)rc;
        }

        /// <summary>
        /// Gets the value of an attribute.
        /// </summary>
        /// <param name='mnemonic'>The mnemonic of the attribute.</param>
        /// <param name='attr'>Upon exit the value of the attribute.</param>
        public static void GetAttVal(string mnemonic, out string attr)
        {
            // Attribute values start at 1024 characters and double while the result reaches 1023
            // characters or more.
            StringBuilder sbAttr = new StringBuilder(1024);
            int rc;
            bool lReturn;
            do
            {
                lReturn = true;
                MCad.CadClearErrors();
                rc = MCad.CadGetAttValWF(mnemonic, sbAttr, sbAttr.Capacity);
                if (rc == 0) ApiErrorException("Cad.GetAttVal");
                if (sbAttr.Length >= sbAttr.Capacity - 1)
                {
                    sbAttr.Capacity = sbAttr.Capacity * 2;
                    lReturn = false;
                }
            } while (!lReturn);
            attr = sbAttr.ToString();
        }

        /// <summary>
        /// Gets whether a menu command is checked.
        /// </summary>
        /// <param name='check'>Upon exit whether the menu command is checked.</param>
        /// <param name='menuName'>The menu text.</param>
        public static void GetCheckMenuCommand(out bool check, string menuName)
        {
            MCad.CadClearErrors();
            // The state is returned through check. Failure is still judged by rc alone.
            int rc = MCad.CadGetCheckMenuCommandW(out check, menuName);
            if (rc == 0) ApiErrorException("Cad.GetCheckMenuCommand");
        }

        /// <summary>
        /// Gets the current face and loop of the clump.
        /// </summary>
        /// <param name='faceNum'>Upon exit the number of the current face.</param>
        /// <param name='loopNum'>Upon exit the number of the current loop.</param>
        public static void GetClumpCurFace(out int faceNum, out int loopNum)
        {
            MCad.CadClearErrors();
            // Both numbers are set by the native call. A zero return code is thrown, so the caller
            // never receives them from a failed call.
            int rc = MCad.CadGetClumpCurFace(out faceNum, out loopNum);
            if (rc == 0) ApiErrorException("Cad.GetClumpCurFace");
        }

        /// <summary>
        /// Gets the material of the current face of the clump.
        /// </summary>
        /// <param name='material'>Upon exit the material name.</param>
        public static void GetClumpFaceMaterial(out string material)
        {
            // Material names start at 256 characters. A name of 255 characters or more causes a
            // pass at 512.
            StringBuilder sbMaterial = new StringBuilder(256);
            int rc;
            bool lReturn;
            do
            {
                lReturn = true;
                MCad.CadClearErrors();
                rc = MCad.CadGetClumpFaceMaterialWF(sbMaterial, sbMaterial.Capacity);
                if (rc == 0) ApiErrorException("Cad.GetClumpFaceMaterial");
                if (sbMaterial.Length >= sbMaterial.Capacity - 1)
                {
                    sbMaterial.Capacity = sbMaterial.Capacity * 2;
                    lReturn = false;
                }
            } while (!lReturn);
            material = sbMaterial.ToString();
        }

        /// <summary>
        /// Gets the material of the clump.
        /// </summary>
        /// <param name='material'>Upon exit the material name.</param>
        public static void GetClumpMaterial(out string material)
        {
            // This uses the same starting size and retry rule as GetClumpFaceMaterial.
            StringBuilder sbMaterial = new StringBuilder(256);
            int rc;
            bool lReturn;
            do
            {
                lReturn = true;
                MCad.CadClearErrors();
                rc = MCad.CadGetClumpMaterialWF(sbMaterial, sbMaterial.Capacity);
                if (rc == 0) ApiErrorException("Cad.GetClumpMaterial");
                if (sbMaterial.Length >= sbMaterial.Capacity - 1)
                {
                    sbMaterial.Capacity = sbMaterial.Capacity * 2;
                    lReturn = false;
                }
            } while (!lReturn);
            material = sbMaterial.ToString();
        }

        /// <summary>
        /// Gets the number of points of the clump.
        /// </summary>
        /// <returns>The number of points.</returns>
        public static int GetClumpNP()
        {
            MCad.CadClearErrors();
            int rc = MCad.CadGetClumpNP();
            // Failure here is -1, because 0 is a valid count and is returned as-is.
            if (rc == -1) ApiErrorException("Cad.GetClumpNP");
            return rc;
        }

        /// <summary>
        /// Gets the number of faces of the clump.
        /// </summary>
        /// <returns>The number of faces.</returns>
        public static int GetClumpNumFaces()
        {
            MCad.CadClearErrors();
            int rc = MCad.CadGetClumpNumFaces();
            // As in GetClumpNP, only -1 is failure, and a face count of 0 is passed back to the
            // caller.
            if (rc == -1) ApiErrorException("Cad.GetClumpNumFaces");
            return rc;
        }

        /// <summary>
        /// Gets a point of the clump.
        /// </summary>
        /// <param name='i'>The index of the point.</param>
        /// <param name='pos'>Upon exit the point.</param>
        public static void GetClumpPt(int i, out Vector pos)
        {
            MCad.CadClearErrors();
            // The index i is passed to the native call unchecked. Its valid range comes from
            // GetClumpNP.
            int rc = MCad.CadGetClumpPt(i, out pos);
            if (rc == 0) ApiErrorException("Cad.GetClumpPt");
        }

        /// <summary>
        /// Gets the points of the clump.
        /// </summary>
        /// <param name='nPoints'>The number of points to get.</param>
        /// <param name='pointArray'>Upon exit holds the points.</param>
        public static unsafe void GetClumpPts(int nPoints, Vector[] pointArray)
        {
            // The check comes first because the native call is given only nPoints and a pointer
            // and cannot see pointArray's length. nPoints would normally come from GetClumpNP.
            if (pointArray.Length < nPoints) ApiArraySizeError("Cad.GetClumpPts", "pointArray");
            MCad.CadClearErrors();
            int rc;
            // pointArray is pinned only for the duration of the native call that fills it. It may
            // move again once the block ends.
            fixed (Vector* pPoints = pointArray)
            {
                rc = MCad.CadGetClumpPts(nPoints, pPoints);
            }
            if (rc == 0) ApiErrorException("Cad.GetClumpPts");
        }

        #endregion

        #region Current items

        /// <summary>
        /// Gets the current instance.
        /// </summary>
        /// <param name='filename'>Upon exit the file name of the instance.</param>
        /// <param name='lname'>Upon exit the layer name.</param>
        /// <param name='llink'>Upon exit the layer-link.</param>
        /// <param name='oname'>Upon exit the object name.</param>
        /// <param name='olink'>Upon exit the object-link.</param>
        public static void GetCurInstance(out string filename, out string lname, out int llink, out string oname, out int olink)
        {
            // Three separate buffers are used: path-sized for the file name and 256 characters
            // each for the layer and object names.
            StringBuilder sbFileName = new StringBuilder(WIN_MAX_PATH);
            StringBuilder sbLayerName = new StringBuilder(256);
            StringBuilder sbObjectName = new StringBuilder(256);
            int rc;
            bool lReturn;
            do
            {
                lReturn = true;
                MCad.CadClearErrors();
                // llink and olink are overwritten on every pass, and the values from the last pass
                // are the ones returned.
                rc = MCad.CadGetCurInstanceWF(sbFileName, sbFileName.Capacity, sbLayerName, sbLayerName.Capacity, out llink, sbObjectName, sbObjectName.Capacity, out olink);
                if (rc == 0) ApiErrorException("Cad.GetCurInstance");
                // Each buffer is checked on its own, and only those that may be truncated grow.
                // Any one of them still forces a repeat of the whole call, which refills all
                // three. For example, if the file name fits but the layer name has 255 characters,
                // the layer buffer goes to 512 and the call runs again.
                if (sbFileName.Length >= sbFileName.Capacity - 1)
                {
                    sbFileName.Capacity = sbFileName.Capacity * 2;
                    lReturn = false;
                }
                if (sbLayerName.Length >= sbLayerName.Capacity - 1)
                {
                    sbLayerName.Capacity = sbLayerName.Capacity * 2;
                    lReturn = false;
                }
                if (sbObjectName.Length >= sbObjectName.Capacity - 1)
                {
                    sbObjectName.Capacity = sbObjectName.Capacity * 2;
                    lReturn = false;
                }
            } while (!lReturn);
            filename = sbFileName.ToString();
            lname = sbLayerName.ToString();
            oname = sbObjectName.ToString();
        }

        /// <summary>
        /// Gets the type of the current layer.
        /// </summary>
        /// <param name='asyType'>Upon exit the layer type.</param>
        public static void GetCurLayType(out string asyType)
        {
            // Layer types start at 128 characters. A type of 127 characters or more causes a pass
            // at 256.
            StringBuilder sbType = new StringBuilder(128);
            int rc;
            bool lReturn;
            do
            {
                lReturn = true;
                MCad.CadClearErrors();
                rc = MCad.CadGetCurLayTypeWF(sbType, sbType.Capacity);
                if (rc == 0) ApiErrorException("Cad.GetCurLayType");
                if (sbType.Length >= sbType.Capacity - 1)
                {
                    sbType.Capacity = sbType.Capacity * 2;
                    lReturn = false;
                }
            } while (!lReturn);
            asyType = sbType.ToString();
        }

        #endregion
    }
}
