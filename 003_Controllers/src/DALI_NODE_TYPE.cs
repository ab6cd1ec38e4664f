using System.Data.SqlClient;

namespace Controllers
{
    /// <summary>
    /// This enum encapsulates all of the different node types.
    /// Note that they are normally prefixed with "DALI_NODE_"
    /// </summary>
    public enum DALI_NODE_TYPE
    {
        /// <summary>
        /// Values are implicit, DALI_NODE_SITE is 0 up to 5; reordering or inserting changes every
        /// later number.
        /// </summary>
        DALI_NODE_SITE,
        DALI_NODE_LEVEL,
        DALI_NODE_CONTROLLER,
        DALI_NODE_GROUP,
        DALI_NODE_CUSTOM,
        DALI_NODE_CUSTOM_ITEM
    };
}
