using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.Runtime.InteropServices;
using System.Text;
using Dravarel.MGDS;

namespace Dravarel.MGDS
{
	/// <summary>
	/// Provides a Common Format API - the Common Format API provides functions
	/// concerned with manipulating the data stored in Common Format.

	///
	/// Common Format is the name given to the main data storage and exchange
	/// format used by our applications.  It is a database format based on
	/// the following idea.
	///
	/// Different parts of a design or chart are stored in layers.  Common
	/// Format files may also contain a named window which specifies the layers
	/// that are  visible in the window, and their position and stacking-order.
	///
	/// Different parts of the information about a part of a design or chart are
	/// stored in the separate layers. One layer contains the topology; another
	/// might contain text, another chart lettering.  Common Format manages the
	/// association of information so that, when parts of a drawing are moved or
	/// otherwise changed, such auxiliary parts can be maintained in the correct
	/// place.
	///
	/// An alias is provided as a substitute for a path to a design file which
	/// may be system-specific or otherwise inconvenient. A layer is defined to be
	/// associated with an alias, and maintains a relative path to a design file.
	/// The physical filename of the design file is determined by the
	/// combination of the alias name with the path to the database stored
	/// by the alias; when an alias is not expandable, then the path is the
	/// path to the Common Format file itself.
	///
	/// Each layer is assigned a link-number at the time that it is first registered
	/// with the API. This number will remain with the layer as long as it exists, even
	/// if it is unregistered and registered again.  Layer link-numbers may be reused
	/// if they are deleted.
	///
	/// One very important special case is that of a Common Format database that is
	/// purely for the storage of topology - i.e., there is only one layer, GRAPHICS,
	/// in it. Each design file is given its own alias for this purpose, so that whenever
	/// the full path to the file changes (for example, when a design is moved from one
	/// disk drive to another) only one alias need be changed, rather than one alias per
	/// layer.
	///
	/// The CF session is identified by a session ID which is assigned by CFInitialise
	/// and should be passed to each other CF function.  The session maintains a set
	/// of extensible arrays of filenames in order to be able to refer to files conveniently
	/// by numerical indices rather than by full pathnames. Each project file, for example
	/// has a name assigned at the time that the file is first loaded during the
	/// session. In order to refer to the file elsewhere, a system name can be used.
	/// Each project file has two numerical indices: the first indexes the array of
	/// names defined for the system, then the second indexes the a further array of
	/// that array of names. Thus, if the names of the three project files are:

	///
	/// FILE0.PRJ
	/// FILE1.PRJ
	/// FILE2.PRJ

	/// And the system names are:

	/// SYSTEM0
	/// SYSTEM1

	/// Then the files and the system may be referred to as follows:

	/// File 0 = FILE0.PRJ = [0/0]
	/// File 1 = FILE1.PRJ = [0/1]
	/// File 2 = FILE2.PRJ = [0/2]
	/// System 0 = [0/..], System 1 = [1/..]

	/// Thus the security system which must be manipulated independently can be
	/// ignored and the merged view presented.

	/// </summary>
	public class CF
	{
		/// <summary>
		/// General Common Format API Exception. 
		/// </summary>
		public class CFException : ApiException
		{
			/// <summary>
			/// Internal so that only this assembly raises it; callers catch it and read ApiFunction
			/// to learn which wrapper failed.
			/// </summary>
			internal CFException(string msg, string fn) : base(msg,fn){}
		}

		const int MB_MAX_LEN = 5;

		/* Maximum Length of Liblink file record */

		const int LAYER_NAME_BUFSIZE = 1281;
		const int MAX_LAYER_NAME =  256;		/* Maximum length of layer name */
		const int MAX_LABEL_LENGTH = 128;		/* Maximum object label length */
		const int OBJECT_NAME_BUFSIZE = 1281;

		const int WIN_MAX_PATH = 261;

		/// <summary>
		/// Private constructor: CF is a static facade over the native session and is never
		/// instantiated.
		/// </summary>
		private CF(){}

		/// <summary>
		/// Every failure path goes through here, so all CF errors carry the same fixed message id
		/// and differ only in the wrapper name passed as fn. The method always throws, so code
		/// after a call to it never runs on failure.
		/// </summary>
		private static void ApiErrorException(string fn)
		{
			// The message text comes from VelvovoMessage; no per-call error detail is captured, so
			// ErrorOccurred on these exceptions always returns false.
			throw new CFException(VelvovoMessage.velvovoMsg(VelvovoMessage.IDS_VELVOVO_CADFILER_APP_ERROR),fn);
		}

		#region "Graphics" 		
		/// <summary>
		/// CFGetObjectMetafile - gets a Windows Metafile containing the drawing
		/// elements for the passed object. The metafile extent is the rectangular
		/// area defined by the object. The Metafile is DC dependent. The metafile
		/// is placeable and in inch metric.
		/// The file is opened by the API, the select object drawing elements read
		/// and written to the metafile.
		/// As the API destroys the original metafile when it is finished the
		/// Metafile.GetMetafileHeader function will not succeed. 
		/// </summary>
		/// <param name="fileID">Project file ID</param>
		/// <param name="layLink">Layer containing the object</param>
		/// <param name="objLink">Object link number</param>
		/// <param name="mfname">Name of the metafile to contain the graphics data</param>
		/// <param name="mfRect">Defines the parts of the object's drawing elements that should useful for the metafile</param>
		/// <param name="hMeta">Returned value representing the API written metafile</param>
		public static void GetObjectMetaFile(int fileID,int layLink, int objLink, string mfname, 
			 Rectangle mfRect, out Metafile hMeta) 
		{
			// The native call takes a Win32 RECT, so the managed Rectangle is converted first;
			// mfRect itself is still used below for the header.
			RECT r = new RECT(ref mfRect);

			IntPtr hmf;

			// A zero return means failure; the out handle is not used in that case because the
			// throw below leaves the method.
			int ret = M_CF.CFGetObjectMetaFileW( fileID, layLink, objLink, mfname, ref r, out hmf );

			if( ret == 0 )
			{
				CF.ApiErrorException("CF.GetObjectMetaFile");
			}
			// The native call hands back a bare metafile handle, so a placeable header is built
			// here to give GDI+ the bounds and scale it cannot read from the handle.
			System.Drawing.Imaging.WmfPlaceableFileHeader pfh;
			pfh = new System.Drawing.Imaging.WmfPlaceableFileHeader();

			// Each bound is cast to short because the placeable header stores 16-bit values;
			// rectangle coordinates must lie within -32768..32767 or they wrap.
			pfh.BboxLeft = (short)mfRect.Left;
			pfh.BboxBottom = (short)mfRect.Bottom;
			pfh.BboxRight = (short)mfRect.Right;
			pfh.BboxTop = (short)mfRect.Top;
			// Inch is logical units per inch: with 1440, a rectangle 2880 units wide renders as 2
			// inches.
			pfh.Inch = (short)1440;

			// The returned Metafile owns the handle from here on; callers should dispose it when
			// done.
			hMeta = new Metafile(hmf,pfh,true);

		} // GetObjectMetaFile

		/// <summary>
		/// CFGetManFileMetaFile - gets a Windows Metafile containing all the
		/// graphical objects in a map-file. The metafile is DC dependent The metafile is 
		/// placeable and in inch metric. As the API destroys the
		/// original metafile when it is finished the Metafile.GetMetafileHeader function will 
		/// not succeed. 
		/// </summary>
		/// <param name="filename">Name of the file to reference (no path)</param>
		/// <param name="mfname">Name of the metafile to create</param>
		/// <param name="layFilter">Filter specification for layer names</param>
		/// <param name="objFilter">Filter specification for object names</param>
		/// <param name="mfRect">Defines the parts of the design that should be useful for the metafile</param>
		/// <param name="hMeta">Returned value representing the API written metafile</param>
		public static void GetManFileMetaFile(string filename, string mfname, string layFilter, 
			string objFilter, Rectangle mfRect, out Metafile hMeta)
		{
			// Same conversion as GetObjectMetaFile: RECT for the native side, mfRect kept for the
			// header bounds.
			RECT r = new RECT(ref mfRect);

			IntPtr hmf;

   			// Non-zero means success; only then is hmf a usable handle.
   			int ret = M_CF.CFGetManFileMetaFileW(  
				filename,                            
				mfname,
				layFilter,
				objFilter, 
				ref r, 
				out hmf);

			if( ret==0 )
			{
				CF.ApiErrorException("CF.GetManFileMetaFile");
			}

			// Header built from the caller's rectangle, not from anything the native side reports,
			// so the bounds are exactly what was requested.
			System.Drawing.Imaging.WmfPlaceableFileHeader pfh;
			pfh = new System.Drawing.Imaging.WmfPlaceableFileHeader();

			// 16-bit fields: coordinates outside the short range wrap when cast.
			pfh.BboxLeft = (short)mfRect.Left;
			pfh.BboxBottom = (short)mfRect.Bottom;
			pfh.BboxRight = (short)mfRect.Right;
			pfh.BboxTop = (short)mfRect.Top;
			// 1440 units per inch, the same scale as every other metafile wrapper in this class.
			pfh.Inch = (short)1440;
			
			hMeta = new Metafile(hmf,pfh,true);

		} // GetManFileMetaFile

		/// <summary>
		/// CFGetWndFileMetaFile - gets a Windows Metafile containing all the
		/// graphical objects in a named window. The metafile is DC dependent The metafile is 
		/// placeable and in inch metric. As the API destroys the
		/// original metafile when it is finished the Metafile.GetMetafileHeader function will 
		/// not succeed. 
		/// </summary>
		/// <param name="prjdir">Name of the directory containing the project files (or empty string)</param>
		/// <param name="filename">Name of the file to reference (no path)</param>
		/// <param name="mfname">Name of the metafile to create</param>
		/// <param name="layFilter">Filter specification for layer names</param>
		/// <param name="objFilter">Filter specification for object names</param>
		/// <param name="mfRect">Defines the parts of the design that should be useful for the metafile</param>
		/// <param name="hMeta">Returned value representing the API written metafile</param>
		public static void GetWndFileMetaFile(string prjdir, string filename, string mfname, 
			string layFilter, string objFilter, Rectangle mfRect, out Metafile hMeta)
		{
			// Converted before the call because the native side takes the rectangle by reference.
			RECT r = new RECT(ref mfRect);

			IntPtr hmf;

			// prjdir may be an empty string, per the parameter description; it is passed through
			// unchanged.
			int ret = M_CF.CFGetWndFileMetaFileW(  
				prjdir, 
				filename,                            
				mfname,
				layFilter,
				objFilter, 
				ref r, 
				out hmf);

			if( ret==0 )
			{
				CF.ApiErrorException("CF.GetWndFileMetaFile");
			}

			// Placeable header filled from mfRect so GDI+ knows the metafile's extent and scale.
			System.Drawing.Imaging.WmfPlaceableFileHeader pfh;
			pfh = new System.Drawing.Imaging.WmfPlaceableFileHeader();

			// Values must fit a short; larger coordinates wrap silently.
			pfh.BboxLeft = (short)mfRect.Left;
			pfh.BboxBottom = (short)mfRect.Bottom;
			pfh.BboxRight = (short)mfRect.Right;
			pfh.BboxTop = (short)mfRect.Top;
			// 1440 logical units per inch; a 1440 by 720 rectangle is 1 inch by half an inch.
			pfh.Inch = (short)1440;
			
			hMeta = new Metafile(hmf,pfh,true);

		} // GetWndFileMetaFile

		/// <summary>
		/// CFGetLyrFileMetaFile - gets a Windows Metafile containing all the
		/// graphical objects in a named layer. The metafile is DC dependent The metafile is 
		/// placeable and in inch metric. As the API destroys the
		/// original metafile when it is finished the Metafile.GetMetafileHeader function will 
		/// not succeed. 
		/// </summary>
		/// <param name="prjdir">Name of the directory containing the project files (or empty string)</param>
		/// <param name="layLink">Layer containing the object</param>
		/// <param name="mfname">Name of the metafile to create</param>
		/// <param name="objFilter">Filter specification for object names</param>
		/// <param name="mfRect">Defines the parts of the design that should be useful for the metafile</param>
		/// <param name="hMeta">Returned value representing the API written metafile</param>
		public static void GetLyrFileMetaFile(string prjdir, int layLink, string mfname, 
			 string objFilter, Rectangle mfRect, out Metafile hMeta)
		{
			// The RECT copy goes to the native call; mfRect supplies the header below.
			RECT r = new RECT(ref mfRect);

			IntPtr hmf;

			// The layer is chosen by link number here, not by a name filter.
			int ret = M_CF.CFGetLyrFileMetaFileW(  
				prjdir,
				layLink,
				mfname,
				objFilter, 
				ref r, 
				out hmf);

			if( ret==0 )
			{
				CF.ApiErrorException("CF.GetLyrFileMetaFile");
			}

			// Header bounds and scale are set from the caller's rectangle, as in the other
			// metafile wrappers.
			System.Drawing.Imaging.WmfPlaceableFileHeader pfh;
			pfh = new System.Drawing.Imaging.WmfPlaceableFileHeader();

			// Each coordinate is narrowed to 16 bits for the placeable header.
			pfh.BboxLeft = (short)mfRect.Left;
			pfh.BboxBottom = (short)mfRect.Bottom;
			pfh.BboxRight = (short)mfRect.Right;
			pfh.BboxTop = (short)mfRect.Top;
			// 1440 units per inch.
			pfh.Inch = (short)1440;

			hMeta = new Metafile(hmf,pfh,true);

		} // GetLyrFileMetaFile

		/// <summary>
		/// CFGetLyrFilenameMetaFile - gets a Windows Metafile containing all the
		/// graphical objects in a design only file. The metafile is DC dependent The
		/// metafile is placeable and in inch metric.As the API destroys the
		/// original metafile when it is finished the Metafile.GetMetafileHeader function will 
		/// not succeed. 		
		/// </summary>
		/// <param name="filename">Name of the file to reference (no path)</param>
		/// <param name="mfname">Name of the metafile to create</param>
		/// <param name="objFilter">Filter specification for object names</param>
		/// <param name="mfRect">Defines the parts of the design that should be useful for the metafile</param>
		/// <param name="hMeta">Returned value representing the API written metafile</param>
		public static void GetLyrFilenameMetaFile(string filename, string mfname, 
			string objFilter, Rectangle mfRect, out Metafile hMeta)
		{
			// Same pattern as the other metafile wrappers: RECT for the call, Rectangle for the
			// header.
			RECT r = new RECT(ref mfRect);

			IntPtr hmf;

			// Only an object filter applies here; there is no layer filter argument.
			int ret = M_CF.CFGetLyrFilenameMetaFileW(  
				filename,                            
				mfname,
				objFilter, 
				ref r, 
				out hmf);

			if( ret==0 )
			{
				ApiErrorException("CF.GetLyrFilenameMetaFile");
			}

			// Placeable header derived from mfRect, not from the native result.
			System.Drawing.Imaging.WmfPlaceableFileHeader pfh;
			pfh = new System.Drawing.Imaging.WmfPlaceableFileHeader();

			// Coordinates are cast to short; keep them within the 16-bit range.
			pfh.BboxLeft = (short)mfRect.Left;
			pfh.BboxBottom = (short)mfRect.Bottom;
			pfh.BboxRight = (short)mfRect.Right;
			pfh.BboxTop = (short)mfRect.Top;
			// 1440 logical units per inch.
			pfh.Inch = (short)1440;
			
			hMeta = new Metafile(hmf,pfh,true);

		} // GetLyrFilenameMetaFile

		/// <summary>
		/// CFGetWindowMetaFile - gets a Windows Metafile containing all the
		/// graphical objects in a named window. The metafile is DC dependent The metafile is 
		/// placeable and in inch metric.
		/// Note: The user must delete the Metafile created by this function by a call to Metafile.Dispose.
		///       The delete made to the Metafile class is because the hMetaFile returned 
		///       by this function is not created by a GDI CreateMetaFile function but CFGetWindowMetaFile.
		/// </summary>
		/// <param name="docname">Name of the file to reference (no path)</param>
		/// <param name="wndname">Name of the window to graphic</param>
		/// <param name="mfname">Name of the metafile to create</param>
		/// <param name="mfRect">Defines the parts of the window that should be useful for the metafile</param>
		/// <param name="hMeta">Returned value representing the API written metafile</param>
		public static void GetWindowMetaFile(string docname, string wndname, string mfname, Rectangle mfRect, out 
			System.Drawing.Imaging.Metafile hMeta) 
		{
			// Rectangle converted to RECT for the by-reference native parameter.
			RECT r = new RECT(ref mfRect);

			IntPtr hmf;

			// A zero return is treated as failure and raises CFException naming this wrapper.
			int ret = M_CF.CFGetWindowMetaFileW( docname, wndname, mfname, ref r, out hmf );
    
			if( ret == 0 )
			{
				CF.ApiErrorException("CF.GetWindowMetaFile");
			}
			// Header supplies the bounds and scale that the bare handle lacks.
			System.Drawing.Imaging.WmfPlaceableFileHeader pfh;
			pfh = new System.Drawing.Imaging.WmfPlaceableFileHeader();

			// 16-bit header fields: values outside the short range wrap.
			pfh.BboxLeft = (short)mfRect.Left;
			pfh.BboxBottom = (short)mfRect.Bottom;
			pfh.BboxRight = (short)mfRect.Right;
			pfh.BboxTop = (short)mfRect.Top;
			// 1440 units per inch, matching the other metafile wrappers.
			pfh.Inch = (short)1440;

			// Caller owns the Metafile and must dispose it, as the summary notes.
			hMeta = new Metafile(hmf,pfh,true);

		} // GetWindowMetaFile


		#endregion // graphics routines

		/// <summary>
		/// CFInitialise - initialises the Common Format API. This function should 
		/// be called before any other CF function. It initialises the system-level
		/// information relating to the API.
		/// No arguments are required since there is only one version of Common Format
		/// in use. The API will ignore the version check in the file read from disk,
		/// except to convert incompatible files. 
		/// </summary>
		public static void Initialise()
		{
			// Must run before any other CF call; a zero status raises instead of leaving a
			// half-initialised session.
			int sts = M_CF.CFInitialise();

			if( sts == 0 )
			{
				CF.ApiErrorException("CF.Initialise");
			}
		}

		/// <summary>
		/// CFShutdown - closes all the design files and databases currently open, and
		/// shuts down the session. 
		/// </summary>
		public static void Shutdown()
		{
			// A zero status raises, so a failed shutdown is reported rather than ignored.
			int sts = M_CF.CFShutdown();

			if( sts == 0 )
				CF.ApiErrorException("CF.Shutdown");		
		}

		/// <summary>
		/// CFOpenManFile - opens a named Common Format file, loading it if required.
		/// The file-name is looked-up in the system, and if the name is not found in the
		/// system, then a new entry is added to the system name tables.  The file
		/// index fileID (for the new entry) is returned for use in later references to the file.
		/// </summary>
		///<param name="manFileName">File to open</param>
		///<returns>File ID</returns>
		public static int OpenManFile(string manFileName)		
		{
			// File IDs use -1 as the failure value (not 0), so 0 is a valid ID here.
			int fileID = M_CF.CFOpenManFileW(manFileName);
			if(fileID == -1 )
				ApiErrorException("CF.OpenManFile");
			return fileID;
		}

		/// <summary>
		/// CFCloseManFile - closes the Common Format file referenced by the passed
		/// ID, and all layers associated with that file.
		/// </summary>
		///<param name="fileID">File ID</param>
		public static void CloseManFile(int fileID)
		{
			// Close calls report failure as zero, unlike the open calls which use -1.
			int sts = M_CF.CFCloseManFile(fileID);
			if( sts == 0 )
				CF.ApiErrorException("CF.CloseManFile");
		}

		/// <summary>
		/// CFFindFirstObject - finds the first object in the file (fileID) that
		/// matches the passed flags.  It returns the handle for the object, or NULL
		/// if no objects were found.
		/// </summary>
		/// <param name="fileID">File ID</param>
		/// <param name="flags">Search flags</param>
		/// <param name="layName">Field to receive the layer name</param>
		/// <param name="layLink">Field to receive the layer link</param>
		/// <param name="objName">Field to receive the object name</param>
		/// <param name="objLink">Field to receive the object link </param>
		/// <returns>true if layer found</returns>
		public static bool FindFirstObject(int fileID, FindObject flags, ref string layName,
			ref int layLink, ref string objName, ref int objLink)
		{
			// The incoming strings seed the buffers and set their capacity, so callers pass
			// whatever they hold; the native call overwrites the contents.
			StringBuilder layName2 = new StringBuilder(layName,LAYER_NAME_BUFSIZE);
			StringBuilder objName2 = new StringBuilder(objName,OBJECT_NAME_BUFSIZE);


			// loopflag is set true before the test, so this loop body runs exactly once; no buffer
			// regrowth happens for object searches.
			bool loopflag = false;
			int ret;
			do
			{
				loopflag = true;
				// layLink and objLink are passed by reference, so their incoming values reach the
				// native side.
				ret = M_CF.CFFindFirstObjectWF( fileID, flags, layName2, ref layLink, objName2, ref objLink);
			}while(!loopflag);

			layName = layName2.ToString();
			objName = objName2.ToString();

			// Zero means no match; no exception is raised for an empty search.
			return ret == 0 ? false : true;
		}

		/// <summary>
		/// CFFindNextObject - moves to the next object in the file (fileID) that matches
		/// the passed flags. The same file and object must be passed as were passed to
		/// CFFindFirstObject.  It returns a NULL object handle if no more objects were found.
		/// </summary>
		/// <param name="fileID">File ID</param>
		/// <param name="layName">Field to receive the layer name</param>
		/// <param name="layLink">Field to receive the layer link</param>
		/// <param name="objName">Field to receive the object name</param>
		/// <param name="objLink">Field to receive the object link </param>
		/// <returns>true if layer found</returns>
		public static bool FindNextObject(int fileID, out string layName, out int layLink, out string objName, out int objLink)
		{
			// Fresh empty buffers of the fixed sizes; the results are whatever fits in them.
			StringBuilder layName2 = new StringBuilder(LAYER_NAME_BUFSIZE);
			StringBuilder objName2 = new StringBuilder(OBJECT_NAME_BUFSIZE);

			// The loop runs exactly once because loopflag is true before the condition is checked.
			bool loopflag = false;
			int ret;
			do
			{
				loopflag = true;
				ret = M_CF.CFFindNextObjectWF( fileID,layName2,out layLink,objName2,out objLink );
			}while(!loopflag);

			layName = layName2.ToString();
			objName = objName2.ToString();
			
			// False marks the end of the search, not an error.
			return ret == 0 ? false : true;
		}

		/// <summary>
		/// CFFindFirstPrjLayer - finds the first layer in the database (dbName) that
		/// matches the layer and mnemonic filters. If the passed database is NULL then return
		/// the first project file in any database. It returns the link of the layer found,
		/// otherwise 0 is returned.
		/// </summary>
		/// <param name="dbName">Database name</param>
		/// <param name="layName">Layer name filter</param>
		/// <param name="mnem">Mnemonic filter</param>
		/// <param name="mnemval">Mnemonic value filter</param>
		/// <returns>Link</returns>
		public static int FindFirstPrjLayer(string dbName, string layName, string mnem, string mnemval)
		{
			// Zero means no layer matched; this wrapper does not raise, so callers must test for
			// 0.
			int layLink = M_CF.CFFindFirstPrjLayerW( dbName, layName, mnem, mnemval );
    
			return layLink;
		}

		/// <summary>
		/// CFFindNextPrjLayer - moves to the next layer in the database after
		/// any relevant call to CFFindFirstPrjLayer.  Returns the link of the layer found,
		/// otherwise 0 is returned.
		/// </summary>
		/// <returns>Link</returns>
		public static int FindNextPrjLayer()
		{
			// Continues the search state left by FindFirstPrjLayer; returns 0 when exhausted, with
			// no exception.
			int layLink = M_CF.CFFindNextPrjLayer();
    
			return layLink;
		}

		/// <summary>
		/// CFIsLayerOwned - determines whether or not the passed layer is stored in an
		/// owned database. It returns zero if the layer is in a secure database; else,
		/// it returns non-zero.
		/// </summary>
		/// <param name="dbName">Database name</param>
		/// <param name="llink">Layer link number</param>
		/// <returns>true if layer in an owned database</returns>
		public static bool IsLayerOwned(string dbName, int llink)
		{
			// Three-way result: -1 is an error and raises, 0 means not owned, anything else means
			// owned.
			int ret = M_CF.CFIsLayerOwnedW(dbName,llink);
			if( ret == -1 )
				CF.ApiErrorException("CF.IsLayerOwned");
			return ret==0?false:true;
		}


		/// <summary>
		///  CFOpenWndFile - opens a named Common Format file, loading it if required.
		///  The file-name is added to the system list if it  is not already present,
		/// and the new or existing index  is passed back for use in later references
		/// to the file. 
		/// </summary>
		/// <param name="wndFileName">File to open</param>
		/// <returns>File ID</returns>
		public static int OpenWndFile(string wndFileName)
		{
			// -1 is the only failure value; any other value, including 0, is a file ID.
			int fileID = M_CF.CFOpenWndFileW(wndFileName);
			if(fileID == -1 )
				ApiErrorException("CF.OpenWndFile");
			return fileID;

		}

		/// <summary>
		/// CFCloseWndFile - closes the Common Format file referenced by the passed
		/// ID, and all layers associated with that file.
		/// </summary>
		///<param name="fileID">File ID</param>
		public static void CloseWndFile(int fileID)
		{
			// Zero status raises CFException naming CloseWndFile.
			int sts = M_CF.CFCloseWndFile(fileID);
			if( sts == 0 )
				CF.ApiErrorException("CF.CloseWndFile");

		}

		/// <summary>
		/// CFGetWndPhaseFirst - gets the named window, and finds the 
		/// first layer belonging to that window. The procedure returns
		/// the first phase in the given window, or an error if there are no
		/// named entities in the file.
		/// </summary>
		/// <param name="fileID">File ID</param>
		/// <param name="llink">Layer link</param>
		/// <param name="phaseLabel">Layer label</param>
		/// <returns>false if no found</returns>
		public static bool GetWndPhaseFirst(int fileID, out int llink, out string phaseLabel)
		{
			// Starts at the label limit; grown below if the label filled the buffer.
			StringBuilder phaseLabel2 = new StringBuilder(MAX_LABEL_LENGTH);
			int ret;
			bool loopflag = false;
			// Grow-and-retry: if the result fills the buffer up to its last slot it may be
			// truncated, so capacity doubles and the call repeats. Example: capacity 128 and a
			// 127-character result gives 127 >= 127, so capacity becomes 256 and the call is made
			// again.
			do
			{
				loopflag = true;
				// The current capacity is passed so the native side knows how much it may write.
				ret = M_CF.CFGetWndPhaseFirstWF( fileID, out llink, phaseLabel2, phaseLabel2.Capacity );
				// A length of Capacity - 1 is treated as full because one slot is kept for the
				// terminator.
				if(phaseLabel2.Length >= phaseLabel2.Capacity - 1)
				{
					phaseLabel2.Capacity= phaseLabel2.Capacity*2;
					loopflag = false;
				}
			}while(!loopflag);
			// A false result does not raise; the label is still copied out, whatever it holds.
			phaseLabel = phaseLabel2.ToString();
			return ret==0?false:true;
		}

		/// <summary>
		/// CFGetWndPhaseNext - finds the next layer belonging to the named window
		/// which was set using CFGetWndPhaseFirst.
		///
		/// @par llink
		/// Layer link at next phase position
		///
		/// @par phaseLabel
		/// Phase label at next phase position
		///
		/// The procedure returns false if no more phases in the given window, and true
		/// otherwise
		///
		/// @par Dependencies
		/// Function CFGetWindowFirstPhase must be called before.
		/// </summary>
		/// <param name="fileID">File ID</param>
		/// <param name="llink">Layer link</param>
		/// <param name="phaseLabel">Layer label</param>
		/// <returns>false if no more found</returns>
		public static bool GetWndPhaseNext(int fileID, out int llink, out string phaseLabel)
		{
			// Same doubling scheme as GetWndPhaseFirst, but sized at twice the label limit so a
			// label of maximum length never reaches the retry.
			StringBuilder phaseLabel2 = new StringBuilder(MAX_LABEL_LENGTH*2);
			int ret;
			bool loopflag = false;
			do
			{
				loopflag = true;
				// Each retry calls the Next function again, so a regrowth repeats the native Next
				// call.
				ret = M_CF.CFGetWndPhaseNextWF( fileID, out llink, phaseLabel2, phaseLabel2.Capacity );
				// Full buffer, one slot kept for the terminator, means the result may be
				// truncated; grow and retry.
				if(phaseLabel2.Length >= phaseLabel2.Capacity - 1)
				{
					phaseLabel2.Capacity= phaseLabel2.Capacity*2;
					loopflag = false;
				}
			}while(!loopflag);
			phaseLabel = phaseLabel2.ToString();
			// False means no more phases, not an error.
			return ret==0?false:true;
		}

		/// <summary>
		/// CFGetLayerNameFromLink - gets the layer name corresponding to the passed link.
		/// </summary>
		/// <param name="dbName">Database name</param>
		/// <param name="llink">Layer link number</param>
		/// <param name="layName">Layer name</param>
		public static void GetLayerNameFromLink(string dbName, int llink, 
			out string layName)
		{
			// Starts at the layer-name limit and doubles while results fill the buffer.
			StringBuilder layName2 = new StringBuilder(MAX_LAYER_NAME);
			int ret;
			bool loopflag = false;
			do
			{
				loopflag = true;
				// Capacity is re-read on each pass so a grown buffer is reported to the native
				// call.
				ret = M_CF.CFGetLayerNameFromLinkWF( dbName,llink,layName2,layName2.Capacity);
				// Failure is checked before the length test, so a failed call raises rather than
				// triggering a regrowth.
				if(ret == 0)
					CF.ApiErrorException("CF.GetLayerNameFromLink");
				// Length of Capacity - 1 counts as possibly truncated: with 256, a 255-character
				// name grows the buffer to 512.
				if(layName2.Length >= layName2.Capacity - 1)
				{
					layName2.Capacity= layName2.Capacity*2;
					loopflag = false;
				}
			}while(!loopflag);
			layName = layName2.ToString();
		}

		/// <summary>
		/// CFGetLayerLabelFromLink - gets the layer label corresponding to the passed link.
		/// </summary>
		/// <param name="dbName">Database name</param>
		/// <param name="llink">Layer link number</param>
		/// <param name="layLabel">Layer label</param>
		public static void GetLayerLabelFromLink(string dbName, int llink, out string layLabel)
		{
			// Starts at the label limit; doubles on a full buffer.
			StringBuilder layLabel2 = new StringBuilder(MAX_LABEL_LENGTH);
			int ret;
			bool loopflag = false;
			do
			{
				loopflag = true;
				// Zero return raises before any regrowth is considered.
				ret = M_CF.CFGetLayerLabelFromLinkWF( dbName, llink, layLabel2, layLabel2.Capacity );
				if(ret == 0)
					CF.ApiErrorException("CF.GetLayerLabelFromLink");
				// Possibly truncated when only the terminator slot is left; double and call again.
				if(layLabel2.Length >= layLabel2.Capacity - 1)
				{
					layLabel2.Capacity= layLabel2.Capacity*2;
					loopflag = false;
				}
			}while(!loopflag);
			layLabel = layLabel2.ToString();
		}

		/// <summary>
		/// CFGetWndLabel - gets the Window label.
		/// </summary>
		/// <param name="wndFile">Window name</param>
		/// <param name="wndLabel">Window label</param>
		public static void GetWndLabel(string wndFile, out string wndLabel)
		{
			// Window label buffer starts at the label limit.
			StringBuilder wndLabel2 = new StringBuilder(MAX_LABEL_LENGTH);
			int ret;
			bool loopflag = false;
			do
			{
				loopflag = true;
				// Capacity passed each pass so the native side writes within the current buffer.
				ret= M_CF.CFGetWndLabelWF( wndFile, wndLabel2, wndLabel2.Capacity );
				if(ret == 0)
					CF.ApiErrorException("CF.GetWndLabel");
				// Grow and retry when the label reaches Capacity - 1 characters.
				if(wndLabel2.Length >= wndLabel2.Capacity - 1)
				{
					wndLabel2.Capacity = wndLabel2.Capacity*2;
					loopflag = false;
				}
			}while(!loopflag);
			wndLabel = wndLabel2.ToString();

		}

		/// <summary>
		/// CFDBCreate - creates a new Common Format database, and adds it to
		/// the system.  If the database version string is NULL the default version
		/// is created; if the string is “lastest”, then the newest version is used.
		/// If the string is an actual versions string, e.g. “CF 4.30” then that
		/// version is created; if the version string is unrecognised, then an error
		/// is returned.
		/// </summary>
		/// <param name="dbFilename">Filename (may contain an alias name)</param>
		/// <param name="dwVersion">Common Format version (optional)</param>
		/// <param name="dbDescription">Database description</param>
		/// <returns>Database ID</returns>
		public static int DBCreate(string dbFilename, string dwVersion, string dbDescription)
		{
			// Database IDs use -1 for failure; a null version string is passed through to select
			// the default.
			int dbid = M_CF.CFDBCreateW(dbFilename,dwVersion,dbDescription);
			if(dbid == -1)
				CF.ApiErrorException("CF.DBCreate");
			return dbid;
		}

		/// <summary>
		/// CFDBOpen - opens an existing Common Format database.  The filename can
		/// contain an alias name.  Although normally transparent, a typical call might
		/// be CFDBOpen(“$GB/SYSTEM.PRJ”,FALSE);
		/// </summary>
		/// <param name="dbFilename">Filename (may contain an alias name)</param>
		/// <returns>Database ID</returns>
		public static int DBOpen(string dbFilename)
		{
			// Filename may carry an alias prefix; it is passed unchanged to the native side.
			int dbid = M_CF.CFDBOpenW(dbFilename);
			if(dbid == -1)
				CF.ApiErrorException("CF.DBOpen");
			return dbid;
		}

		/// <summary>
		/// CFDBClose - closes all the files currently owned by the database, but does
		/// not unload the database. If the database is not currently loaded the function
		/// will fail.
		/// </summary>
		/// <param name="dbid">Database ID</param>
		public static void DBClose(int dbid)
		{
			// Closes the files but not the database; zero status raises.
			int ret = M_CF.CFDBClose(dbid);
			if(ret == 0)
				CF.ApiErrorException("CF.DBClose");
		}


		/// <summary>
		/// CFDBSystemRangeGet - gets the link numbers at the start and end of the
		/// range of link-number that the system has assigned. A temporary indicator is
		/// also returned, which specifies whether the range of link numbers applies to
		/// only part of Common Format (in which case the range applies to links that have
		/// not been permanently recorded), or to the whole of Common Format (if the range
		/// of link numbers is to be applied permanently, in order to prevent the re-use of
		/// link numbers.)
		/// </summary>
		/// <param name="dbid">Database ID</param>
		/// <param name="startLink">First available link</param>
		/// <param name="endLink">Last available link</param>
		/// <param name="inEffect">True if temporary</param>
		public static void DBSystemRangeGet(int dbid, out int startLink, out int endLink, 
			out bool inEffect)
		{
			// inEffect is written by the native side; failure raises before callers read any out
			// value.
			int ret = M_CF.CFDBSystemRangeGet(dbid, out startLink, out endLink, out inEffect);
			if(ret == 0)
				CF.ApiErrorException("CF.DBSystemRangeGet");
		}

		/// <summary>
		/// CFDBSystemRangeSet - sets the link numbers at the start and end of the 
		/// range of link-numbers that will be assigned by the system. A temporary
		/// indicator must also be specified, which specifies whether the range of link
		/// numbers applies to only part of Common Format (if it is held on disk) or to
		/// all of Common Format (if file relocation information is to be maintained
		/// permanently.)
		/// </summary>
		/// <param name="dbid">Database ID</param>
		/// <param name="startLink">First link to assign</param>
		/// <param name="endLink">Last link to assign</param>
		/// <param name="inEffect">Range applicable to only part of Common Format</param>
		public static void DBSystemRangeSet(int dbid, int startLink, int endLink, bool inEffect)
		{
			// Zero return raises CFException naming DBSystemRangeSet.
			int ret = M_CF.CFDBSystemRangeSet(dbid, startLink, endLink, inEffect);
			if(ret == 0)
				CF.ApiErrorException("CF.DBSystemRangeSet");
		}

		/// <summary>
		/// CFDBSystemNextLinkGet - determines the next link-number that may be assigned
		/// by the given database. The value may be zero, indicating that there are none
		/// available.
		/// </summary>
		/// <param name="dbid">Database ID</param>
		/// <param name="nextLink">Next link to assign</param>
		public static void DBSystemNextLinkGet(int dbid, out int nextLink)
		{
			// A zero nextLink is a valid answer meaning none available; only a zero return code
			// raises.
			int ret = M_CF.CFDBSystemNextLinkGet(dbid, out nextLink);
			if(ret == 0)
				CF.ApiErrorException("CF.DBSystemNextLinkGet");
		}

		/// <summary>
		/// CFDBSystemVersionGet - gets the version string to which the database is
		/// setup. If the database is empty then it is “latest version” . The setting 
		/// never changes - if a later version is required, then the database must 
		/// be copied and re-created.
		/// </summary>
		/// <param name="dbid">Database ID</param>
		/// <param name="dbVersion">Database version</param>
		public static void DBSystemVersionGet(int dbid, out string dbVersion)
		{
			// Large starting buffer so the doubling retry is rarely needed.
			StringBuilder dbVersion2 = new StringBuilder(8192);
			int ret;
			bool loopflag = false;
			do
			{
				loopflag = true;
				// Capacity passed on each pass so a grown buffer is used in full.
				ret = M_CF.CFDBSystemVersionGetWF(dbid, dbVersion2, dbVersion2.Capacity);
				if(ret == 0)
					CF.ApiErrorException("CF.DBSystemVersionGet");
				// Possibly truncated when only the terminator slot is left: with 8192, an
				// 8191-character result grows the buffer to 16384.
				if(dbVersion2.Length >= dbVersion2.Capacity - 1)
				{
					dbVersion2.Capacity = dbVersion2.Capacity*2;
					loopflag = false;
				}
			}while(!loopflag);
			dbVersion = dbVersion2.ToString();
		}

		/// <summary>
		/// CFDBSystemDescriptionGet - gets the description string for the database.
		/// </summary>
		/// <param name="dbid">Database ID</param>
		/// <param name="dbDescription">Database description</param>
		public static void DBSystemDescriptionGet(int dbid, out string dbDescription)
		{
			// Same 8192 start and doubling as DBSystemVersionGet.
			StringBuilder dbDescription2 = new StringBuilder(8192);
			int ret;
			bool loopflag = false;
			do
			{
				loopflag = true;
				// Zero return raises before the length check.
				ret = M_CF.CFDBSystemDescriptionGetWF(dbid, dbDescription2, dbDescription2.Capacity);
				if(ret == 0)
					CF.ApiErrorException("CF.DBSystemDescriptionGet");
				// Full buffer means a retry with double capacity.
				if(dbDescription2.Length >= dbDescription2.Capacity - 1)
				{
					dbDescription2.Capacity = dbDescription2.Capacity*2;
					loopflag = false;
				}
			}while(!loopflag);
			dbDescription = dbDescription2.ToString();
		}

		/// <summary>
		/// Sets the description string for the database.
		/// </summary>
		/// <param name="dbid">Database ID</param>
		/// <param name="dbDescription">Database description</param>
		public static void DBSystemDescriptionSet(int dbid, string dbDescription)
		{
			// Zero return raises CFException naming DBSystemDescriptionSet.
			int ret = M_CF.CFDBSystemDescriptionSetW(dbid, dbDescription);
			if(ret == 0)
				CF.ApiErrorException("CF.DBSystemDescriptionSet");
		}

		/// <summary>
		/// CFDBSystemSearchPathGet - gets the search-path to search for database
		/// files on.
		/// </summary>
		/// <param name="dbid">Database ID</param>
		/// <param name="dbSearchPath">Database search path</param>
		public static void DBSystemSearchPathGet(int dbid, out string dbSearchPath)
		{
			// Search paths can be long, hence the 8192 start with doubling.
			StringBuilder dbSearchPath2 = new StringBuilder(8192);
			int ret;
			bool loopflag = false;
			do
			{
				loopflag = true;
				// Capacity re-read each pass after any growth.
				ret = M_CF.CFDBSystemSearchPathGetWF(dbid, dbSearchPath2, dbSearchPath2.Capacity);
				if(ret == 0)
					CF.ApiErrorException("CF.DBSystemSearchPathGet");
				// Treated as truncated at Capacity - 1 characters; grow and retry.
				if(dbSearchPath2.Length >= dbSearchPath2.Capacity - 1)
				{
					dbSearchPath2.Capacity = dbSearchPath2.Capacity*2;
					loopflag = false;
				}
			}while(!loopflag);
			dbSearchPath = dbSearchPath2.ToString();
		}

		/// <summary>
		/// Sets the search-path to search for database files on.
		/// </summary>
		/// <param name="dbid">Database ID</param>
		/// <param name="dbSearchPath">Database search path</param>
		public static void DBSystemSearchPathSet(int dbid, string dbSearchPath)
		{
			// Zero return raises CFException naming DBSystemSearchPathSet.
			int ret = M_CF.CFDBSystemSearchPathSetW(dbid, dbSearchPath);
			if(ret == 0)
				CF.ApiErrorException("CF.DBSystemSearchPathSet");
		}

		/// <summary>
		/// CFDBSystemGUIDGet - gets the system-ID (a string of 40 hex chars)
		/// that is stored in the DBASE.PRJ file. Once set, this will never change.
		/// </summary>
		/// <param name="dbid">Database ID</param>
		/// <param name="dbGuid">Database globally unique ID</param>
		public static void DBSystemGUIDGet(int dbid, out string dbGuid)
		{
			// Starts at the label limit, which already exceeds 40 characters, so regrowth is not
			// expected.
			StringBuilder dbGuid2 = new StringBuilder(MAX_LABEL_LENGTH);
			int ret;
			bool loopflag = false;
			do
			{
				loopflag = true;
				// Zero return raises before any regrowth.
				ret = M_CF.CFDBSystemGUIDGetWF(dbid, dbGuid2, dbGuid2.Capacity);
				if(ret == 0)
					CF.ApiErrorException("CF.DBSystemGUIDGet");
				// Doubling kept for consistency with the other string getters.
				if(dbGuid2.Length >= dbGuid2.Capacity - 1)
				{
					dbGuid2.Capacity = dbGuid2.Capacity*2;
					loopflag = false;
				}
			}while(!loopflag);
			dbGuid = dbGuid2.ToString();
		}

		/// <summary>
		/// CFDBSystemOriginGet - gets coordinates for an origin point of the data
		/// in database. All coordinates of the database are given as they would be
		/// if an origin of the project was located in this point.
		/// </summary>
		/// <param name="dbid">Database ID</param>
		/// <param name="orgx">Origin X ordinate</param>
		/// <param name="orgy">Origin Y ordinate</param>
		/// <param name="orgz">Origin Z ordinate</param>
		public static void DBSystemOriginGet(int dbid, out double orgx, out double orgy, out double orgz)
		{
			// Out values are set by the native side; failure raises before callers read them.
			int ret = M_CF.CFDBSystemOriginGet(dbid, out orgx, out orgy, out orgz);
			if(ret == 0)
				CF.ApiErrorException("CF.DBSystemOriginGet");
		}

		/// <summary>
		/// CFDBSystemOriginSet - sets coordinates for an origin point of the data in
		/// database. All coordinates of the database are given as they would be if an
		/// origin of the project was located in this point.
		/// </summary>
		/// <param name="dbid">Database ID</param>
		/// <param name="orgx">Origin X ordinate</param>
		/// <param name="orgy">Origin Y ordinate</param>
		/// <param name="orgz">Origin Z ordinate</param>
		public static void DBSystemOriginSet(int dbid, double orgx, double orgy, double orgz)
		{
			// Zero return raises CFException naming DBSystemOriginSet.
			int ret = M_CF.CFDBSystemOriginSet(dbid, orgx, orgy, orgz);
			if(ret == 0)
				CF.ApiErrorException("CF.DBSystemOriginSet");
		}

		/// <summary>
		/// CFDBAliasAdd - adds the alias to the system list.  If the alias exists in the
		/// system, the existing entry is replaced by the new values. If expandable is
		/// FALSE then physical must point to the database. The database must appear in
		/// the system list with the same name as the alias. (For example, database B is
		/// aliased to Bdb and alias C is aliased to Cdb. When database C is added then the
		/// physical parameter must be Bdb. If expandable is TRUE then physical must point to
		/// the database directory, excluding the name of the database.
		/// </summary>
		/// <param name="dbid">Database ID</param>
		/// <param name="aliasName">Alias name</param>
		/// <param name="aliasType">Alias type</param>
		/// <param name="expandable">Expandable?</param>
		/// <param name="physical">Associated physical name or file</param>
		public static void DBAliasAdd(int dbid, string aliasName, AliasName aliasType,
			bool expandable, string physical)
		{
			// Replaces an existing alias of the same name and type; zero return raises.
			int ret = M_CF.CFDBAliasAddW(dbid, aliasName, aliasType, expandable, physical);
			if(ret == 0)
				CF.ApiErrorException("CF.DBAliasAdd");
		}

		/// <summary>
		/// CFDBAliasDeref - returns the entry in the alias list matching the passed
		/// name and type.
		/// </summary>
		/// <param name="dbid">Database ID</param>
		/// <param name="aliasName">Alias name</param>
		/// <param name="aliasType">Alias type</param>
		/// <param name="expandable">Expandable?</param>
		/// <param name="physical">Corresponding physical name or file</param>
		public static void DBAliasDeref(int dbid, string aliasName, AliasName aliasType,
			out bool expandable, out string physical)
		{
			// expandable is an out value written on each native call; the last pass wins.
			StringBuilder physical2 = new StringBuilder(8192);
			int ret;
			bool loopflag = false;
			do
			{
				loopflag = true;
				// Every retry repeats the lookup with the larger buffer and rewrites expandable.
				ret = M_CF.CFDBAliasDerefWF(dbid, aliasName, aliasType, out expandable, 
					physical2, physical2.Capacity);
				if(ret == 0)
					CF.ApiErrorException("CF.DBAliasDeref");
				// Treated as truncated at Capacity - 1; double and retry.
				if(physical2.Length >= physical2.Capacity - 1)
				{
					physical2.Capacity = physical2.Capacity*2;
					loopflag = false;
				}
			}while(!loopflag);
			physical = physical2.ToString();
		}

		/// <summary>
		/// CFDBMakeAbsolute - returns the real path configured by given database
		/// for the passed filename. The filename may contain the alias name, 
		/// and may be relative to the database. If the alias is expandable,
		/// then the real filename is calculated by combining the alias name
		/// with the path to the expandable db. If the alias in not expandable,
		/// then the real filename is the path to the db which contains the file
		/// somewhere in its tree.
		/// The database ID may specify the System database.
		/// </summary>
		/// <param name="dbid">Database ID</param>
		/// <param name="fileName">Filename</param>
		/// <param name="physical">Corresponding physical name or file</param>
		public static void DBMakeAbsolute(int dbid, string fileName, out string physical)
		{
			// 8192 start with doubling, as for the other path results.
			StringBuilder physical2 = new StringBuilder(8192);
			int ret;
			bool loopflag = false;
			do
			{
				loopflag = true;
				// fileName may contain an alias or be relative; the native side resolves it.
				ret = M_CF.CFDBMakeAbsoluteWF(dbid, fileName, physical2, physical2.Capacity);
				if(ret == 0)
					CF.ApiErrorException("CF.DBMakeAbsolute");
				// Possibly truncated when only the terminator slot is left; grow and retry.
				if(physical2.Length >= physical2.Capacity - 1)
				{
					physical2.Capacity = physical2.Capacity*2;
					loopflag = false;
				}
			}while(!loopflag);
			physical = physical2.ToString();
		}


		/// <summary>
		/// CFQLinkOpen - creates a new open query on the given database which
		/// relates to layer links.
		/// </summary>
		/// <param name="dbid">Database ID</param>
		/// <param name="isReadOnly">Open read-only</param>
		/// <returns>Query ID</returns>
		public static int QLinkOpen(int dbid, bool isReadOnly)
		{
			// Query IDs use -1 for failure.
			int linkQuery = M_CF.CFQLinkOpen(dbid, isReadOnly);
			if(linkQuery == -1)
				CF.ApiErrorException("CF.QLinkOpen");
			return linkQuery;
		}

		/// <summary>
		/// CFQLinkClose - closes and invalidates the passed link query.
		/// </summary>
		/// <param name="linkQuery">Query ID</param>
		public static void QLinkClose(int linkQuery)
		{
			// Zero return raises CFException naming QLinkClose.
			int ret = M_CF.CFQLinkClose(linkQuery);
			if(ret == 0)
				CF.ApiErrorException("CF.QLinkClose");
		}

		/// <summary>
		/// CFQLinkHasEntry - indicates whether the given layer link is present
		/// in the query.
		/// </summary>
		/// <param name="linkQuery">Query ID</param>
		/// <param name="layLink">Layer link</param>
		/// <returns>True if layer found</returns>
		public static bool QLinkHasEntry(int linkQuery, int layLink)
		{
			// No exception path: zero simply means the link is absent.
			int ret = M_CF.CFQLinkHasEntry(linkQuery, layLink);
			return ret==0?false:true;
		}

		/// <summary>
		/// CFQLinkGetName - gets the layer name of the current link query record.
		/// </summary>
		/// <param name="linkQuery">Query ID</param>
		/// <param name="layLink">Layer link</param>
		/// <param name="layName">Layer name</param>
		public static void QLinkGetName(int linkQuery, int layLink, out string layName)
		{
			// Layer name buffer starts at the name limit and doubles on a full result.
			StringBuilder layName2 = new StringBuilder(MAX_LAYER_NAME);
			int ret;
			bool loopflag = false;
			do
			{
				loopflag = true;
				// Zero return raises before any regrowth.
				ret = M_CF.CFQLinkGetNameWF(linkQuery, layLink, layName2, layName2.Capacity);
				if(ret == 0)
					CF.ApiErrorException("CF.QLinkGetName");
				// Length of Capacity - 1 means possibly truncated; grow and retry.
				if(layName2.Length >= layName2.Capacity - 1)
				{
					layName2.Capacity = layName2.Capacity*2;
					loopflag = false;
				}
			}while(!loopflag);
			layName = layName2.ToString();
		}

		/// <summary>
		/// CFQLinkGetFolder - gets the folder of the current link query record.
		/// </summary>
		/// <param name="linkQuery">Query ID</param>
		/// <param name="layLink">Layer link</param>
		/// <param name="folder">Folder</param>
		public static void QLinkGetFolder(int linkQuery, int layLink, out string folder)
		{
			// Folder buffer starts at the path-size constant and doubles if full.
			StringBuilder folder2 = new StringBuilder(WIN_MAX_PATH);
			int ret;
			bool loopflag = false;
			do
			{
				loopflag = true;
				// Capacity re-read each pass after any growth.
				ret = M_CF.CFQLinkGetFolderWF(linkQuery, layLink, folder2, folder2.Capacity);
				if(ret == 0)
					CF.ApiErrorException("CF.QLinkGetFolder");
				// Grow and retry on a full buffer.
				if(folder2.Length >= folder2.Capacity - 1)
				{
					folder2.Capacity = folder2.Capacity*2;
					loopflag = false;
				}
			}while(!loopflag);
			folder = folder2.ToString();
		}

		/// <summary>
		/// CFQLinkGetAlias - gets the alias and alias path of the current link query record.
		/// </summary>
		/// <param name="linkQuery">Query ID</param>
		/// <param name="layLink">Layer link</param>
		/// <param name="aliasName">Alias name</param>
		/// <param name="relPath">Relative path</param>
		public static void QLinkGetAlias(int linkQuery, int layLink, out string aliasName, out string relPath)
		{
			// Two independent buffers; either one filling up causes a retry.
			StringBuilder aliasName2 = new StringBuilder(WIN_MAX_PATH);
			StringBuilder relPath2 = new StringBuilder(WIN_MAX_PATH);
			int ret;
			bool loopflag = false;
			do
			{
				loopflag = true;
				// The whole call is repeated when either buffer grows, so both results come from
				// the same final call.
				ret = M_CF.CFQLinkGetAliasWF(linkQuery, layLink, aliasName2, aliasName2.Capacity, 
					relPath2, relPath2.Capacity);
				if(ret == 0)
					CF.ApiErrorException("CF.QLinkGetAlias");
				// Each buffer is checked separately; both can grow on the same pass.
				if(aliasName2.Length >= aliasName2.Capacity - 1)
				{
					aliasName2.Capacity = aliasName2.Capacity*2;
					loopflag = false;
				}
				// The second check does not reset loopflag to true, so the first buffer's need to
				// grow is kept.
				if(relPath2.Length >= relPath2.Capacity - 1)
				{
					relPath2.Capacity = relPath2.Capacity*2;
					loopflag = false;
				}
			}while(!loopflag);
			aliasName = aliasName2.ToString();
			relPath = relPath2.ToString();
		}

		/// <summary>
		/// CFQLinkSetAlias - sets the new alias relative path for the current Link Query record.
		/// If the query is open read-only this function does nothing.
		/// </summary>
		/// <param name="linkQuery">Query ID</param>
		/// <param name="layLink">Layer link</param>
		/// <param name="aliasName">Alias name</param>
		/// <param name="relPath">Relative path</param>
		public static void QLinkSetAlias(int linkQuery, int layLink, string aliasName, string relPath)
		{
			// Read-only queries make this a no-op per the summary; only a zero return raises.
			int ret = M_CF.CFQLinkSetAliasW(linkQuery, layLink, aliasName, relPath);
			if(ret == 0)
				CF.ApiErrorException("CF.QLinkSetAlias");
		}

		/// <summary>
		/// CFQLinkGetExtent - gets the extent of geometry of the current link
		/// query record, extended for text, symbols and other auxiliary objects
		/// where applicable, expressed in database units.
		/// </summary>
		/// <param name="linkQuery">Query ID</param>
		/// <param name="layLink">Layer link</param>
		/// <param name="loX">Low corner X ordinate</param>
		/// <param name="loY">Low corner Y ordinate</param>
		/// <param name="hiX">High corner X ordinate</param>
		/// <param name="hiY">High corner Y ordinate</param>
		public static void QLinkGetExtent(int linkQuery, int layLink, out double loX, out double loY,
			out double hiX, out double hiY)
		{
			// Extent is in database units; out values are valid only when no exception was raised.
			int ret = M_CF.CFQLinkGetExtent(linkQuery, layLink, out loX, out loY, out hiX, out hiY);
			if(ret == 0)
				CF.ApiErrorException("CF.QLinkGetExtent");
		}

		/// <summary>
		/// CFQLinkGetSize - gets the size estimate of the current link query record.
		/// </summary>
		/// <param name="linkQuery">Query ID</param>
		/// <param name="layLink">Layer link</param>
		/// <param name="size">Size of layer in bytes</param>
		public static void QLinkGetSize(int linkQuery, int layLink, out int size)
		{
			// Size is an estimate in bytes, returned as a 32-bit int.
			int ret = M_CF.CFQLinkGetSize(linkQuery, layLink, out size);
			if(ret == 0)
				CF.ApiErrorException("CF.QLinkGetSize");
		}

		/// <summary>
		/// CFQLayerOpen - creates a new open query on the given database which supports
		/// the window paradigm. The query will iterate all system layers, and only
		/// select those which satisfy a set of filter criteria. The query is record-based,
		/// and will run in the background. Use one of the move routines to make a query
		/// record current. The set of selected layers are dynamically updated when the
		/// database changes, and therefore the query need only be opened once at the start
		/// of the session for each database.
		/// </summary>
		/// <param name="dbid">Database ID</param>
		/// <param name="isReadOnly">Open read-only</param>
		/// <param name="layFilter">Layer name filter </param>
		/// <param name="aliasFilter"> alias filter (may be null)</param>
		/// <returns>Query ID</returns>
		public static int QLayerOpen(int dbid, bool isReadOnly, string layFilter, string aliasFilter)
		{
			// aliasFilter may be null, per the parameter description; -1 marks failure.
			int layQuery = M_CF.CFQLayerOpenW(dbid, isReadOnly, layFilter, aliasFilter);
			if(layQuery == -1)
				CF.ApiErrorException("CF.QLayerOpen");
			return layQuery;
		}

		/// <summary>
		/// CFQLayerClose - closes and invalidates the passed query.
		/// </summary>
		///<param name="layQuery">Query ID</param>
		public static void QLayerClose(int layQuery)
		{
			// Zero return raises CFException naming QLayerClose.
			int ret = M_CF.CFQLayerClose(layQuery);
			if(ret == 0)
				CF.ApiErrorException("CF.QLayerClose");
		}

		/// <summary>
		/// CFQLayerHasCurrentRecord - determines whether a record in the passed layer
		/// query can act as current query record.
		/// </summary>
		/// <param name="layQuery">Query ID</param>
		/// <returns>True is current record</returns>
		public static bool QLayerHasCurrentRecord(int layQuery)
		{
			// No exception path: zero just means there is no current record.
			int ret = M_CF.CFQLayerHasCurrentRecord(layQuery);
			return ret==0?false:true;
		}

		/// <summary>
		/// CFQLayerMoveFirst - moves to the first record in the given layer query.
		/// </summary>
		/// <param name="layQuery">Query ID</param>
		/// <returns>True if successful</returns>
		public static bool QLayerMoveFirst(int layQuery)
		{
			// Navigation failures are reported by return value, not by exception.
			int ret = M_CF.CFQLayerMoveFirst(layQuery);
			return ret==0?false:true;
		}

		/// <summary>
		/// CFQLayerMoveLast - moves to the last record in the given layer query.
		/// </summary>
		///<param name="layQuery">Query ID</param>
		/// <returns>True if successful</returns>
		public static bool QLayerMoveLast(int layQuery)
		{
			// False when there is no last record to move to.
			int ret = M_CF.CFQLayerMoveLast(layQuery);
			return ret==0?false:true;
		}

		/// <summary>
		/// CFQLayerMoveNext - moves to the next record in the given layer query.
		/// </summary>
		/// <param name="layQuery">Query ID</param>
		/// <returns>True if successful</returns>
		public static bool QLayerMoveNext(int layQuery)
		{
			// False at the end of the query; use this to end a walk.
			int ret = M_CF.CFQLayerMoveNext(layQuery);
			return ret==0?false:true;
		}

		/// <summary>
		/// CFQLayerMovePrev - moves to the previous record in the given layer query.
		/// </summary>
		/// <param name="layQuery">Query ID</param>
		/// <returns>True if successful</returns>
		public static bool QLayerMovePrev(int layQuery)
		{
			// False before the first record.
			int ret = M_CF.CFQLayerMovePrev(layQuery);
			return ret==0?false:true;
		}

		/// <summary>
		/// CFQLayerGetLinkNumber - gets the link number for the current layer in the
		/// given query.
		/// </summary>
		/// <param name="layQuery">Query ID</param>
		/// <param name="layLink">Layer link</param>
		public static void QLayerGetLinkNumber(int layQuery, out int layLink)
		{
			// Zero return raises; layLink is meaningful only on success.
			int ret = M_CF.CFQLayerGetLinkNumber(layQuery, out layLink);
			if(ret == 0)
				CF.ApiErrorException("CF.QLayerGetLinkNumber");
		}

		/// <summary>
		/// CFQLayerGetName - gets the name of curren layer in the given query.
		/// </summary>
		/// <param name="layQuery">Query ID</param>
		/// <param name="layName">Layer name</param>
		public static void QLayerGetName(int layQuery, out string layName)
		{
			// Starts at the layer-name limit and doubles on a full result.
			StringBuilder layName2 = new StringBuilder(MAX_LAYER_NAME);
			int ret;
			bool loopflag = false;
			do
			{
				loopflag = true;
				// Zero return raises before the length check.
				ret = M_CF.CFQLayerGetNameWF(layQuery, layName2, layName2.Capacity);
				if(ret == 0)
					CF.ApiErrorException("CF.QLayerGetName");
				// Possibly truncated at Capacity - 1 characters; grow and retry.
				if(layName2.Length >= layName2.Capacity - 1)
				{
					layName2.Capacity = layName2.Capacity*2;
					loopflag = false;
				}
			}while(!loopflag);
			layName = layName2.ToString();
		}

		/// <summary>
		/// CFQLayerGetFolder - gets the folder of the current record in a given query.
		/// </summary>
		/// <param name="layQuery">Query ID</param>
		/// <param name="folder">Folder</param>
		public static void QLayerGetFolder(int layQuery, out string folder)
		{
			// Folder buffer starts at the path-size constant.
			StringBuilder folder2 = new StringBuilder(WIN_MAX_PATH);
			int ret;
			bool loopflag = false;
			do
			{
				loopflag = true;
				// Capacity re-read each pass after any growth.
				ret = M_CF.CFQLayerGetFolderWF(layQuery, folder2, folder2.Capacity);
				if(ret == 0)
					CF.ApiErrorException("CF.QLayerGetFolder");
				// Grow and retry on a full buffer.
				if(folder2.Length >= folder2.Capacity - 1)
				{
					folder2.Capacity = folder2.Capacity*2;
					loopflag = false;
				}
			}while(!loopflag);
			folder = folder2.ToString();
		}

		/// <summary>
		/// CFQLayerGetAlias - gets the alias and alias path of the current layer query record.
		/// </summary>
		/// <param name="layQuery">Query ID</param>
		/// <param name="aliasName">Alias name</param>
		/// <param name="relPath">Relative path</param>
		public static void QLayerGetAlias(int layQuery, out string aliasName, out string relPath)
		{
			// Two buffers; a full result in either one triggers a retry.
			StringBuilder aliasName2 = new StringBuilder(WIN_MAX_PATH);
			StringBuilder relPath2 = new StringBuilder(WIN_MAX_PATH);
			int ret;
			bool loopflag = false;
			do
			{
				loopflag = true;
				// Both outputs are refilled on every retry, so they stay consistent with each
				// other.
				ret = M_CF.CFQLayerGetAliasWF(layQuery, aliasName2, aliasName2.Capacity, 
					relPath2, relPath2.Capacity);
				if(ret == 0)
					CF.ApiErrorException("CF.QLayerGetAlias");
				// Checked independently of the relative-path buffer.
				if(aliasName2.Length >= aliasName2.Capacity - 1)
				{
					aliasName2.Capacity = aliasName2.Capacity*2;
					loopflag = false;
				}
				// Does not clear a pending regrowth flagged by the alias check.
				if(relPath2.Length >= relPath2.Capacity - 1)
				{
					relPath2.Capacity = relPath2.Capacity*2;
					loopflag = false;
				}
			}while(!loopflag);
			aliasName = aliasName2.ToString();
			relPath = relPath2.ToString();
		}

		/// <summary>
		/// CFQLayerSetAlias - sets the new alias relative path for the current layer query record.
		/// If the query is open read-only this function does nothing.
		/// </summary>
		/// <param name="layQuery">Query ID</param>
		/// <param name="aliasName">Alias name</param>
		/// <param name="relPath">Relative path</param>
		public static void QLayerSetAlias(int layQuery, string aliasName, string relPath)
		{
			// No-op on read-only queries per the summary; zero return raises.
			int ret = M_CF.CFQLayerSetAliasW(layQuery, aliasName, relPath);
			if(ret == 0)
				CF.ApiErrorException("CF.QLayerSetAlias");
		}

		/// <summary>
		/// CFQLayerGetExtent - gets the extent of geometry of the current layer
		/// query record, extended for text, symbols and other auxiliary objects
		/// where applicable, expressed in database units.
		/// </summary>
		/// <param name="layQuery">Query ID</param>
		/// <param name="loX">Low corner X ordinate</param>
		/// <param name="loY">Low corner Y ordinate</param>
		/// <param name="hiX">High corner X ordinate</param>
		/// <param name="hiY">High corner Y ordinate</param>
		public static void QLayerGetExtent(int layQuery, out double loX, out double loY,
			out double hiX, out double hiY)
		{
			// Database units; out values are valid only without an exception.
			int ret = M_CF.CFQLayerGetExtent(layQuery, out loX, out loY, out hiX, out hiY);
			if(ret == 0)
				CF.ApiErrorException("CF.QLayerGetExtent");
		}

		/// <summary>
		/// CFQLayerGetSize - gets the size estimate of the current layer query record.
		/// </summary>
		/// <param name="layQuery">Query ID</param>
		/// <param name="size">Size of layer in bytes</param>
		public static void QLayerGetSize(int layQuery, out int size)
		{
			// Estimate in bytes, as a 32-bit int.
			int ret = M_CF.CFQLayerGetSize(layQuery, out size);
			if(ret == 0)
				CF.ApiErrorException("CF.QLayerGetSize");
		}

		/// <summary>
		/// CFQAliasOpen - creates a new open query on the given database which
		/// relates to alias lists.
		/// </summary>
		/// <param name="dbid">Database ID</param>
		/// <param name="isReadOnly">Open read-only</param>
		/// <param name="aliasFilter">Alias filter</param>
		/// <param name="aliasType">Alias type</param>
		/// <returns>Query ID</returns>
		public static int QAliasOpen(int dbid, bool isReadOnly, string aliasFilter, AliasName aliasType)
		{
			// aliasType narrows the query to one kind of alias; -1 marks failure.
			int aliasQuery = M_CF.CFQAliasOpenW(dbid, isReadOnly, aliasFilter, aliasType);
			if(aliasQuery == -1)
				CF.ApiErrorException("CF.QAliasOpen");
			return aliasQuery;
		}

		/// <summary>
		/// CFQAliasClose - closes and invalidates the passed query.
		/// </summary>
		/// <param name="aliasQuery">Query ID</param>
		public static void QAliasClose(int aliasQuery)
		{
			// Zero return raises CFException naming QAliasClose.
			int ret = M_CF.CFQAliasClose(aliasQuery);
			if(ret == 0)
				CF.ApiErrorException("CF.QAliasClose");
		}

		/// <summary>
		/// CFQAliasRemove - closes and removes the current entry in the given query.
		/// </summary>
		/// <param name="aliasQuery">Query ID</param>
		public static void QAliasRemove(int aliasQuery)
		{
			// Removes the current record; zero return raises.
			int ret = M_CF.CFQAliasRemove(aliasQuery);
			if(ret == 0)
				CF.ApiErrorException("CF.QAliasRemove");
		}

		/// <summary>
		/// CFQAliasHasCurrentRecord - determines whether a record in the passed alias
		/// query can act as current query record.
		/// </summary>
		/// <param name="aliasQuery">Query ID</param>
		/// <returns>True if current record</returns>
		public static bool QAliasHasCurrentRecord(int aliasQuery)
		{
			// Zero means no current record; no exception is raised.
			int ret = M_CF.CFQAliasHasCurrentRecord(aliasQuery);
			return ret==0?false:true;
		}

		/// <summary>
		/// CFQAliasMoveFirst - moves to the first record in the given alias query.
		/// </summary>
		/// <param name="aliasQuery">Query ID</param>
		/// <returns>True if successful</returns>
		public static bool QAliasMoveFirst(int aliasQuery)
		{
			// Navigation failures are reported by return value.
			int ret = M_CF.CFQAliasMoveFirst(aliasQuery);
			return ret==0?false:true;
		}

		/// <summary>
		/// CFQAliasMoveLast - moves to the last record in the given alias query.
		/// </summary>
		/// <param name="aliasQuery">Query ID</param>
		/// <returns>True if successful</returns>
		public static bool QAliasMoveLast(int aliasQuery)
		{
			// False when there is no last record.
			int ret = M_CF.CFQAliasMoveLast(aliasQuery);
			return ret==0?false:true;
		}

		/// <summary>
		/// CFQAliasMoveNext - moves to the next record in the given alias query.
		/// </summary>
		/// <param name="aliasQuery">Query ID</param>
		/// <returns>True if successful</returns>
		public static bool QAliasMoveNext(int aliasQuery)
		{
			// False at the end of the query.
			int ret = M_CF.CFQAliasMoveNext(aliasQuery);
			return ret==0?false:true;
		}

		/// <summary>
		/// CFQAliasMovePrev - moves to the previous record in the given alias query.
		/// </summary>
		/// <param name="aliasQuery">Query ID</param>
		/// <returns>True if successful</returns>
		public static bool QAliasMovePrev(int aliasQuery)
		{
			// False before the first record.
			int ret = M_CF.CFQAliasMovePrev(aliasQuery);
			return ret==0?false:true;
		}

		/// <summary>
		/// CFQAliasGetName - gets the name of the alias.
		/// </summary>
		/// <param name="aliasQuery">Query ID</param>
		/// <param name="aliasName">Alias name</param>
		public static void QAliasGetName(int aliasQuery, ref string aliasName)
		{
			// The incoming string seeds the buffer; its contents are replaced by the native
			// result.
			StringBuilder aliasName2 = new StringBuilder(aliasName, WIN_MAX_PATH);
			int ret;
			bool loopflag = false;
			do
			{
				loopflag = true;
				// Zero return raises before any regrowth.
				ret = M_CF.CFQAliasGetNameWF(aliasQuery, aliasName2, aliasName2.Capacity);
				if(ret == 0)
					CF.ApiErrorException("CF.QAliasGetName");
				// Grow and retry when only the terminator slot is left.
				if(aliasName2.Length >= aliasName2.Capacity - 1)
				{
					aliasName2.Capacity = aliasName2.Capacity*2;
					loopflag = false;
				}
			}while(!loopflag);
			aliasName = aliasName2.ToString();
		}

		/// <summary>
		/// CFQAliasSetName - sets the name of the current alias query record to
		/// the string given. If the completion filter is set then the name is completed
		/// if possible. The match is case-insensitive.
		/// </summary>
		/// <param name="aliasQuery">Query ID</param>
		/// <param name="aliasName">Alias name</param>
		public static void QAliasSetName(int aliasQuery, string aliasName)
		{
			// Completion and case-insensitive matching happen on the native side; zero return
			// raises.
			int ret = M_CF.CFQAliasSetNameW(aliasQuery, aliasName);
			if(ret == 0)
				CF.ApiErrorException("CF.QAliasSetName");
		}

		/// <summary>
		/// CFQAliasGetPath - gets the path corresponding to the current alias
		/// query record.
		/// </summary>
		/// <param name="aliasQuery">Query ID</param>
		/// <param name="path">Alias path</param>
		public static void QAliasGetPath(int aliasQuery, ref string path)
		{
			// The caller's current path seeds the buffer; the native call overwrites it.
			StringBuilder path2 = new StringBuilder(path, WIN_MAX_PATH);
			int ret;
			bool loopflag = false;
			do
			{
				loopflag = true;
				// Capacity re-read each pass after any growth.
				ret = M_CF.CFQAliasGetPathWF(aliasQuery, path2, path2.Capacity);
				if(ret == 0)
					CF.ApiErrorException("CF.QAliasGetPath");
				// Possibly truncated at Capacity - 1; double and call again.
				if(path2.Length >= path2.Capacity - 1)
				{
					path2.Capacity = path2.Capacity*2;
					loopflag = false;
				}
			}while(!loopflag);
			path = path2.ToString();
		}

		/// <summary>
		/// CFQAliasSetPath - sets the path corresponding to the current alias
		/// query record.
		/// </summary>
		/// <param name="aliasQuery">Query ID</param>
		/// <param name="path">Alias path</param>
		public static void QAliasSetPath(int aliasQuery, string path)
		{
			// Zero return raises CFException naming QAliasSetPath.
			int ret = M_CF.CFQAliasSetPathW(aliasQuery, path);
			if(ret == 0)
				CF.ApiErrorException("CF.QAliasSetPath");
		}

		/// <summary>
		/// CFQAliasGetExpandable - gets the expandable flag corresponding to
		/// the current alias query record.
		/// </summary>
		/// <param name="aliasQuery">Query ID</param>
		/// <param name="expandable">Expandable?</param>
		public static void QAliasGetExpandable(int aliasQuery, out bool expandable)
		{
			// expandable is valid only when no exception was raised.
			int ret = M_CF.CFQAliasGetExpandable(aliasQuery, out expandable);
			if(ret == 0)
				CF.ApiErrorException("CF.QAliasGetExpandable");
		}

		/// <summary>
		/// CFQAliasSetExpandable - sets the expandable flag corresponding to the
		/// current alias query record.
		/// </summary>
		/// <param name="aliasQuery">Query ID</param>
		/// <param name="expandable">Expandable?</param>
		public static void QAliasSetExpandable(int aliasQuery, bool expandable)
		{
			// Zero return raises CFException naming QAliasSetExpandable.
			int ret = M_CF.CFQAliasSetExpandable(aliasQuery, expandable);
			if(ret == 0)
				CF.ApiErrorException("CF.QAliasSetExpandable");
		}

		/// <summary>
		/// CFQLinkGetModifiedDate - gets the date that the given layer was last 
		/// modified (as given by the operating system).
		/// </summary>
		/// <param name="linkQuery">Query ID</param>
		/// <param name="layLink">Layer link</param>
		/// <param name="modified">Modification date/time</param>
		public static void QLinkGetModifiedDate(int linkQuery, int layLink, out DateTime modified)
		{
			double dateRet;
			// The native side returns the date as an OLE Automation double, whole days plus a day
			// fraction.
			int ret = M_CF.CFQLinkGetModifiedDate(linkQuery, layLink, out dateRet);
			if(ret == 0)
				CF.ApiErrorException("CF.QLinkGetModifiedDate");
			// FromOADate turns the double into a DateTime, e.g. 1.5 becomes noon on 31 December
			// 1899; it throws for values outside the OA date range.
			modified = DateTime.FromOADate(dateRet);
		}

		/// <summary>
		/// CFQLinkGetCreationDate - gets the date that the given layer was created
		/// (as given by the operating system).
		/// </summary>
		/// <param name="linkQuery">Query ID</param>
		/// <param name="layLink">Layer link</param>
		/// <param name="modified">Creation date/time</param>
		public static void QLinkGetCreationDate(int linkQuery, int layLink, out DateTime modified)
		{
			double dateRet;
			// OLE Automation date double, as for the modified date.
			int ret = M_CF.CFQLinkGetCreationDate(linkQuery, layLink, out dateRet);
			if(ret == 0)
				CF.ApiErrorException("CF.QLinkGetCreationDate");
			// Converted with FromOADate; out-of-range values throw ArgumentException.
			modified = DateTime.FromOADate(dateRet);
		}

		/// <summary>
		/// CFQLayerGetModifiedDate - gets the date that the given layer was last 
		/// modified (as given by the operating system).
		/// </summary>
		/// <param name="layQuery">Query ID</param>
		/// <param name="modified">Modification date/time</param>
		public static void QLayerGetModifiedDate(int layQuery, out DateTime modified)
		{
			double dateRet;
			// OA date double from the native side.
			int ret = M_CF.CFQLayerGetModifiedDate(layQuery, out dateRet);
			if(ret == 0)
				CF.ApiErrorException("CF.QLayerGetModifiedDate");
			// Day count plus fraction becomes a DateTime.
			modified = DateTime.FromOADate(dateRet);
		}

		/// <summary>
		/// CFQLayerGetCreationDate - gets the date that the given layer was created
		/// (as given by the operating system).
		/// </summary>
		/// <param name="layQuery">Query ID</param>
		/// <param name="modified">Creation date/time</param>
		public static void QLayerGetCreationDate(int layQuery, out DateTime modified)
		{
			double dateRet;
			// OA date double from the native side.
			int ret = M_CF.CFQLayerGetCreationDate(layQuery, out dateRet);
			if(ret == 0)
				CF.ApiErrorException("CF.QLayerGetCreationDate");
			// Converted with FromOADate, as for the other date getters.
			modified = DateTime.FromOADate(dateRet);
		}

	} // CF

} // Dravarel.MGDS
