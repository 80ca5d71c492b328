using System;
using System.Reflection;

[assembly: System.Reflection.AssemblyVersion("11.2.1." + Dravarel.BuildStamp.StampString)]
[assembly: System.Reflection.AssemblyFileVersion("11.2.1")]
[assembly: System.Reflection.AssemblyInformationalVersion("11.2.1." + Dravarel.BuildStamp.StampString)]
[assembly: System.Reflection.AssemblyProduct("Dravarel® MicroGDS®")]
[assembly: System.Reflection.AssemblyCompany(Dravarel.BuildStamp.Company)]
[assembly: System.Reflection.AssemblyTrademark(Dravarel.BuildStamp.Trademark_MicroGDS)]
[assembly: System.Reflection.AssemblyCopyright(Dravarel.BuildStamp.Copyright_1992)]
[assembly: System.CLSCompliant(false)]

[assembly: System.Reflection.AssemblyTitle("MicroGDSHost")]
[assembly: System.Reflection.AssemblyDescription("Enables per-document program state in a root AppDomain.")]

namespace Dravarel {
	/// <summary>
	/// Kept internal, so the constants are visible only inside this assembly, though their values
	/// are written into its metadata wherever the attributes use them.
	/// </summary>
	internal class BuildStamp {
		/// <summary>
		/// Stamp and StampString hold the same number in two forms, and no code ties them together,
		/// so they must be edited together; "11.2.1." plus StampString gives assembly version
		/// 11.2.1.4673, and as an AssemblyVersion component the number must stay within 0 to 65534.
		/// </summary>
		internal const int Stamp = 4673;
		internal const string StampString = "4673";

		internal const string Company = "Dravarel Inc.";
		internal const string Trademark_MicroGDS = "MicroGDS® is a registered trademark of Dravarel Inc.";
		internal const string Copyright_1992 = "Copyright © 1992-2012 Dravarel Inc.";
		internal const string Copyright_1993 = "Copyright © 1993-2012 Dravarel Inc.";
		internal const string Copyright_1994 = "Copyright © 1994-2012 Dravarel Inc.";
		internal const string Copyright_1995 = "Copyright © 1995-2012 Dravarel Inc.";
		internal const string Copyright_1996 = "Copyright © 1996-2012 Dravarel Inc.";
		internal const string Copyright_1997 = "Copyright © 1997-2012 Dravarel Inc.";
		internal const string Copyright_1998 = "Copyright © 1998-2012 Dravarel Inc.";
		internal const string Copyright_1999 = "Copyright © 1999-2012 Dravarel Inc.";
		internal const string Copyright_2000 = "Copyright © 2000-2012 Dravarel Inc.";
		internal const string Copyright_2001 = "Copyright © 2001-2012 Dravarel Inc.";
		internal const string Copyright_2002 = "Copyright © 2002-2012 Dravarel Inc.";
		internal const string Copyright_2003 = "Copyright © 2003-2012 Dravarel Inc.";
		internal const string Copyright_2004 = "Copyright © 2004-2012 Dravarel Inc.";
		internal const string Copyright_2005 = "Copyright © 2005-2012 Dravarel Inc.";
		internal const string Copyright_2006 = "Copyright © 2006-2012 Dravarel Inc.";
		internal const string Copyright_2007 = "Copyright © 2007-2012 Dravarel Inc.";
		internal const string Copyright_2008 = "Copyright © 2008-2012 Dravarel Inc.";
		internal const string Copyright_2009 = "Copyright © 2009-2012 Dravarel Inc.";
		internal const string Copyright_2010 = "Copyright © 2010-2012 Dravarel Inc.";
		internal const string Copyright_2011 = "Copyright © 2011-2012 Dravarel Inc.";
		internal const string Copyright_2012 = "Copyright © 2012 Dravarel Inc.";
	}
}
