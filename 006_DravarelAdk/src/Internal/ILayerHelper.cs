/*
 * Internal layer extras: OCD enumeration and wildcard name matching.
 */
using Dravarel.Adk;

namespace Dravarel.Adk.Internal
{
	internal interface ILayerHelper
	{
		OcdEnumerator OcdEnumerator();
		bool NameMatches( string wildname );
	}
}
