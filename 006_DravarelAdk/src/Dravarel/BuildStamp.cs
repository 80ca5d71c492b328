/*
 * Keeps a build number and fixed notice text as compile-time constants. Because they are const,
 * each value is fixed into the code that reads it when that code is built, so a change reaches
 * callers only once they are rebuilt. Being internal, they are visible only within this assembly.
 */
namespace Dravarel
{
	/// <summary>
	/// Has only const members, so nothing is gained by constructing it. Every value is read through
	/// the class name.
	/// </summary>
	internal class BuildStamp
	{
		/// <summary>
		/// Stamp and StampString carry the same number, one as an int and one as text. Nothing
		/// links them, so a change to one must be copied to the other by hand.
		/// </summary>
		internal const int Stamp = 8237;
		internal const string StampString = "8237";
		/// <summary>
		/// Plain notice text with no formatting placeholders.
		/// </summary>
		internal const string Company = "Dravarel Inc.";
		internal const string Trademark_MicroGDS = "MicroGDS® is a registered trademark of Dravarel Inc.";
		/// <summary>
		/// There is one notice per starting year, and each ends at the same final year. Because
		/// they are separate literals, moving the final year means editing every line.
		/// </summary>
		internal const string Copyright_1992 = "Copyright © 1992-2022 Dravarel Inc.";
		internal const string Copyright_1993 = "Copyright © 1993-2022 Dravarel Inc.";
		internal const string Copyright_1994 = "Copyright © 1994-2022 Dravarel Inc.";
		internal const string Copyright_1995 = "Copyright © 1995-2022 Dravarel Inc.";
		internal const string Copyright_1996 = "Copyright © 1996-2022 Dravarel Inc.";
		internal const string Copyright_1997 = "Copyright © 1997-2022 Dravarel Inc.";
		internal const string Copyright_1998 = "Copyright © 1998-2022 Dravarel Inc.";
		internal const string Copyright_1999 = "Copyright © 1999-2022 Dravarel Inc.";
		internal const string Copyright_2000 = "Copyright © 2000-2022 Dravarel Inc.";
		internal const string Copyright_2001 = "Copyright © 2001-2022 Dravarel Inc.";
		internal const string Copyright_2002 = "Copyright © 2002-2022 Dravarel Inc.";
		internal const string Copyright_2003 = "Copyright © 2003-2022 Dravarel Inc.";
		internal const string Copyright_2004 = "Copyright © 2004-2022 Dravarel Inc.";
		internal const string Copyright_2005 = "Copyright © 2005-2022 Dravarel Inc.";
		internal const string Copyright_2006 = "Copyright © 2006-2022 Dravarel Inc.";
		internal const string Copyright_2007 = "Copyright © 2007-2022 Dravarel Inc.";
		internal const string Copyright_2008 = "Copyright © 2008-2022 Dravarel Inc.";
		internal const string Copyright_2009 = "Copyright © 2009-2022 Dravarel Inc.";
		internal const string Copyright_2010 = "Copyright © 2010-2022 Dravarel Inc.";
		internal const string Copyright_2011 = "Copyright © 2011-2022 Dravarel Inc.";
		internal const string Copyright_2012 = "Copyright © 2012-2022 Dravarel Inc.";
		internal const string Copyright_2013 = "Copyright © 2013-2022 Dravarel Inc.";
		internal const string Copyright_2014 = "Copyright © 2014-2022 Dravarel Inc.";
		internal const string Copyright_2015 = "Copyright © 2015-2022 Dravarel Inc.";
		internal const string Copyright_2016 = "Copyright © 2016-2022 Dravarel Inc.";
		internal const string Copyright_2017 = "Copyright © 2017-2022 Dravarel Inc.";
		internal const string Copyright_2018 = "Copyright © 2018-2022 Dravarel Inc.";
		internal const string Copyright_2019 = "Copyright © 2019-2022 Dravarel Inc.";
		internal const string Copyright_2020 = "Copyright © 2020-2022 Dravarel Inc.";
		internal const string Copyright_2021 = "Copyright © 2021-2022 Dravarel Inc.";
		/// <summary>
		/// Here the start and end coincide, so the notice gives a single year instead of a range.
		/// </summary>
		internal const string Copyright_2022 = "Copyright © 2022 Dravarel Inc.";
	}
}
