using System.ComponentModel;
using Dravarel.Adk.UI.Advanced;


namespace Dravarel.Adk.UI {
    /// <summary>
    /// Options for drawing the contents of photo, raster and OLE primitives
    /// </summary> 
    [Description("Options for drawing the contents of photo, raster and OLE primitives")] 
    public enum DrawContents : int {
        /// <summary>Draw the contents</summary>  
        Full,

        /// <summary>Draw the boundary only</summary>  
        None,

        /// <summary>Draw using a dot pattern</summary>  
        DotPattern
    }
}
