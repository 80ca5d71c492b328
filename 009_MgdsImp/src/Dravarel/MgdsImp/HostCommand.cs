using System;
using System.Runtime.InteropServices;

using Dravarel.Adk.UI;

namespace Dravarel.MgdsImp {
  /// <summary>
  /// Created by MicroGDSHost inside a plug-in AppDomain; turns command type names into factory ids
  /// the CAD program keeps, and tells the domain's session to drop closed documents.
  /// </summary>
  /// <remarks>
  /// Ids are GCHandle values: the CAD program reads the type or string behind them and frees them.
  /// </remarks>
  public class HostCommand : MarshalByRefObject {
    /// <summary>
    /// Loads the command type named by an assembly-qualified type name (from this domain's base
    /// folder) and returns the id of a factory for it.
    /// </summary>
    public int CreateMicroGDSCommandFactory(string typeName) {
      Type t = Type.GetType(typeName, true);
      if (!typeof(ICommand).IsAssignableFrom(t)) {
        throw new InvalidCastException(t.AssemblyQualifiedName + " is not a " + typeof(ICommand).FullName);
      }
      return handle(t);
    }

    /// <summary>
    /// Has this domain's session forget the documents the CAD program has closed.
    /// </summary>
    public void PurgeClosedDocuments() {
      ((IDocumentOwner)Dravarel.Adk.MicroGDS.Session.Host).updateDocumentList();
    }

    /// <summary>
    /// Keeps the text of a failure for the CAD program, which reports it; returns its id.
    /// </summary>
    public static int SaveExceptionString(string text) {
      return handle(text);
    }

    static int handle(object target) {
      return GCHandle.ToIntPtr(GCHandle.Alloc(target)).ToInt32();
    }
  }
}
