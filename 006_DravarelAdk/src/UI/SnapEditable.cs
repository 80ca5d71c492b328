using Dravarel.Adk.UI.Advanced;


namespace Dravarel.Adk.UI {
    /// <summary>
    /// Hittable is 0 and therefore the default value.
    /// </summary>
    public enum SnapEditable {
        /// <summary>No restriction</summary>
        Hittable,

        /// <summary>Restricts snapping to objects in an editable class</summary>
        Modifiable,
        // Further name used by 007.
        Both = Hittable
    };
}
