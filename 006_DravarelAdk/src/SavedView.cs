namespace Dravarel.Adk {
   using System;

   /// <summary>
   /// Abstract, so instances come only from the window helper. Create, CopyTo and MoveTo all check
   /// the window for null first, then cast it to Internal.IWindowHelper. Any Window that does not
   /// implement that interface throws InvalidCastException.
   /// </summary>
   [System.ComponentModel.Description("Represents a MicroGDS saved view")]
   [System.ComponentModel.DefaultProperty("View")]
   public abstract class SavedView {

      /// <summary>Create a new saved view</summary>
      /// <param name="parent">The drawing window the view will be saved in</param>
      /// <param name="name">The name the saved view should have</param>
      /// <param name="view">The drawn-view object to save in the saved view</param>
      /// <returns>The new saved view</returns>
      /// <exception cref="ArgumentNullException"><paramref name="parent"/> is <see langword="null"/></exception>
      public static SavedView Create(Window parent, string name, View view) {
         // Only the window is checked here. A null name or view is passed on unchecked to
         // CreateSavedView.
         if (parent == null)
            throw new ArgumentNullException("parent");
         return ((Internal.IWindowHelper)parent).CreateSavedView(name, view);
      }
      /// <summary>Copy this saved view into a window</summary>
      /// <param name="parent">The drawing window to recreate the saved view in</param>
      /// <returns>The newly created saved view</returns>
      /// <exception cref="ArgumentNullException"><paramref name="parent"/> is <see langword="null"/></exception>
      public SavedView CopyTo(Window parent) {
         if (parent == null)
            throw new ArgumentNullException("parent");
         // This passes the whole saved view rather than its name and view, so the helper builds
         // the copy from this record. The result is a new object, and this one stays in its
         // current window.
         return ((Internal.IWindowHelper)parent).CreateSavedView(this);
      }
      /// <summary>Move this saved view to a different window</summary>
      /// <param name="parent">The drawing window to move the saved view in</param>
      /// <exception cref="ArgumentNullException"><paramref name="parent"/> is <see langword="null"/></exception>
      public void MoveTo(Window parent) {
         // Unlike CopyTo, this returns nothing. The same object is reparented by Adopt, so
         // references held to it stay valid.
         if (parent == null)
            throw new ArgumentNullException("parent");
         ((Internal.IWindowHelper)parent).Adopt(this);
      }

      /// <summary>The ancestor document</summary>
      [System.ComponentModel.Description("The ancestor document")]
      public abstract Document Document { get; }
      /// <summary>Whether the <see cref="SavedView"/> has been deleted from its <see cref="Document"/>.</summary>
      [System.ComponentModel.Description("Whether the SavedView has been deleted from its document")]
      public abstract bool IsDeleted { get; }
      /// <summary>The drawing window containing this saved view.</summary>
      [System.ComponentModel.Description("The drawing Window containing this saved view")]
      public abstract Window Window { get; }

      /// <summary>The saved view's name</summary>
      [System.ComponentModel.Description("The saved view's name")]
      public abstract string Name { get; set; }
      /// <summary>The view saved by this <see cref="SavedView"/> record</summary>
      [System.ComponentModel.Description("The view saved by this SavedView record")]
      public abstract View View { get; set; }

      /// <summary>
      /// After this call IsDeleted is expected to report true for this object.
      /// </summary>
      public abstract void Delete();
   }

}
