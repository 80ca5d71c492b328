/*
 * Alias entry that stores the document, AliasTable.FileClass and name passed to its constructor.
 */
namespace  Dravarel.AdkImp
{
    using Dravarel.Adk;

    partial class AliasInfoImp : Dravarel.Adk.Alias
    {
        private AdkDocument m_document;
        private AliasTable.FileClass m_aliasType;
        private string m_name;

        public  AliasInfoImp(AdkDocument document, AliasTable.FileClass aliasType, string name)
        {
            m_document = document;
            m_aliasType = aliasType;
            m_name = name;
        }
    }
}
