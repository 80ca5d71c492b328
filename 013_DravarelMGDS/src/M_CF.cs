/*
 * Declares P/Invoke entry points into a native filer library; every one returns an int and
 * marshals strings as UTF-16. Open-style calls yield an int that later calls take as fileID, dbid
 * or query handle, and each such group has a matching Close call. Text comes back through
 * caller-supplied StringBuilder buffers, usually with their size passed alongside. The database
 * queries follow a cursor pattern: open a query, move to a record, read or change that record's
 * fields, then close. RECT carries a System.Drawing rectangle into the metafile calls in Win32
 * field order.
 */
using System;
using System.Runtime.InteropServices;
using System.Text;

namespace Dravarel.MGDS {
    
    /// <summary>
    /// Holds only static extern declarations, so every member is a direct call into the native
    /// library.
    /// </summary>
    class M_CF {
        /// <summary>
        /// The metafile functions differ in how the source is named (open file and links, project
        /// or window file paths, layer link, document and window names); each also takes mfname and
        /// a RECT passed by pointer as input, and returns a native handle through hMeta as a raw
        /// IntPtr.
        /// </summary>
        [DllImport("mgdsfiler11.dll",CharSet=CharSet.Unicode)]
        public static extern int CFGetObjectMetaFileW(int fileID,int layLink,int objLink,string mfname
                                    ,[In] ref RECT mfRect,out IntPtr hMeta);
        /// <summary>
        /// layFilter and objFilter are passed as plain strings; how they are matched is decided by
        /// the native library.
        /// </summary>
        [DllImport("mgdsfiler11.dll",CharSet=CharSet.Unicode)]
        public static extern int CFGetManFileMetaFileW(string filename,string mfname,string layFilter,string objFilter
                                    ,[In] ref RECT mfRect,out IntPtr hMeta);
        [DllImport("mgdsfiler11.dll",CharSet=CharSet.Unicode)]
        public static extern int CFGetWndFileMetaFileW(string prjdir,string filename,string mfname
                                    ,string layFilter,string objFilter,[In] ref RECT mfRect,out IntPtr hMeta);
        [DllImport("mgdsfiler11.dll",CharSet=CharSet.Unicode)]
        public static extern int CFGetLyrFileMetaFileW(string prjdir,int layLink,string mfname
                                    ,string objFilter,[In] ref RECT mfRect,out IntPtr hMeta);
        [DllImport("mgdsfiler11.dll",CharSet=CharSet.Unicode)]
        public static extern int CFGetLyrFilenameMetaFileW(string filename,string mfname,string objFilter
                                    ,[In] ref RECT mfRect,out IntPtr hMeta);
        [DllImport("mgdsfiler11.dll",CharSet=CharSet.Unicode)]
        public static extern int CFGetWindowMetaFileW(string docname,string wndname,string mfname
                                    ,[In] ref RECT mfRect,out IntPtr hMeta);
        
        // shared functions
        
        [DllImport("mgdsfiler11.dll",CharSet=CharSet.Unicode)]
        public static extern int CFInitialise();
        /// <summary>
        /// CFInitialise and CFShutdown take no arguments, so whatever state they set up or release
        /// is held inside the native library.
        /// </summary>
        [DllImport("mgdsfiler11.dll",CharSet=CharSet.Unicode)]
        public static extern int CFShutdown();
        
        // project functions

        [DllImport("mgdsfiler11.dll",CharSet=CharSet.Unicode)]
        public static extern int CFOpenManFileW(string manFileName);
        /// <summary>
        /// Takes the int returned by CFOpenManFileW as fileID.
        /// </summary>
        [DllImport("mgdsfiler11.dll",CharSet=CharSet.Unicode)]
        public static extern int CFCloseManFile(int fileID);
        
        /// <summary>
        /// Neither buffer has a size argument, so each StringBuilder must already have capacity for
        /// the longest name the native side may write. layLink and objLink are ref, so the caller's
        /// current values are sent in as well as read back.
        /// </summary>
        [DllImport("mgdsfiler11.dll",CharSet=CharSet.Unicode)]
        public static extern int CFFindFirstObjectWF(int fileID,FindObject flags
                                    ,StringBuilder layName_sb,ref int layLink,StringBuilder objName_sb,ref int objLink);
        /// <summary>
        /// Unlike CFFindFirstObjectWF, the links here are out, so no input value is marshalled for
        /// them and they need no initialising.
        /// </summary>
        [DllImport("mgdsfiler11.dll",CharSet=CharSet.Unicode)]
        public static extern int CFFindNextObjectWF(int fileID
                                    ,StringBuilder layName_sb,out int layLink,StringBuilder objName_sb,out int objLink);
        [DllImport("mgdsfiler11.dll",CharSet=CharSet.Unicode)]
        public static extern int CFFindFirstPrjLayerW(string dbName,string layName
                                    ,string mnem,string mnemval);
        /// <summary>
        /// CFFindNextPrjLayer takes no arguments, so the criteria given to CFFindFirstPrjLayerW
        /// must be kept by the native library between calls.
        /// </summary>
        [DllImport("mgdsfiler11.dll",CharSet=CharSet.Unicode)]
        public static extern int CFFindNextPrjLayer();
        /// <summary>
        /// dbName is passed as a string here, unlike the int dbid the manager database calls take.
        /// </summary>
        [DllImport("mgdsfiler11.dll",CharSet=CharSet.Unicode)]
        public static extern int CFIsLayerOwnedW(string dbName,int llink);
        
        // window file functions

        [DllImport("mgdsfiler11.dll",CharSet=CharSet.Unicode)]
        public static extern int CFOpenWndFileW(string wndFileName);
        /// <summary>
        /// Releases a fileID from CFOpenWndFileW; window and project files have separate Close
        /// calls.
        /// </summary>
        [DllImport("mgdsfiler11.dll",CharSet=CharSet.Unicode)]
        public static extern int CFCloseWndFile(int fileID);

        /// <summary>
        /// Each phase comes back as a link and a label; phaseLabel_max should not exceed the
        /// StringBuilder's capacity, or the native side could write past the marshalled buffer.
        /// </summary>
        [DllImport("mgdsfiler11.dll",CharSet=CharSet.Unicode)]
        public static extern int CFGetWndPhaseFirstWF(int fileID,out int llink,StringBuilder phaseLabel_sb,int phaseLabel_max);
        [DllImport("mgdsfiler11.dll",CharSet=CharSet.Unicode)]
        public static extern int CFGetWndPhaseNextWF(int fileID,out int llink,StringBuilder phaseLabel_sb,int phaseLabel_max);

        /// <summary>
        /// Functions with a _max argument fill a caller StringBuilder, which CharSet.Unicode
        /// marshals as a UTF-16 character buffer.
        /// </summary>
        [DllImport("mgdsfiler11.dll",CharSet=CharSet.Unicode)]
        public static extern int CFGetLayerNameFromLinkWF(string dbName,int llink
                                    ,StringBuilder layName_sb,int layName_max);
        [DllImport("mgdsfiler11.dll",CharSet=CharSet.Unicode)]
        public static extern int CFGetLayerLabelFromLinkWF(string dbName,int llink
                                    ,StringBuilder layLabel_sb,int layLabel_max);
        /// <summary>
        /// Takes the window file name rather than a fileID, so no handle from CFOpenWndFileW is
        /// involved.
        /// </summary>
        [DllImport("mgdsfiler11.dll",CharSet=CharSet.Unicode)]
        public static extern int CFGetWndLabelWF(string wndFile,StringBuilder wndLabel_sb,int wndLabel_max);
        
        // manager database functions

        [DllImport("mgdsfiler11.dll",CharSet=CharSet.Unicode)]
        public static extern int CFDBCreateW(string dbFilename,string dwVersion,string dbDescription);
        /// <summary>
        /// Returns the dbid that the CFDB and CFQ functions take; CFDBClose releases it.
        /// </summary>
        [DllImport("mgdsfiler11.dll",CharSet=CharSet.Unicode)]
        public static extern int CFDBOpenW(string dbFilename);
        [DllImport("mgdsfiler11.dll",CharSet=CharSet.Unicode)]
        public static extern int CFDBClose(int dbid);
        
        /// <summary>
        /// The bool parameters use default marshalling, a 4-byte Win32 BOOL, and the same three
        /// range values are written back by CFDBSystemRangeSet.
        /// </summary>
        [DllImport("mgdsfiler11.dll",CharSet=CharSet.Unicode)]
        public static extern int CFDBSystemRangeGet(int dbid,out int startLink,out int endLink,out bool inEffect);
        [DllImport("mgdsfiler11.dll",CharSet=CharSet.Unicode)]
        public static extern int CFDBSystemRangeSet(int dbid,int startLink,int endLink,bool inEffect);
        [DllImport("mgdsfiler11.dll",CharSet=CharSet.Unicode)]
        public static extern int CFDBSystemNextLinkGet(int dbid,out int nextLink);
        /// <summary>
        /// Version, description, search path and GUID reads all use the buffer-plus-_max pattern;
        /// their Set counterparts take a plain string.
        /// </summary>
        [DllImport("mgdsfiler11.dll",CharSet=CharSet.Unicode)]
        public static extern int CFDBSystemVersionGetWF(int dbid,StringBuilder dbVersion_sb,int dbVersion_max);
        [DllImport("mgdsfiler11.dll",CharSet=CharSet.Unicode)]
        public static extern int CFDBSystemDescriptionGetWF(int dbid,StringBuilder dbDescription_sb,int dbDescription_max);
        [DllImport("mgdsfiler11.dll",CharSet=CharSet.Unicode)]
        public static extern int CFDBSystemDescriptionSetW(int dbid,string dbDescription);
        [DllImport("mgdsfiler11.dll",CharSet=CharSet.Unicode)]
        public static extern int CFDBSystemSearchPathGetWF(int dbid,StringBuilder dbSearchPath_sb,int dbSearchPath_max);
        [DllImport("mgdsfiler11.dll",CharSet=CharSet.Unicode)]
        public static extern int CFDBSystemSearchPathSetW(int dbid,string dbSearchPath);
        [DllImport("mgdsfiler11.dll",CharSet=CharSet.Unicode)]
        public static extern int CFDBSystemGUIDGetWF(int dbid,StringBuilder dbGuid_sb,int dbGuid_max);
        /// <summary>
        /// The origin is three doubles read through out parameters and written by
        /// CFDBSystemOriginSet in the same x, y, z order.
        /// </summary>
        [DllImport("mgdsfiler11.dll",CharSet=CharSet.Unicode)]
        public static extern int CFDBSystemOriginGet(int dbid,out double orgx,out double orgy,out double orgz);
        [DllImport("mgdsfiler11.dll",CharSet=CharSet.Unicode)]
        public static extern int CFDBSystemOriginSet(int dbid,double orgx,double orgy,double orgz);
        
        /// <summary>
        /// The AliasName value also selects the alias kind in CFDBAliasDerefWF and CFQAliasOpenW.
        /// </summary>
        [DllImport("mgdsfiler11.dll",CharSet=CharSet.Unicode)]
        public static extern int CFDBAliasAddW(int dbid,string aliasName,AliasName aliasType
                            ,bool expandable,string physical);
        /// <summary>
        /// Returns the expandable flag through out and the physical value in the buffer, bounded by
        /// physical_max.
        /// </summary>
        [DllImport("mgdsfiler11.dll",CharSet=CharSet.Unicode)]
        public static extern int CFDBAliasDerefWF(int dbid,string aliasName,AliasName aliasType
                            ,out bool expandable,StringBuilder physical_sb,int physical_max);
        /// <summary>
        /// Resolves fileName using the database given by dbid and writes the result into
        /// physical_sb.
        /// </summary>
        [DllImport("mgdsfiler11.dll",CharSet=CharSet.Unicode)]
        public static extern int CFDBMakeAbsoluteWF(int dbid,string fileName
                            ,StringBuilder physical_sb,int physical_max);
        
        /// <summary>
        /// Opens a link query; the result is the linkQuery handle each CFQLink call below takes and
        /// CFQLinkClose releases.
        /// </summary>
        [DllImport("mgdsfiler11.dll",CharSet=CharSet.Unicode)]
        public static extern int CFQLinkOpen(int dbid,bool isReadOnly);
        [DllImport("mgdsfiler11.dll",CharSet=CharSet.Unicode)]
        public static extern int CFQLinkClose(int linkQuery);
        /// <summary>
        /// Link query getters address a record directly by layLink, not by a cursor position.
        /// </summary>
        [DllImport("mgdsfiler11.dll",CharSet=CharSet.Unicode)]
        public static extern int CFQLinkHasEntry(int linkQuery,int layLink);
        [DllImport("mgdsfiler11.dll",CharSet=CharSet.Unicode)]
        public static extern int CFQLinkGetNameWF(int linkQuery,int layLink,StringBuilder layName_sb,int layName_max);
        [DllImport("mgdsfiler11.dll",CharSet=CharSet.Unicode)]
        public static extern int CFQLinkGetFolderWF(int linkQuery,int layLink,StringBuilder folder_sb,int folder_max);
        /// <summary>
        /// Two output buffers, each bounded by its own _max argument.
        /// </summary>
        [DllImport("mgdsfiler11.dll",CharSet=CharSet.Unicode)]
        public static extern int CFQLinkGetAliasWF(int linkQuery,int layLink,StringBuilder aliasName_sb,int aliasName_max
                                    ,StringBuilder relPath_sb,int relPath_max);
        [DllImport("mgdsfiler11.dll",CharSet=CharSet.Unicode)]
        public static extern int CFQLinkSetAliasW(int linkQuery,int layLink,string aliasName,string relPath);
        [DllImport("mgdsfiler11.dll",CharSet=CharSet.Unicode)]
        public static extern int CFQLinkGetExtent(int linkQuery,int layLink
                                    ,out double loX,out double loY,out double hiX,out double hiY);
        /// <summary>
        /// Dates come back as a double whose encoding is decided by the native library.
        /// </summary>
        [DllImport("mgdsfiler11.dll",CharSet=CharSet.Unicode)]
        public static extern int CFQLinkGetModifiedDate(int linkQuery,int layLink,out double modified);
        [DllImport("mgdsfiler11.dll",CharSet=CharSet.Unicode)]
        public static extern int CFQLinkGetCreationDate(int linkQuery,int layLink,out double modified);
        [DllImport("mgdsfiler11.dll",CharSet=CharSet.Unicode)]
        public static extern int CFQLinkGetSize(int linkQuery,int layLink,out int size);

        /// <summary>
        /// Opens a layer query filtered by layer and alias strings; the returned layQuery is the
        /// cursor the Move and Get calls below work on.
        /// </summary>
        [DllImport("mgdsfiler11.dll",CharSet=CharSet.Unicode)]
        public static extern int CFQLayerOpenW(int dbid,bool isReadOnly,string layFilter,string aliasFilter);
        [DllImport("mgdsfiler11.dll",CharSet=CharSet.Unicode)]
        public static extern int CFQLayerClose(int layQuery);
        /// <summary>
        /// Layer getters take only layQuery, so which record they read is set by the preceding Move
        /// calls.
        /// </summary>
        [DllImport("mgdsfiler11.dll",CharSet=CharSet.Unicode)]
        public static extern int CFQLayerHasCurrentRecord(int layQuery);
        [DllImport("mgdsfiler11.dll",CharSet=CharSet.Unicode)]
        public static extern int CFQLayerMoveFirst(int layQuery);
        [DllImport("mgdsfiler11.dll",CharSet=CharSet.Unicode)]
        public static extern int CFQLayerMoveLast(int layQuery);
        [DllImport("mgdsfiler11.dll",CharSet=CharSet.Unicode)]
        public static extern int CFQLayerMoveNext(int layQuery);
        [DllImport("mgdsfiler11.dll",CharSet=CharSet.Unicode)]
        public static extern int CFQLayerMovePrev(int layQuery);
        [DllImport("mgdsfiler11.dll",CharSet=CharSet.Unicode)]
        public static extern int CFQLayerGetLinkNumber(int layQuery,out int layLink);
        [DllImport("mgdsfiler11.dll",CharSet=CharSet.Unicode)]
        public static extern int CFQLayerGetNameWF(int layQuery,StringBuilder layName_sb,int layName_max);
        [DllImport("mgdsfiler11.dll",CharSet=CharSet.Unicode)]
        public static extern int CFQLayerGetFolderWF(int layQuery,StringBuilder folder_sb,int folder_max);
        [DllImport("mgdsfiler11.dll",CharSet=CharSet.Unicode)]
        public static extern int CFQLayerGetAliasWF(int layQuery,StringBuilder aliasName_sb,int aliasName_max
                                    ,StringBuilder relPath_sb,int relPath_max);
        /// <summary>
        /// Writes the alias and relative path for the current record, the reverse of
        /// CFQLayerGetAliasWF.
        /// </summary>
        [DllImport("mgdsfiler11.dll",CharSet=CharSet.Unicode)]
        public static extern int CFQLayerSetAliasW(int layQuery,string aliasName,string relPath);
        [DllImport("mgdsfiler11.dll",CharSet=CharSet.Unicode)]
        public static extern int CFQLayerGetExtent(int layQuery,out double loX,out double loY,out double hiX,out double hiY);
        [DllImport("mgdsfiler11.dll",CharSet=CharSet.Unicode)]
        public static extern int CFQLayerGetModifiedDate(int layQuery,out double modified);
        [DllImport("mgdsfiler11.dll",CharSet=CharSet.Unicode)]
        public static extern int CFQLayerGetCreationDate(int layQuery,out double modified);
        [DllImport("mgdsfiler11.dll",CharSet=CharSet.Unicode)]
        public static extern int CFQLayerGetSize(int layQuery,out int size);

        /// <summary>
        /// Alias queries use the same cursor pattern as layer queries, filtered by name and alias
        /// type.
        /// </summary>
        [DllImport("mgdsfiler11.dll",CharSet=CharSet.Unicode)]
        public static extern int CFQAliasOpenW(int dbid,bool isReadOnly,string aliasFilter,AliasName aliasType);
        [DllImport("mgdsfiler11.dll",CharSet=CharSet.Unicode)]
        public static extern int CFQAliasClose(int aliasQuery);
        /// <summary>
        /// Takes only the query handle, so it acts on the alias at the current cursor position.
        /// </summary>
        [DllImport("mgdsfiler11.dll",CharSet=CharSet.Unicode)]
        public static extern int CFQAliasRemove(int aliasQuery);
        [DllImport("mgdsfiler11.dll",CharSet=CharSet.Unicode)]
        public static extern int CFQAliasHasCurrentRecord(int aliasQuery);
        [DllImport("mgdsfiler11.dll",CharSet=CharSet.Unicode)]
        public static extern int CFQAliasMoveFirst(int aliasQuery);
        [DllImport("mgdsfiler11.dll",CharSet=CharSet.Unicode)]
        public static extern int CFQAliasMoveLast(int aliasQuery);
        [DllImport("mgdsfiler11.dll",CharSet=CharSet.Unicode)]
        public static extern int CFQAliasMoveNext(int aliasQuery);
        [DllImport("mgdsfiler11.dll",CharSet=CharSet.Unicode)]
        public static extern int CFQAliasMovePrev(int aliasQuery);
        [DllImport("mgdsfiler11.dll",CharSet=CharSet.Unicode)]
        public static extern int CFQAliasGetNameWF(int aliasQuery,StringBuilder aliasName_sb,int aliasName_max);
        [DllImport("mgdsfiler11.dll",CharSet=CharSet.Unicode)]
        public static extern int CFQAliasSetNameW(int aliasQuery,string aliasName);
        [DllImport("mgdsfiler11.dll",CharSet=CharSet.Unicode)]
        public static extern int CFQAliasGetPathWF(int aliasQuery,StringBuilder path_sb,int path_max);
        [DllImport("mgdsfiler11.dll",CharSet=CharSet.Unicode)]
        public static extern int CFQAliasSetPathW(int aliasQuery,string path);
        /// <summary>
        /// expandable uses the default 4-byte BOOL marshalling in both directions.
        /// </summary>
        [DllImport("mgdsfiler11.dll",CharSet=CharSet.Unicode)]
        public static extern int CFQAliasGetExpandable(int aliasQuery,out bool expandable);
        [DllImport("mgdsfiler11.dll",CharSet=CharSet.Unicode)]
        public static extern int CFQAliasSetExpandable(int aliasQuery,bool expandable);

        /// <summary>
        /// Private constructor keeps M_CF a holder for static externs only.
        /// </summary>
        private M_CF() {}
    }

    /// <summary>The Win32 RECT the metafile calls take.</summary>
    [StructLayout(LayoutKind.Sequential)]
    struct RECT {
        /// <summary>
        /// Four ints in sequential layout match the Win32 RECT field order the metafile calls take.
        /// </summary>
        public int left, top, right, bottom;
        /// <summary>
        /// Copies edges, not size: Rectangle(10, 20, 100, 50) gives left 10, top 20, right 110,
        /// bottom 70, since Right is X plus Width. The Rectangle is taken by ref, so callers must
        /// pass a variable, not a property or temporary.
        /// </summary>
        public RECT(ref System.Drawing.Rectangle r) { left = r.Left; top = r.Top; right = r.Right; bottom = r.Bottom; }
    }
}
