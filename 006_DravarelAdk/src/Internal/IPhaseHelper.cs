/*
 * Declares factories for OVEnumerator and OVPEnumerator, both filtered by accessibility and
 * wildname; only OVEnumerator also takes an instance mode.
 */
namespace Dravarel.Adk.Internal {
    internal interface IPhaseHelper {
        OVEnumerator OVEnumerator(RequiredAccessibility accessibility, string wildname, ObjInstanceMode instanceMode);
        OVPEnumerator OVPEnumerator(RequiredAccessibility accessibility, string wildname);
    }
}
