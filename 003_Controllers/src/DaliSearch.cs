using System;
using System.Collections;

namespace Controllers
{
    /// <summary>Narrows a list of names to those that hold the search text.</summary>
    class DaliSearch
    {
        /// <summary>
        /// The entries of List that contain sSearch (all of them for an empty search), in their
        /// order. bMatchCase compares case-sensitively, bStart only matches at the start of an
        /// entry, bWhole only matches the whole entry.
        /// </summary>
        public ArrayList FilterList(ArrayList List, string sSearch, bool bMatchCase, bool bStart, bool bWhole)
        {
            ArrayList result = new ArrayList();
            StringComparison comparison = bMatchCase ? StringComparison.Ordinal : StringComparison.OrdinalIgnoreCase;
            foreach (string sItem in List)
            {
                int nPos = sItem.IndexOf(sSearch, comparison);
                if (nPos < 0 || (bStart && nPos > 0) || (bWhole && sItem.Length != sSearch.Length))
                    continue;
                result.Add(sItem);
            }
            return result;
        }
    }
}
