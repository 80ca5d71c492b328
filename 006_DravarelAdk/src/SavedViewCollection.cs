/*
 * Lists a drawing window's saved views through an enumerator from the window's helper, and finds
 * one by name by scanning that list.
 */
namespace Dravarel.Adk {
   using Internal;
   using System.Collections.Generic;

   public class SavedViewCollection : IEnumerable<SavedView> {
      Window m_parent;
      internal SavedViewCollection(Window parent) {
         m_parent = parent;
      }
      
      /// <summary>
      /// The next view is fetched before the current one is yielded, so the enumerator has already
      /// moved past it when the caller gets it; a null view ends the loop.
      /// </summary>
      public IEnumerator<SavedView> GetEnumerator() {
         IWindowHelper pHelp = (IWindowHelper)m_parent;
         SavedViewEnumerator savedViewEnum = pHelp.SavedViewEnumerator();
         SavedView savedView = savedViewEnum.SavedView;
         while (savedView != null) {
            SavedView returned = savedView;
            savedView = savedViewEnum.NextSavedView();
            yield return returned;
         }
      }
      System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() { return GetEnumerator(); }

      /// <summary>
      /// The <see cref="Window"/>'s <see cref="SavedView"/> with a given name.
      /// </summary>
      public SavedView this[string name] {
         get {
            // Case-sensitive; the first match wins, and null means no view has that name.
            foreach (SavedView view in this) {
               if (view.Name == name)
                  return view;
            }
            return null;
         }
      }

   }

}
