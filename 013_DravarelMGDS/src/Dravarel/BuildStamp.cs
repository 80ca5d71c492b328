using System;
using System.Reflection;

//
// General Information about an assembly is controlled through the following 
// set of attributes. Change these attribute values to modify the information
// associated with an assembly.
//
[assembly: AssemblyDescription("MicroGDS™")]
[assembly: AssemblyConfiguration(
"MicroGDS® MGDSNet.DLL (Release+FullIO)")]
[assembly: AssemblyCompany(Dravarel.BuildStamp.Company)]
[assembly: AssemblyProduct(
"MicroGDS® is a registered trademark of Dravarel Inc.\n" +
Dravarel.BuildStamp.Copyright_2012)]
[assembly: AssemblyCopyright(Dravarel.BuildStamp.Copyright_2012)]

[assembly:AssemblyTrademark(Dravarel.BuildStamp.Trademark_MicroGDS)]

//
// Version information for an assembly consists of the following four values:
//
// Major Version
// Minor Version 
// Build Number
// Revision
//
[assembly: AssemblyVersion("8.0." + Dravarel.BuildStamp.StampString + ".0")]
[assembly: System.Runtime.CompilerServices.InternalsVisibleTo("MGDSNet.Tests")]

namespace Dravarel
{
  internal class BuildStamp
  {
    /// <summary>
    /// Stamp and StampString must hold the same number. Attribute arguments must be constant
    /// expressions, and C# cannot fold an int into a constant string, so the version attribute
    /// concatenates the string copy.
    /// </summary>
    internal const int    Stamp            = 4673;
    internal const string StampString      = "4673";
    internal const string Company         = "Dravarel Inc.";
    /// <summary>
    /// Feeds the trademark attribute above.
    /// </summary>
    internal const string Trademark_MicroGDS = "MicroGDS® is a registered trademark of Dravarel Inc.";
    internal const string Copyright_1992   = "Copyright © 1992-2012 Dravarel Inc.";
    internal const string Copyright_1993   = "Copyright © 1993-2012 Dravarel Inc.";
    internal const string Copyright_1994   = "Copyright © 1994-2012 Dravarel Inc.";
    internal const string Copyright_1995   = "Copyright © 1995-2012 Dravarel Inc.";
    internal const string Copyright_1996   = "Copyright © 1996-2012 Dravarel Inc.";
    internal const string Copyright_1997   = "Copyright © 1997-2012 Dravarel Inc.";
    internal const string Copyright_1998   = "Copyright © 1998-2012 Dravarel Inc.";
    internal const string Copyright_1999   = "Copyright © 1999-2012 Dravarel Inc.";
    internal const string Copyright_2000   = "Copyright © 2000-2012 Dravarel Inc.";
    internal const string Copyright_2001   = "Copyright © 2001-2012 Dravarel Inc.";
    internal const string Copyright_2002   = "Copyright © 2002-2012 Dravarel Inc.";
    internal const string Copyright_2003   = "Copyright © 2003-2012 Dravarel Inc.";
    internal const string Copyright_2004   = "Copyright © 2004-2012 Dravarel Inc.";
    internal const string Copyright_2005   = "Copyright © 2005-2012 Dravarel Inc.";
    internal const string Copyright_2006   = "Copyright © 2006-2012 Dravarel Inc.";
    internal const string Copyright_2007   = "Copyright © 2007-2012 Dravarel Inc.";
    internal const string Copyright_2008   = "Copyright © 2008-2012 Dravarel Inc.";
    internal const string Copyright_2009   = "Copyright © 2009-2012 Dravarel Inc.";
    internal const string Copyright_2010   = "Copyright © 2010-2012 Dravarel Inc.";
    internal const string Copyright_2011   = "Copyright © 2011-2012 Dravarel Inc.";
    internal const string Copyright_2012   = "Copyright © 2012 Dravarel Inc.";
  }
}
