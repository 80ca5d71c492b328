/*
 * Colour map tied to the AdkDocument passed to its constructor.
 */
namespace  Dravarel.AdkImp
{
    partial class ColorMapImp : Dravarel.Adk.ColorMap
    {
        private AdkDocument m_doc;
        public ColorMapImp (AdkDocument doc)
        {
            m_doc = doc;
        }
    }
}
