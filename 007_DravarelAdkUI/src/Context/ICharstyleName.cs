/*
 * Exposes CharstyleName, a read-only string the implementer supplies.
 */
using System;

namespace Dravarel.Adk.UI.Context
{
	public interface ICharstyleName
	{
		String CharstyleName { get; }
	}
}
