/*
 * Declares, for phases and saved views alike, how to adopt an existing one, create a new one or a
 * copy, and enumerate them.
 */
namespace Dravarel.Adk.Internal {
    internal interface IWindowHelper {
        void Adopt(Phase existing, Phase placeBefore);
        /// <summary>
        /// A new phase is made from a layer link number and a status, then placed before
        /// placeBefore.
        /// </summary>
        Phase CreatePhase(int layerLinkNumber, PhaseStatus status, Phase placeBefore);
        Phase CreatePhase(Phase existing, Phase placeBefore);
        PhaseEnumerator PhaseEnumerator();

        void Adopt(SavedView existing);
        SavedView CreateSavedView(string name, View view);
        SavedView CreateSavedView(SavedView existing);
        SavedViewEnumerator SavedViewEnumerator();
    }
}
