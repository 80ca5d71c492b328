/*
 * Exposes MaterialName, a read-only string the implementer supplies.
 */
using System;

namespace Dravarel.Adk.UI.Context
{
	public interface IMaterialName
	{
		String MaterialName { get; }
	}
}
