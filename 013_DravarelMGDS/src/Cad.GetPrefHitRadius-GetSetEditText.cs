using System;
using System.Collections.Generic;
using System.Text;

namespace Dravarel.MGDS
{
    /// <summary>
    /// Class to access the MGCad API
    /// </summary>
    public partial class Cad
    {
        /// <summary>
        /// Fetches the Hit Radius Settings from the General tab of the Preferences Dialog box.
        /// </summary>
        public static void GetPrefHitRadius(out HitRadius method, out int normalHitRadius, out int bHitGeneral, out int bHitTextOnly)
        {
            MCad.CadClearErrors();
            // The out values come straight from the native call and are not validated here. Only
            // the status decides whether an error is raised.
            Int32 iStatus = MCad.CadGetPrefHitRadius(out method, out normalHitRadius, out bHitGeneral, out bHitTextOnly);
            if (iStatus == 0)
            {
                ApiErrorException("Cad.GetPrefHitRadius");
            }
        }

        /// <summary>
        /// Returns the images directory from the Preferences.
        /// </summary>
        public static void GetPrefImagesDir(out string imgDir)
        {
            StringBuilder szImgDir = new StringBuilder(WIN_MAX_PATH);
            int iStatus;
            bool bResize;

            do
            {
                // Reset at the top of each pass, so the loop ends unless this pass finds the
                // buffer too small.
                bResize = true;
                // Cleared on every pass, including repeats after a resize. An error left by an
                // earlier attempt or an unrelated call is then not reported against this one.
                MCad.CadClearErrors();
                // The current capacity is passed as the buffer size, so the native side is told
                // how much it may write into szImgDir on this pass.
                iStatus = MCad.CadGetPrefImagesDirWF(szImgDir, szImgDir.Capacity);
                if (iStatus == 0)
                {
                    ApiErrorException("Cad.GetPrefImagesDir");
                }
                // The text may have been cut short if it fills every slot but the last, so the
                // capacity is doubled and the native call made again from scratch. A result of
                // exactly Capacity - 1 characters also takes one more pass, which only costs a
                // second call. Each pass doubles the size, so the loop ends once the text fits.
                if (szImgDir.Length >= szImgDir.Capacity - 1)
                {
                    szImgDir.Capacity = 2 * szImgDir.Capacity;
                    // False means go round again with the larger buffer. True lets the loop end.
                    bResize = false;
                }                
            }
            while (!bResize);
            
            // Read only after the loop, from the pass whose result fitted.
            imgDir = szImgDir.ToString();
        }

        /// <summary>
        /// Return the Windows Preferences image editor for Jpeg
        /// </summary>
        public static void GetPrefJpegEditor(out string fileName)
        {
            StringBuilder szFileName = new StringBuilder(WIN_MAX_PATH);
            int iStatus;
            bool bResize;

            do
            {
                bResize = true;
                MCad.CadClearErrors();
                iStatus = MCad.CadGetPrefJpegEditorWF(szFileName, szFileName.Capacity);
                if (iStatus == 0)
                {
                    ApiErrorException("Cad.GetPrefJpegEditor");
                }
                if (szFileName.Length >= szFileName.Capacity - 1)
                {
                    szFileName.Capacity = 2 * szFileName.Capacity;
                    bResize = false;
                }                
            }
            while (!bResize);
            
            fileName = szFileName.ToString();
        }
        
        /// <summary>
        /// Returns the assist option for the Design Layer Dialog box from Preferences.
        /// </summary>
        public static NameAssist GetPrefLayAssistApplic()
        {
            MCad.CadClearErrors();
            Int32 iNameAssist = MCad.CadGetPrefLayAssistApplic();
            if (iNameAssist == -1)
            {
                ApiErrorException("Cad.GetPrefLayAssistApplic");
            }
            // The cast does not check that the value is a defined NameAssist member. Any value
            // other than -1 is returned as it stands.
            return (NameAssist)iNameAssist;
        }

        /// <summary>
        /// Return the name of the edited Design Layer Assist File used with the Design Layer Dialog Box
        /// </summary>
        public static void GetPrefLayAssistCfg(out string fileName)
        {
            StringBuilder szFileName = new StringBuilder(WIN_MAX_PATH);
            int iStatus;
            bool bResize;

            do
            {
                bResize = true;
                MCad.CadClearErrors();
                iStatus = MCad.CadGetPrefLayAssistCfgWF(szFileName, szFileName.Capacity);
                if (iStatus == 0)
                {
                    ApiErrorException("Cad.GetPrefLayAssistCfg");
                }
                if (szFileName.Length >= szFileName.Capacity - 1)
                {
                    szFileName.Capacity = 2 * szFileName.Capacity;
                    bResize = false;
                }
            }
            while (!bResize);
            
            fileName = szFileName.ToString();
        }

        /// <summary>
        /// Check for name uniqueness
        /// </summary>
        public static NameAssist GetPrefLayNamesUnique()
        {
            MCad.CadClearErrors();
            Int32 iNameAssist = MCad.CadGetPrefLayNamesUnique();
            if (iNameAssist == -1)
            {
                ApiErrorException("Cad.GetPrefLayNamesUnique");
            }
            return (NameAssist)iNameAssist;
        }

        /// <summary>
        /// Returns the Measure dialogues from preferences
        /// </summary>        
        public static bool GetPrefMeasureDialogues()
        {
            MCad.CadClearErrors();
            Int32 iDialogues = MCad.CadGetPrefMeasureDialogues();
            if (iDialogues == -1)
            {
                ApiErrorException("Cad.GetPrefMeasureDialogues");
            }
            // -1 is the failure value. Any other non-zero value counts as true, not only 1.
            return (iDialogues != 0);
        }

        /// <summary>
        /// Returns the main menu configuration file
        /// </summary>
        public static void GetPrefMenuCfg(out string fileName)
        {
            StringBuilder szFileName = new StringBuilder(WIN_MAX_PATH);
            int iStatus;
            bool bResize;

            do
            {
                bResize = true;
                MCad.CadClearErrors();
                iStatus = MCad.CadGetPrefMenuCfgWF(szFileName, szFileName.Capacity);
                if (iStatus == 0)
                {
                    ApiErrorException("Cad.GetPrefMenuCfg");
                }
                if (szFileName.Length >= szFileName.Capacity - 1)
                {
                    szFileName.Capacity = 2 * szFileName.Capacity;
                    bResize = false;
                }
            }
            while (!bResize);
            
            fileName = szFileName.ToString();
        }

        /// <summary>
        /// Returns the name of the next template file which is used by the Template Manager.
        /// </summary>
        /// <param name="name">The name of the template.</param>
        /// <param name="file">The full name of the template file.</param>
        /// <returns>true if more templates are left to be searched, else false.</returns>
        public static bool GetPrefNextTemplate(out string name, out string file)
        {
            // The name buffer starts at 1024 characters and the file buffer at WIN_MAX_PATH. Each
            // one grows on its own only when its own text may have been cut short.
            StringBuilder szName = new StringBuilder(1024);
            StringBuilder szFile = new StringBuilder(WIN_MAX_PATH);
            int iStatus;
            bool bResize;

            do
            {
                bResize = true;
                MCad.CadClearErrors();
                iStatus = MCad.CadGetPrefNextTemplateWF(szName, szName.Capacity, szFile, szFile.Capacity);
                if (iStatus == 0)
                {
                    // A zero status does not always mean failure here. It also marks the end of
                    // the template list, so only an error the native call actually recorded is
                    // raised. When none was recorded, the loop still runs the buffer checks and
                    // the method returns false.
                    ApiErrorExceptionIfAny("Cad.GetPrefNextTemplate");
                }
                // Both buffers are checked on every pass. If either one may be cut short, the
                // whole call is repeated with both buffers, so name and file always come from the
                // same call. Example: the name buffer starts at 1024. A 1023-character name gives
                // Length 1023 >= 1023, so the name buffer grows to 2048 and the file buffer keeps
                // its size.
                if (szName.Length >= szName.Capacity - 1)
                {
                    szName.Capacity = 2 * szName.Capacity;
                    bResize = false;
                }
                if (szFile.Length >= szFile.Capacity - 1)
                {
                    szFile.Capacity = 2 * szFile.Capacity;
                    bResize = false;
                }
            }
            while (!bResize);
            
            name = szName.ToString();
            file = szFile.ToString();
            // True while more templates remain. False after the last one, or when there are no
            // templates at all.
            return (iStatus != 0);
        }

        /// <summary>
        /// Returns the nudge move value and the shift-nudge move value from the Display Options dialog box.
        /// </summary>
        /// <param name="move">The nudge move value in view units.</param>
        /// <param name="shiftMove">The shift-nudge move value in view units.</param>
        public static void GetPrefNudgeMoveBy(out double move, out double shiftMove)
        {
            MCad.CadClearErrors();
            int iStatus = MCad.CadGetPrefNudgeMoveBy(out move, out shiftMove);
            if (iStatus == 0)
            {
                ApiErrorException("Cad.GetPrefNudgeMoveBy");
            }
        }

        /// <summary>
        /// Returns the nudge move option from the Preferences Dialog box.
        /// </summary>
        public static NudgeParam GetPrefNudgeMoveMode()
        {
            MCad.CadClearErrors();
            int iMode = MCad.CadGetPrefNudgeMoveMode();
            if (iMode == -1)
            {
                ApiErrorException("Cad.GetPrefNudgeMoveMode");
            }
            // As with the other enum getters, an undefined value is not rejected by the cast.
            return (NudgeParam)iMode;
        }

        /// <summary>
        /// Returns the nudge move and shift-nudge move percentage values from the Display Options dialog box.
        /// </summary>
        /// <param name="move">The nudge move percentage value.</param>
        /// <param name="shiftMove">The shift nudge move percentage value.</param>
        public static void GetPrefNudgeMovePercent(out double move, out double shiftMove)
        {
            MCad.CadClearErrors();
            int iStatus = MCad.CadGetPrefNudgeMovePercent(out move, out shiftMove);
            if (iStatus == 0)
            {
                ApiErrorException("Cad.GetPrefNudgeMovePercent");
            }
        }

        /// <summary>
        /// Returns the nudge swing by and the shift-nudge swing by value from the Preferences dialog box.
        /// </summary>
        /// <param name="ang">The nudge swing angle in degrees.</param>
        /// <param name="shiftAng">The shift-nudge swing angle in degrees.</param>
        public static void GetPrefNudgeSwing(out double ang, out double shiftAng)
        {
            MCad.CadClearErrors();
            int iStatus = MCad.CadGetPrefNudgeSwing(out ang, out shiftAng);
            if (iStatus == 0)
            {
                ApiErrorException("Cad.GetPrefNudgeSwing");
            }
        }

        /// <summary>
        /// Returns the nudge zoom scale and the shift-nudge zoom scale value from the Preferences dialog box.
        /// </summary>
        /// <param name="zoom">The nudge zoom percentage.</param>
        /// <param name="shiftZoom">The shift-nudge zoom percentage.</param>
        public static void GetPrefNudgeZoom(out double zoom, out double shiftZoom)
        {
            MCad.CadClearErrors();
            int iStatus = MCad.CadGetPrefNudgeZoom(out zoom, out shiftZoom);
            if (iStatus == 0)
            {
                ApiErrorException("Cad.GetPrefNudgeZoom");
            }
        }

        /// <summary>
        /// Returns the assist option for the Design Object Dialog box from Preferences
        /// </summary>
        public static NameAssist GetPrefObjAssistApplic()
        {
            MCad.CadClearErrors();
            Int32 iNameAssist = MCad.CadGetPrefObjAssistApplic();
            if (iNameAssist == -1)
            {
                ApiErrorException("Cad.GetPrefObjAssistApplic");
            }
            return (NameAssist)iNameAssist;
        }

        /// <summary>
        /// Return the name of the edited Design Object Assist File used with the Design Object Template Dialog Box
        /// </summary>
        public static void GetPrefObjAssistCfg(out string fileName)
        {
            StringBuilder szFileName = new StringBuilder(WIN_MAX_PATH);
            int iStatus;
            bool bResize;

            do
            {
                bResize = true;
                MCad.CadClearErrors();
                iStatus = MCad.CadGetPrefObjAssistCfgWF(szFileName, szFileName.Capacity);
                if (iStatus == 0)
                {
                    ApiErrorException("Cad.GetPrefObjAssistCfg");
                }
                if (szFileName.Length >= szFileName.Capacity - 1)
                {
                    szFileName.Capacity = 2 * szFileName.Capacity;
                    bResize = false;
                }
            }
            while (!bResize);
            
            fileName = szFileName.ToString();
        }

        /// <summary>
        /// Returns the status of the Open As preference
        /// </summary>
        public static bool GetPrefOpenAs()
        {
            MCad.CadClearErrors();
            Int32 iOpenAs = MCad.CadGetPrefOpenAs();
            if (iOpenAs == -1)
            {
                ApiErrorException("Cad.GetPrefOpenAs");
            }
            return (iOpenAs != 0);
        }

        /// <summary>
        /// Returns the hatching spacing value from the PLO page of the Preferences Dialog box.
        /// **** Obsolete ****
        /// </summary>
        /// <param name="spacing">The hatching spacing value.</param>
        [Obsolete]
        public static void GetPrefPLOHatchSpacing(out double spacing)
        {
            // The Obsolete attribute gives callers a compiler warning, but the call still goes to
            // the native function.
            MCad.CadClearErrors();
            int iStatus = MCad.CadGetPrefPLOHatchSpacing(out spacing);
            if (iStatus == 0)
            {
                ApiErrorException("Cad.GetPrefPLOHatchSpacing");
            }
        }

        /// <summary>
        /// Returns the number of pens given in the PLO page of the Preferences Dialog box.
        /// **** Obsolete ****
        /// </summary>
        [Obsolete]
        public static int GetPrefPLOPens()
        {
            MCad.CadClearErrors();
            Int32 iNumPens = MCad.CadGetPrefPLOPens();
            if (iNumPens == -1)
            {
                ApiErrorException("Cad.GetPrefPLOPens");
            }
            // Returned unchanged. Only -1 is treated as failure, so zero pens is a valid answer.
            return iNumPens;
        }

        /// <summary>
        /// Returns the maximum post script drawing size allowed from the Preferences Dialog box.
        /// **** Obsolete ****
        /// </summary>
        /// <param name="width">The maximum post script drawing width.</param>
        /// <param name="height">The maximum post script drawing height.</param>
        [Obsolete]
        public static void GetPrefPLOSize(out double width, out double height)
        {
            MCad.CadClearErrors();
            int iStatus = MCad.CadGetPrefPLOSize(out width, out height);
            if (iStatus == 0)
            {
                ApiErrorException("Cad.GetPrefPLOSize");
            }
        }

        /// <summary>
        /// Returns the default project directory used by the Project Manager.
        /// </summary>
        public static void GetPrefProjectDefault(out string directory)
        {
            StringBuilder szDir = new StringBuilder(WIN_MAX_PATH);
            int iStatus;
            bool bResize;

            do
            {
                bResize = true;
                MCad.CadClearErrors();
                iStatus = MCad.CadGetPrefProjectDefaultWF(szDir, szDir.Capacity);
                if (iStatus == 0)
                {
                    ApiErrorException("Cad.GetPrefProjectDefault");
                }
                if (szDir.Length >= szDir.Capacity - 1)
                {
                    szDir.Capacity = 2 * szDir.Capacity;
                    bResize = false;
                }
            }
            while (!bResize);
            
            directory = szDir.ToString();
        }

        /// <summary>
        /// Returns the Raster image cache from the General Tab of the Preferences Dialog.
        /// </summary>
        public static int GetPrefRasterCache()
        {
            MCad.CadClearErrors();
            Int32 iCache = MCad.CadGetPrefRasterCache();
            if (iCache == -1)
            {
                ApiErrorException("Cad.GetPrefRasterCache");
            }
            // The cache value is returned as it stands. Only -1 is treated as failure.
            return iCache;
        }

        /// <summary>
        /// Returns the Raster image manager conversion algorithm from the General Tab of the Preferences Dialog.
        /// </summary>
        public static bool GetPrefRasterOpt1()
        {
            MCad.CadClearErrors();
            Int32 iConvert = MCad.CadGetPrefRasterOpt1();
            if (iConvert == -1)
            {
                ApiErrorException("Cad.GetPrefRasterOpt1");
            }
            return (iConvert != 0);
        }

        /// <summary>
        /// Returns the Raster image manager image transformation option from the General Tab of the Preferences Dialog.
        /// </summary>
        public static bool GetPrefRasterOpt2()
        {
            MCad.CadClearErrors();
            Int32 iTransform = MCad.CadGetPrefRasterOpt2();
            if (iTransform == -1)
            {
                ApiErrorException("Cad.GetPrefRasterOpt2");
            }
            return (iTransform != 0);
        }

        /// <summary>
        /// Returns the conversion option for the rendering from the General Tab of the Preferences Dialog box.
        /// </summary>        
        public static RenderConversion GetPrefRenderConversion()
        {
            MCad.CadClearErrors();
            Int32 iConversion = MCad.CadGetPrefRenderConversion();
            if (iConversion == -1)
            {
                ApiErrorException("Cad.GetPrefRenderConversion");
            }
            return (RenderConversion)iConversion;
        }

        /// <summary>
        /// Returns the Rendered Image Settings from the Rendering Tab of the Preferences Dialog box.
        /// </summary>        
        public static void GetPrefRenderImageSize(out RenderSize imgSize, out bool fixAspect, out int imgW, out int imgH)
        {
            MCad.CadClearErrors();
            // The enum and bool out values are taken as the native call sets them. The size enum
            // is not checked for defined members.
            int iStatus = MCad.CadGetPrefRenderImageSize(out imgSize, out fixAspect, out imgW, out imgH);
            if (iStatus == 0)
            {
                ApiErrorException("Cad.GetPrefRenderImageSize");
            }
        }

        /// <summary>
        /// Returns the right mouse button mode from the General Tab of the Preferences Dialog.
        /// </summary>
        public static RightButton GetPrefRightBtn()
        {
            MCad.CadClearErrors();
            Int32 iMouse = MCad.CadGetPrefRightBtn();
            if (iMouse == -1)
            {
                ApiErrorException("Cad.GetPrefRightBtn");
            }
            return (RightButton)iMouse;
        }

        /// <summary>
        /// Returns the selection highlight colour value from the Editing page of the Preference Dialog box
        /// </summary>        
        public static int GetPrefSelectCol()
        {
            MCad.CadClearErrors();
            Int32 iColour = MCad.CadGetPrefSelectCol();
            if (iColour == -1)
            {
                ApiErrorException("Cad.GetPrefSelectCol");
            }
            return iColour;
        }

        /// <summary>
        /// Returns the name setting for the specifed item from the Naming page of the Preferences Dialog box.
        /// </summary>
        /// <param name="sn_type">The name space to use.</param>
        /// <returns>A set name option.</returns>
        public static SetNameFacet GetPrefSetName(SetNameType sn_type)
        {
            MCad.CadClearErrors();
            int facet = MCad.CadGetPrefSetName(sn_type);
            if (facet == -1)
            {
                ApiErrorException("Cad.GetPrefSetName");
            }
            // sn_type goes to the native call unchanged. The result is cast without checking that
            // it is a defined SetNameFacet member.
            return (SetNameFacet)facet;
        }

        /// <summary>
        /// Returns whether snap relationship errors are displayed in a dialog box.
        /// </summary>
        public static bool GetPrefShowSnapErrors()
        {
            MCad.CadClearErrors();
            int iShowErrors = MCad.CadGetPrefShowSnapErrors();
            if (iShowErrors == -1)
            {
                ApiErrorException("Cad.GetPrefShowSnapErrors");
            }
            return (iShowErrors != 0);
        }

        /// <summary>
        /// Returns the Show Text Formulae value for the current project from the File page of the Preferences dialog box.
        /// </summary>
        public static bool GetPrefShowTextFormulas()
        {
            MCad.CadClearErrors();
            int iShowFormulas = MCad.CadGetPrefShowTextFormulas();
            if (iShowFormulas == -1)
            {
                ApiErrorException("Cad.GetPrefShowTextFormulas");
            }
            return (iShowFormulas != 0);
        }

        /// <summary>
        /// Returns the show zero-inches value for the current project from the File page of the Preferences dialog box.
        /// </summary>
        public static bool GetPrefShowZeroInches()
        {
            MCad.CadClearErrors();
            Int32 iSnap = MCad.CadGetPrefShowZeroInches();
            if (iSnap == -1)
            {
                ApiErrorException("Cad.GetPrefShowZeroInches");
            }
            return (iSnap != 0);
        }

        /// <summary>
        /// Returns the Snap Cycle setting from the General Page of the Preferences dialog box.
        /// </summary>
        public static SnapCycle GetPrefSnapCycle()
        {
            MCad.CadClearErrors();
            int iSnapCycle = MCad.CadGetPrefSnapCycle();
            if (iSnapCycle == -1)
            {
                ApiErrorException("Cad.GetPrefSnapCycle");
            }
            return (SnapCycle)iSnapCycle;
        }

        /// <summary>
        /// Returns the Snap To Facets Including Hidden Line option from the General Page of the Preferences dialog box.
        /// </summary>
        public static bool GetPrefSnapHiddenLine()
        {
            MCad.CadClearErrors();
            int iSnapHidden = MCad.CadGetPrefSnapHiddenLine();
            if (iSnapHidden == -1)
            {
                ApiErrorException("Cad.GetPrefSnapHiddenLine");
            }
            return (iSnapHidden != 0);
        }

        /// <summary>
        /// Returns the text snap strings option for the text entry from the General tab of the Preferences Dialog.
        /// </summary>
        public static bool GetPrefSnapsAsWords()
        {
            MCad.CadClearErrors();
            int iSnapsWords = MCad.CadGetPrefSnapsAsWords();
            if (iSnapsWords == -1)
            {
                ApiErrorException("Cad.GetPrefSnapsAsWords");
            }
            return (iSnapsWords != 0);
        }

        /// <summary>
        /// Returns the Enable Attribute State for the edit object geom option in from the General Tab of the Preferences Dialog.
        /// </summary>
        public static bool GetPrefStarAttrib()
        {
            MCad.CadClearErrors();
            int iStarAttrib = MCad.CadGetPrefStarAttrib();
            if (iStarAttrib == -1)
            {
                ApiErrorException("Cad.GetPrefStarAttrib");
            }
            return (iStarAttrib != 0);
        }

        /// <summary>
        /// Returns the default template directory used by the Template Manager.
        /// </summary>
        public static void GetPrefTemplates(out string directory)
        {
            StringBuilder szDir = new StringBuilder(WIN_MAX_PATH);
            int iStatus;
            bool bResize;

            do
            {
                bResize = true;
                MCad.CadClearErrors();
                iStatus = MCad.CadGetPrefTemplatesWF(szDir, szDir.Capacity);
                if (iStatus == 0)
                {
                    ApiErrorException("Cad.GetPrefTemplates");
                }
                if (szDir.Length >= szDir.Capacity - 1)
                {
                    szDir.Capacity = 2 * szDir.Capacity;
                    bResize = false;
                }
            }
            while (!bResize);
            
            directory = szDir.ToString();
        }

        /// <summary>
        /// Returns the text editing directory path from the Editing page of the Preference dialog box
        /// </summary>
        public static void GetPrefTextDir(out string txtDir)
        {
            StringBuilder szTxtDir = new StringBuilder(WIN_MAX_PATH);
            int iStatus;
            bool bResize;

            do
            {
                bResize = true;
                MCad.CadClearErrors();
                iStatus = MCad.CadGetPrefTextDirWF(szTxtDir, szTxtDir.Capacity);
                if (iStatus == 0)
                {
                    ApiErrorException("Cad.GetPrefTextDir");
                }
                if (szTxtDir.Length >= szTxtDir.Capacity - 1)
                {
                    szTxtDir.Capacity = 2 * szTxtDir.Capacity;
                    bResize = false;
                }
            }
            while (!bResize);
            
            txtDir = szTxtDir.ToString();
        }

        /// <summary>
        /// Return the Windows Preferences image editor for Tiff
        /// </summary>
        public static void GetPrefTiffEditor(out string fileName)
        {
            StringBuilder szFileName = new StringBuilder(WIN_MAX_PATH);
            int iStatus;
            bool bResize;

            do
            {
                bResize = true;
                MCad.CadClearErrors();
                iStatus = MCad.CadGetPrefTiffEditorWF(szFileName, szFileName.Capacity);
                if (iStatus == 0)
                {
                    ApiErrorException("Cad.GetPrefTiffEditor");
                }
                if (szFileName.Length >= szFileName.Capacity - 1)
                {
                    szFileName.Capacity = 2 * szFileName.Capacity;
                    bResize = false;
                }                
            }
            while (!bResize);
            
            fileName = szFileName.ToString();
        }

        /// <summary>
        /// Returns the view control setting for the C2d-3d key option for the specified project from the General Page 
        /// option of the Preferences dialog box.
        /// </summary>
        public static bool GetPrefViewC2D3D()
        {
            MCad.CadClearErrors();
            int iEnabled = MCad.CadGetPrefViewC2D3D();
            if (iEnabled == -1)
            {
                ApiErrorException("Cad.GetPrefViewC2D3D");
            }
            return (iEnabled != 0);
        }

        /// <summary>
        /// Returns the 3D horizontal spin option for the specified project from the General Page of the Preferences dialog box.
        /// </summary>
        public static bool GetPrefViewC3dHoriz()
        {
            MCad.CadClearErrors();
            int iEnabled = MCad.CadGetPrefViewC3dHoriz();
            if (iEnabled == -1)
            {
                ApiErrorException("Cad.GetPrefViewC3dHoriz");
            }
            return (iEnabled != 0);
        }

        /// <summary>
        /// Returns the 3d vertical spin option for the specified project from the General Page of the Preferences dialog box.
        /// </summary>
        public static bool GetPrefViewC3dVert()
        {
            MCad.CadClearErrors();
            int iEnabled = MCad.CadGetPrefViewC3dVert();
            if (iEnabled == -1)
            {
                ApiErrorException("Cad.GetPrefViewC3dVert");
            }
            return (iEnabled != 0);
        }

        /// <summary>
        /// Returns the Alt-Shift-C Reference Change option from the General page of the Preferences dialog box.
        /// </summary>
        public static bool GetPrefViewCChgCentre()
        {
            MCad.CadClearErrors();
            int iEnabled = MCad.CadGetPrefViewCChgCentre();
            if (iEnabled == -1)
            {
                ApiErrorException("Cad.GetPrefViewCChgCentre");
            }
            return (iEnabled != 0);
        }

        /// <summary>
        /// Returns the view control setting for the expanded project from the General Page of the Preferences dialog box.
        /// </summary>
        public static bool GetPrefViewCExpanded()
        {
            MCad.CadClearErrors();
            int iEnabled = MCad.CadGetPrefViewCExpanded();
            if (iEnabled == -1)
            {
                ApiErrorException("Cad.GetPrefViewCExpanded");
            }
            return (iEnabled != 0);
        }

        /// <summary>
        /// Returns the view control setting for the specified project from the General Page 
        /// option of the Preferences dialog box.
        /// </summary>
        public static bool GetPrefViewCNew()
        {
            MCad.CadClearErrors();
            int iEnabled = MCad.CadGetPrefViewCNew();
            if (iEnabled == -1)
            {
                ApiErrorException("Cad.GetPrefViewCNew");
            }
            return (iEnabled != 0);
        }

        /// <summary>
        /// Returns the visibility setting for a button in the view controls from the General tab of the Preferences dialog box.
        /// </summary>
        /// <param name="buttonID">The button to be queried.</param>
        public static ButtonVis GetPrefViewControl(PrefViewControl buttonID)
        {
            MCad.CadClearErrors();
            // buttonID goes to the native call unchanged. The -1 failure check is the only check
            // made on the result.
            int prefVis = MCad.CadGetPrefViewControl(buttonID);
            if (prefVis == -1)
            {
                ApiErrorException("Cad.GetPrefViewControl");
            }
            return (ButtonVis)prefVis;
        }

        /// <summary>
        /// Returns the location of the view controls in the Default project from the General tab of the Preferences dialog.
        /// </summary>
        public static ViewControlOrient GetPrefViewCOrient()
        {
            MCad.CadClearErrors();
            int iOrient = MCad.CadGetPrefViewCOrient();
            if (iOrient == -1)
            {
                ApiErrorException("Cad.GetPrefViewCOrient");
            }
            return (ViewControlOrient)iOrient;
        }

        /// <summary>
        /// Returns the view control setting for the Display Previous for the specified project from the General Page 
        /// option of the Preferences dialog box.
        /// </summary>
        public static bool GetPrefViewCPrevious()
        {
            MCad.CadClearErrors();
            int iEnabled = MCad.CadGetPrefViewCPrevious();
            if (iEnabled == -1)
            {
                ApiErrorException("Cad.GetPrefViewCPrevious");
            }
            return (iEnabled != 0);
        }

        /// <summary>
        /// Returns the view control setting for the Shift-F1 To Back for the specified project from the General Page 
        /// option of the Preferences dialog box.
        /// </summary>
        public static bool GetPrefViewCToBack()
        {
            MCad.CadClearErrors();
            int iEnabled = MCad.CadGetPrefViewCToBack();
            if (iEnabled == -1)
            {
                ApiErrorException("Cad.GetPrefViewCToBack");
            }
            return (iEnabled != 0);
        }

        /// <summary>
        /// Returns the zoom bar view control setting for the specified project from the General Page 
        /// option of the Preferences dialog box.
        /// </summary>
        public static bool GetPrefViewCZoomBar()
        {
            MCad.CadClearErrors();
            int iEnabled = MCad.CadGetPrefViewCZoomBar();
            if (iEnabled == -1)
            {
                ApiErrorException("Cad.GetPrefViewCZoomBar");
            }
            return (iEnabled != 0);
        }

        /// <summary>
        /// Returns the view control setting for the Zoom Extents for the specified project from the General Page 
        /// option of the Preferences dialog box.
        /// </summary>
        public static bool GetPrefViewCZoomExtents()
        {
            MCad.CadClearErrors();
            int iEnabled = MCad.CadGetPrefViewCZoomExtents();
            if (iEnabled == -1)
            {
                ApiErrorException("Cad.GetPrefViewCZoomExtents");
            }
            return (iEnabled != 0);
        }

        /// <summary>
        /// Returns the view control setting for the Zoom In for the specified project from the General Page 
        /// option of the Preferences dialog box.
        /// </summary>
        public static bool GetPrefViewCZoomIn()
        {
            MCad.CadClearErrors();
            int iEnabled = MCad.CadGetPrefViewCZoomIn();
            if (iEnabled == -1)
            {
                ApiErrorException("Cad.GetPrefViewCZoomIn");
            }
            return (iEnabled != 0);
        }

        /// <summary>
        /// Returns the view control setting for the Zoom Out for the specified project from the General Page 
        /// option of the Preferences dialog box.
        /// </summary>
        public static bool GetPrefViewCZoomOut()
        {
            MCad.CadClearErrors();
            int iEnabled = MCad.CadGetPrefViewCZoomOut();
            if (iEnabled == -1)
            {
                ApiErrorException("Cad.GetPrefViewCZoomOut");
            }
            return (iEnabled != 0);
        }

        /// <summary>
        /// Returns the view control setting for the Zoom Pop for the specified project from the General Page 
        /// option of the Preferences dialog box.
        /// </summary>
        public static bool GetPrefViewCZoomPopup()
        {
            MCad.CadClearErrors();
            int iEnabled = MCad.CadGetPrefViewCZoomPopup();
            if (iEnabled == -1)
            {
                ApiErrorException("Cad.GetPrefViewCZoomPopup");
            }
            return (iEnabled != 0);
        }

        /// <summary>
        /// Returns the view control setting for the Zoom Rectangle for the specified project from the General Page 
        /// option of the Preferences dialog box.
        /// </summary>
        public static bool GetPrefViewCZoomRect()
        {
            MCad.CadClearErrors();
            int iEnabled = MCad.CadGetPrefViewCZoomRect();
            if (iEnabled == -1)
            {
                ApiErrorException("Cad.GetPrefViewCZoomRect");
            }
            return (iEnabled != 0);
        }

        /// <summary>
        /// Returns the view control setting for the Zoom Selection for the specified project from the General Page 
        /// option of the Preferences dialog box.
        /// </summary>
        public static bool GetPrefViewCZoomSel()
        {
            MCad.CadClearErrors();
            int iEnabled = MCad.CadGetPrefViewCZoomSel();
            if (iEnabled == -1)
            {
                ApiErrorException("Cad.GetPrefViewCZoomSel");
            }
            return (iEnabled != 0);
        }

        /// <summary>
        /// Returns the number of primitives selected by the next query function (P&amp;SGetPriSelections).
        /// </summary>
        public static int GetPriCount()
        {
            MCad.CadClearErrors();
            int iPriCount = MCad.CadGetPriCount();
            // -1 is the failure value, so zero comes back as a valid count.
            if (iPriCount == -1)
            {
                ApiErrorException("Cad.GetPriCount");
            }
            return iPriCount;
        }

        /// <summary>
        /// Returns array of unique primitives
        /// </summary>
        public static int[] GetPriLinks()
        {
            List<int> priLinkList = new List<int>();
            int iPriLink;

            // The using block disposes the buffer even when Execute or unpacking raises an error.
            using (ApiBuffer hBuf = new ApiBuffer(MgCmdBufferItem.MG_COMPNT_PLINK, "Cad.GetPriLinks"))
            {
                hBuf.Execute();
                // Takes one link per pass until the buffer has no more. With no links the result
                // is an empty array, never null.
                while (hBuf.UnpackPLink(out iPriLink))
                {
                    priLinkList.Add(iPriLink);
                }
            }

            return priLinkList.ToArray();
        }

        /// <summary>
        /// Gets the unique primitive array
        /// </summary>
        /// <param name="linkArray">The array to accept the results.</param>
        /// <param name="maxLinks">Size of array to hold the results.</param>
        /// <returns>The number of primitives collected.</returns>
        public static int GetPriLinks(int[] linkArray, int maxLinks)
        {
            // The native call may fill up to maxLinks entries through the pinned pointer, so
            // linkArray must be at least that long. A null linkArray throws a
            // NullReferenceException here, before any native call is made.
            if (linkArray.Length < maxLinks)
            {
                ApiArraySizeError("Cad.GetPriLinks", "linkArray");
            }
            MCad.CadClearErrors();
            int iStatus;
            unsafe
            {
                // Pinned only for the duration of the native call, so the garbage collector cannot
                // move the array while the pointer is in use. The pointer must not be kept beyond
                // this block.
                fixed (Int32* pLink = linkArray)
                {
                    iStatus = MCad.CadGetPriLinks(pLink, maxLinks);
                }
            }
            // Failure is -1 here because the status is the number of links collected, and zero is
            // a valid count.
            if (iStatus == -1)
            {
                ApiErrorException("Cad.GetPriLinks");
            }
            // Only the first returned-count entries of linkArray are filled by this call.
            return iStatus;
        }

        /// <summary>
        /// Returns full path name of principal MGCad window.
        /// </summary>
        public static void GetPrincipalWndName(out string wndName)
        {
            StringBuilder szWndName = new StringBuilder(WIN_MAX_PATH);
            int iStatus;
            bool bResize;

            do
            {
                bResize = true;
                MCad.CadClearErrors();
                // Same doubling rule as the other text getters. A window name that reaches the
                // buffer limit is fetched again into a buffer twice the size.
                iStatus = MCad.CadGetPrincipalWndNameWF(szWndName, szWndName.Capacity);
                if (iStatus == 0)
                {
                    ApiErrorException("Cad.GetPrincipalWndName");
                }
                if (szWndName.Length >= szWndName.Capacity - 1)
                {
                    szWndName.Capacity = 2 * szWndName.Capacity;
                    bResize = false;
                }
            }
            while (!bResize);

            wndName = szWndName.ToString();
        }

        /// <summary>
        /// Return the specified option returned by the Plotter Setup dialogue.
        /// </summary>
        /// <remarks>
        /// The value returned depends on the setup of the environment variable MGCAD_PrintSetupType or value of MG_Options/PrintSetupType in the applicaiton configuration file.
        /// </remarks>
        public static void GetPrinterSetup(string printOption, out string value)
        {
            // Starts at 1024 characters. The loop doubles as needed, to 2048, then 4096, and so
            // on.
            StringBuilder szValue = new StringBuilder(1024);
            int iStatus;
            bool bResize;

            do
            {
                bResize = true;
                MCad.CadClearErrors();
                // printOption is sent again on every pass, so a repeat after a resize asks for the
                // same option.
                iStatus = MCad.CadGetPrinterSetupWF(printOption, szValue, szValue.Capacity);
                if (iStatus == 0)
                {
                    ApiErrorException("Cad.GetPrinterSetup");
                }
                if (szValue.Length >= szValue.Capacity - 1)
                {
                    szValue.Capacity = 2 * szValue.Capacity;
                    bResize = false;
                }
            }
            while (!bResize);

            value = szValue.ToString();
        }

        /// <summary>
        /// Returns the primitives (prim, prim_index, ppl_index) selected by the last P&amp;SHitOutline 
        /// or P&amp;SGetGroupedSel call.
        /// </summary>
        /// <param name="nPrims">Number of primitives to be returned from the P&amp;SHitOutline function.</param>
        /// <param name="primArray">Primitives to be returned from the P&amp;SHitOutline function.</param>
        public static void GetPriSelections(int nPrims, Cad.PriTriple[] primArray)
        {
            // nPrims entries are written through the pinned pointer, so the array must hold at
            // least that many. A shorter array is rejected before any native call.
            if (primArray.Length < nPrims)
            {
                ApiArraySizeError("Cad.GetPriSelections", "primArray");
            }
            MCad.CadClearErrors();
            int iStatus;
            unsafe
            {
                // PriTriple must stay an unmanaged struct so a pointer to it can be taken. Its
                // layout must match the entries the native call writes.
                fixed (Cad.PriTriple* pArray = primArray)
                {
                    iStatus = MCad.CadGetPriSelections(nPrims, pArray);
                }
            }
            if (iStatus == 0)
            {
                ApiErrorException("Cad.GetPriSelections");
            }
        }

        /// <summary>
        /// Returns a named group from the project file.
        /// </summary>
        /// <param name="name">Name of group to fetch.</param>
        public static void GetProfile(string name)
        {
            MCad.CadClearErrors();
            // Only success or failure is checked here. This wrapper hands nothing back to the
            // caller.
            int iStatus = MCad.CadGetProfileW(name);
            if (iStatus == 0)
            {
                ApiErrorException("Cad.GetProfile");
            }
        }

        /// <summary>
        /// Returns the current height and width of the file that was imported for rendering.
        /// </summary>
        /// <param name="width">Current width of file.</param>
        /// <param name="height">Current height of file.</param>
        public static void GetRenderFileSize(out int width, out int height)
        {
            MCad.CadClearErrors();
            // The width and height come from the native call unchanged. Only the status decides
            // whether an error is raised.
            int iStatus = MCad.CadGetRenderFileSize(out width, out height);
            if (iStatus == 0)
            {
                ApiErrorException("Cad.GetRenderFileSize");
            }
        }

        /// <summary>
        /// Returns the current orientation of the file that was imported for rendering.
        /// </summary>
        public static RenderOrient GetRenderOrientation()
        {
            MCad.CadClearErrors();
            int iOrient = MCad.CadGetRenderOrientation();
            if (iOrient == -1)
            {
                ApiErrorException("Cad.GetRenderOrientation");
            }
            // The orientation is cast without checking that it is a defined RenderOrient member.
            // Only -1 is treated as failure.
            return (RenderOrient)iOrient;
        }

        /// <summary>
        /// Returns the current quality state of the rendered image.
        /// </summary>
        public static RenderQuality GetRenderQuality()
        {
            MCad.CadClearErrors();
            int iQuality = MCad.CadGetRenderQuality();
            if (iQuality == -1)
            {
                ApiErrorException("Cad.GetRenderQuality");
            }
            return (RenderQuality)iQuality;
        }

        /// <summary>
        /// Returns the most recent data that was read from a scan file.
        /// </summary>
        /// <param name="pointArray">The points of an outline to accept data.</param>
        /// <param name="nPoints">Element count of points array.</param>
        public static void GetScanPoly(Cad.Vector[] pointArray, int nPoints)
        {
            // GetScanPoly passes (pointer, count) to its native call, while GetSelPoly passes
            // (count, pointer). Keep each argument order as it stands.
            if (pointArray.Length < nPoints)
            {
                ApiArraySizeError("Cad.GetScanPoly", "pointArray");
            }
            MCad.CadClearErrors();
            int iStatus;
            unsafe
            {
                fixed (Vector* vp = pointArray)
                {
                    iStatus = MCad.CadGetScanPoly(vp, nPoints);
                }
            }
            if (iStatus == 0)
            {
                ApiErrorException("Cad.GetScanPoly");
            }
        }

        /// <summary>
        /// Returns the name of the selection mode from the Selection (F2) Menu.
        /// </summary>
        public static SelectionMode GetSelectMode()
        {
            MCad.CadClearErrors();
            int iMode = MCad.CadGetSelectMode();
            if (iMode == -1)
            {
                ApiErrorException("Cad.GetSelectMode");
            }
            // The mode is cast as it stands. Only -1 is treated as failure.
            return (SelectionMode)iMode;
        }

        /// <summary>
        /// Returns the selection operation that was performed as the result of a call to CadSetSelMode 
        /// with a type of Poly or RectSel.
        /// </summary>
        public static void GetSelPoly(int nPoints, Cad.Vector[] pointArray)
        {
            // Size the array from GetSelPolyNP before calling. A shorter array is rejected before
            // any native call.
            if (pointArray.Length < nPoints)
            {
                ApiArraySizeError("Cad.GetSelPoly", "pointArray");
            }
            MCad.CadClearErrors();
            int iStatus;
            unsafe
            {
                // Pinned for the native call only. Cad.Vector must stay an unmanaged struct for
                // the pointer to be taken.
                fixed (Vector* vp = pointArray)
                {
                    iStatus = MCad.CadGetSelPoly(nPoints, vp);
                }
            }
            if (iStatus == 0)
            {
                ApiErrorException("Cad.GetSelPoly");
            }
        }

        /// <summary>
        /// Returns the number of vertices in the selection polygon as returned by the CadGetSelPoly function.
        /// </summary>
        public static int GetSelPolyNP()
        {
            MCad.CadClearErrors();
            int iNp = MCad.CadGetSelPolyNP();
            // This count uses zero as its failure value, unlike the -1 used by GetPriCount and
            // GetSessionCount. A polygon with no vertices therefore goes through the error path.
            if (iNp == 0)
            {
                ApiErrorException("Cad.GetSelPolyNP");
            }
            return iNp;
        }

        /// <summary>
        /// Returns the number of sessions installed in the environment.
        /// </summary>
        public static int GetSessionCount()
        {
            MCad.CadClearErrors();
            int iCount = MCad.CadGetSessionCount();
            // Zero is a valid count when no sessions are installed. The result can size the array
            // and limit passed to GetSessionIDs.
            if (iCount == -1)
            {
                ApiErrorException("Cad.GetSessionCount");
            }
            return iCount;
        }

        /// <summary>
        /// Returns the locator IDs of all sessions that have been installed using CadInstall.
        /// </summary>
        public static int GetSessionIDs(int[] sessionIDArray, int maxSessionIDs)
        {
            if (sessionIDArray.Length < maxSessionIDs)
            {
                ApiArraySizeError("Cad.GetSessionIDs", "sessionIDArray");
            }
            MCad.CadClearErrors();
            int iStatus;
            unsafe
            {
                // Same pinning rule as GetPriLinks. At most maxSessionIDs entries are written.
                fixed (Int32* pInt = sessionIDArray)
                {
                    iStatus = MCad.CadGetSessionIDs(pInt, maxSessionIDs);
                }
            }
            if (iStatus == 0)
            {
                // Zero is a valid count when no sessions are installed. Only an error the native
                // call actually recorded is raised, so zero comes back to the caller as a plain
                // count.
                ApiErrorExceptionIfAny("Cad.GetSessionIDs");
            }
            // This is the number of IDs written. Only that many leading entries of sessionIDArray
            // hold session IDs.
            return iStatus;
        }

        /// <summary>
        /// Returns the path name of the alias used by the current set of cell library alias rules for caseName.
        /// An alias can be returned for a case or stage.
        /// </summary>
        public static void GetSetAlias(AliasName aliasType, out string nameOfAlias)
        {
            StringBuilder szAlias = new StringBuilder(WIN_MAX_PATH);
            int iStatus;
            bool bResize;
            
            do
            {
                bResize = true;
                MCad.CadClearErrors();
                // aliasType is sent again on every pass, so a repeat after a resize asks for the
                // same alias.
                iStatus = MCad.CadGetSetAliasWF(aliasType, szAlias, szAlias.Capacity);
                if (iStatus == 0)
                {
                    ApiErrorException("Cad.GetSetAlias");
                }
                if (szAlias.Length >= szAlias.Capacity - 1)
                {
                    szAlias.Capacity = 2 * szAlias.Capacity;
                    bResize = false;
                }
            }
            while (!bResize);

            nameOfAlias = szAlias.ToString();
        }

        /// <summary>
        /// Returns the angle units type.
        /// </summary>
        /// <param name="units">Rendering for angle input or output.</param>
        /// <returns>The set value of the angular data.</returns>
        public static int GetSetAngle(out string units)
        {
            // Starts at 128 characters. Longer unit text is handled by the doubling loop below.
            StringBuilder szUnits = new StringBuilder(128);
            int iStatus;
            bool bResize;

            do
            {
                bResize = true;
                MCad.CadClearErrors();
                iStatus = MCad.CadGetSetAngleWF(szUnits, szUnits.Capacity);
                // This call signals failure with -1 rather than 0, because the status doubles as
                // the angular setting the method returns. Zero and positive values pass through
                // unchanged.
                if (iStatus == -1)
                {
                    ApiErrorException("Cad.GetSetAngle");
                }
                if (szUnits.Length >= szUnits.Capacity - 1)
                {
                    // Example: the buffer starts at 128. A 127-character result doubles it to 256
                    // and the call is repeated. That repeat also refreshes the status the method
                    // returns.
                    szUnits.Capacity = 2 * szUnits.Capacity;
                    bResize = false;
                }
            }
            while (!bResize);

            units = szUnits.ToString();
            // The value returned is the status from the final pass, the one made with a buffer
            // large enough for the units text.
            return iStatus;
        }

        /// <summary>
        /// Returns the set axes for rotating and scaling.
        /// </summary>
        public static void GetSetAxes(out Cad.Axes axes)
        {
            MCad.CadClearErrors();
            int iStatus = MCad.CadGetSetAxes(out axes);
            if (iStatus == 0)
            {
                ApiErrorException("Cad.GetSetAxes");
            }
        }

        /// <summary>
        /// Returns the current axes rotation angles.
        /// </summary>
        public static void GetSetAxesAngle(out Cad.Vector orient)
        {
            MCad.CadClearErrors();
            int iStatus = MCad.CadGetSetAxesAngle(out orient);
            if (iStatus == 0)
            {
                ApiErrorException("Cad.GetSetAxesAngle");
            }
        }

        /// <summary>
        /// Returns the current position of the set axes origin.
        /// </summary>
        public static void GetSetAxesOrg(out Cad.Vector org)
        {
            MCad.CadClearErrors();
            int iStatus = MCad.CadGetSetAxesOrg(out org);
            if (iStatus == 0)
            {
                ApiErrorException("Cad.GetSetAxesOrg");
            }
        }

        /// <summary>
        /// Returns the current axes scaling factor.
        /// </summary>
        public static void GetSetAxesScale(out double axesScale)
        {
            MCad.CadClearErrors();
            // The scale is taken as the native call sets it. Only the status is checked.
            int iStatus = MCad.CadGetSetAxesScale(out axesScale);
            if (iStatus == 0)
            {
                ApiErrorException("Cad.GetSetAxesScale");
            }
        }

        /// <summary>
        /// Returns the current visibility status of the set axes.
        /// </summary>
        public static bool GetSetAxesShow()
        {
            MCad.CadClearErrors();
            int iShow = MCad.CadGetSetAxesShow();
            if (iShow == -1)
            {
                ApiErrorException("Cad.GetSetAxesShow");
            }
            // -1 is the failure value. Any other non-zero value means the axes are shown.
            return (iShow != 0);
        }

        /// <summary>
        /// Returns the character cell style.
        /// </summary>
        public static void GetSetCharStyle(out string cstyle)
        {
            // Starts at 256 characters. Longer style names take extra passes that double the
            // buffer each time.
            StringBuilder szCstyle = new StringBuilder(256);
            int iStatus;
            bool bResize;

            do
            {
                bResize = true;
                MCad.CadClearErrors();
                iStatus = MCad.CadGetSetCharStyleWF(szCstyle, szCstyle.Capacity);
                if (iStatus == 0)
                {
                    ApiErrorException("Cad.GetSetCharStyle");
                }
                // Example for a buffer starting at 256 characters. A 255-character style gives
                // Length 255 >= 255, so the capacity becomes 512 and the style is fetched again. A
                // 254-character style is accepted on the first pass.
                if (szCstyle.Length >= szCstyle.Capacity - 1)
                {
                    szCstyle.Capacity = 2 * szCstyle.Capacity;
                    bResize = false;
                }
            }
            while (!bResize);

            cstyle = szCstyle.ToString();
        }

        /// <summary>
        /// Returns the colour currently set by the CadSetSetColour() function.
        /// </summary>
        /// <returns>Item colour code. This value is in the range [-6 ... MAX_COLOUR], where MAX_COLOUR is the number of colours in the colour table.</returns>
        public static int GetSetColour()
        {
            MCad.CadClearErrors();
            int iColour = MCad.CadGetSetColour();
            if (iColour == -1)
            {
                ApiErrorExceptionIfAny("Cad.GetSetColour");
            }
            return iColour;
        }

        /// <summary>
        /// get the "set" colour
        /// </summary>
        public static void GetSetColourEx(out int colourIndex, out int red, out int green, out int blue, out int alpha)
        {
            MCad.CadClearErrors();
            // All five components come from one native call, so the index and the red, green, blue
            // and alpha values are read together.
            int iStatus = MCad.CadGetSetColourEx(out colourIndex, out red, out green, out blue, out alpha);
            if (iStatus == 0)
            {
                ApiErrorException("Cad.GetSetColourEx");
            }
        }

        /// <summary>
        /// Returns the name of the current project directory.
        /// </summary>
        public static void GetSetData(out string project)
        {
            StringBuilder szProject = new StringBuilder(WIN_MAX_PATH);
            int iStatus;
            bool bResize;

            do
            {
                bResize = true;
                MCad.CadClearErrors();
                // Same rule. The project directory is fetched again whenever it fills all but the
                // last slot.
                iStatus = MCad.CadGetSetDataWF(szProject, szProject.Capacity);
                if (iStatus == 0)
                {
                    ApiErrorException("Cad.GetSetData");
                }
                if (szProject.Length >= szProject.Capacity - 1)
                {
                    szProject.Capacity = 2 * szProject.Capacity;
                    bResize = false;
                }
            }
            while (!bResize);

            project = szProject.ToString();
        }

        /// <summary>
        /// Returns the line style of all elements edited by the current session.
        /// </summary>
        public static void GetSetEditLineStyle(out string lstyle)
        {
            StringBuilder szLstyle = new StringBuilder(256);
            int iStatus;
            bool bResize;

            do
            {
                bResize = true;
                MCad.CadClearErrors();
                iStatus = MCad.CadGetSetEditLineStyleWF(szLstyle, szLstyle.Capacity);
                if (iStatus == 0)
                {
                    ApiErrorException("Cad.GetSetEditLineStyle");
                }
                if (szLstyle.Length >= szLstyle.Capacity - 1)
                {
                    szLstyle.Capacity = 2 * szLstyle.Capacity;
                    bResize = false;
                }
                
            }
            while (!bResize);

            lstyle = szLstyle.ToString();
        }

        /// <summary>
        /// Returns the material name of all elements edited by the current session.
        /// </summary>
        /// <param name="material">Reference to string to accept value.</param>
        public static void GetSetEditMaterial(out string material)
        {
            StringBuilder szMat = new StringBuilder(256);
            int iStatus;
            bool bResize;

            do
            {
                bResize = true;
                MCad.CadClearErrors();
                iStatus = MCad.CadGetSetEditMaterialWF(szMat, szMat.Capacity);
                if (iStatus == 0)
                {
                    ApiErrorException("Cad.GetSetEditMaterial");
                }
                if (szMat.Length >= szMat.Capacity - 1)
                {
                    szMat.Capacity = 2 * szMat.Capacity;
                    bResize = false;
                }
            }
            while (!bResize);

            material = szMat.ToString();
        }

        /// <summary>
        /// Returns the name of the colour of all elements edited by the current session.
        /// </summary>
        /// <param name="colour">The colour of the element.</param>
        public static void GetSetEditColour(out string colour)
        {
            StringBuilder szColour = new StringBuilder(256);
            int iStatus;
            bool bResize;

            do
            {
                bResize = true;
                MCad.CadClearErrors();
                iStatus = MCad.CadGetSetEditColourWF(szColour, szColour.Capacity);
                if (iStatus == 0)
                {
                    ApiErrorException("Cad.GetSetEditColour");
                }
                if (szColour.Length >= szColour.Capacity - 1)
                {
                    szColour.Capacity = 2 * szColour.Capacity;
                    bResize = false;
                }
            }
            while (!bResize);

            colour = szColour.ToString();
        }

        /// <summary>
        /// Returns the object name of all elements edited by the current session.
        /// </summary>
        public static void GetSetEditObj(out string objName)
        {
            StringBuilder szObjName = new StringBuilder(256);
            int iStatus;
            bool bResize;

            do
            {
                bResize = true;
                MCad.CadClearErrors();
                iStatus = MCad.CadGetSetEditObjWF(szObjName, szObjName.Capacity);
                if (iStatus == 0)
                {
                    ApiErrorException("Cad.GetSetEditObj");
                }
                if (szObjName.Length >= szObjName.Capacity - 1)
                {
                    szObjName.Capacity = 2 * szObjName.Capacity;
                    bResize = false;
                }
            }
            while (!bResize);

            objName = szObjName.ToString();
        }

        /// <summary>
        /// Returns the text style of all text elements edited by the current session.
        /// </summary>
        public static void GetSetEditText(out string cstyle)
        {
            StringBuilder szCStyle = new StringBuilder(256);
            int iStatus;
            bool bResize;

            do
            {
                bResize = true;
                MCad.CadClearErrors();
                iStatus = MCad.CadGetSetEditTextWF(szCStyle, szCStyle.Capacity);
                if (iStatus == 0)
                {
                    ApiErrorException("Cad.GetSetEditText");
                }
                if (szCStyle.Length >= szCStyle.Capacity - 1)
                {
                    szCStyle.Capacity = 2 * szCStyle.Capacity;
                    bResize = false;
                }
            }
            while (!bResize);

            cstyle = szCStyle.ToString();
        }
    }
}
