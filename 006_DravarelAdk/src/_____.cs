#pragma warning disable 1591 // missing XML comment warning goes off

namespace Dravarel.Adk
{
}
