using System.Collections.Generic;
using System.Collections;
using Dravarel.Adk.Internal;

namespace Dravarel.Adk
{
    /// <summary>
    /// A collection of charstyles.
    /// </summary>
    public class CharstyleCollection : IEnumerable<Charstyle>
    {
    	private Document m_document;

        internal CharstyleCollection(Document doc)
        {
            this.m_document = doc;
        }

        #region IEnumerable<Charstyle> Members

        /// <summary>
        /// Returns an enumerator that can iterate through a charstyle collection.
        /// </summary>
        /// <returns>A <see cref="Charstyle" /> enumerator such as can be returned by <see cref="Document.Charstyles" />.</returns>
        public IEnumerator<Charstyle> GetEnumerator()
        {
            // The native enumerator starts on its first item. A null there means the collection is
            // empty.
            CharstyleEnumerator charstyleEnum = m_document.Helper.CharstyleEnumerator();
            Charstyle charstyle = charstyleEnum.Charstyle;
            while (charstyle != null)
            {
                Charstyle p = charstyle;
                // The enumerator is advanced before yielding, so the caller's work on the current
                // item cannot disturb the next one.
                charstyle = charstyleEnum.Next();
                yield return p;
            }
        }

        #endregion

        #region IEnumerable Members

        IEnumerator IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }

        #endregion

		/// <summary>
		/// Lookup a charstyle collection entry by name.
		/// </summary>
		/// <returns>Charstyle, or null</returns>
    	public Charstyle this[string name]
		{
			// The lookup is by name and returns null when there is no match.
			get {return m_document.Helper.FindCharstyle(name);}
		}
    }
}
