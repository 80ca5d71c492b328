/*
 * Internal contract with one method; implementers supply updateDocumentList, which takes no
 * arguments and returns nothing.
 */
using System.Windows.Forms;

namespace Dravarel.MgdsImp {
  internal interface IDocumentOwner {
    void updateDocumentList();
  }
}
