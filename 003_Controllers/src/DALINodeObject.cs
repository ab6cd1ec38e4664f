namespace Controllers
{
    /// <summary>
    /// The Tag of a node of the site tree: its type and the keys it stands for. Keys that a node
    /// type does not fix stay 0.
    /// </summary>
    public class DALINodeObject
    {
        public DALI_NODE_TYPE NodeType;
        public int SiteID;
        /// <summary>The stored building level (20 above the floor number).</summary>
        public int Level;
        public int Controller;
        /// <summary>The group ID of a group node, the zone ID of a custom zone node.</summary>
        public int ID;
        public string Name;
    }
}
