/*
 * Builds a WinForms tree for one site: a site root, level nodes holding that site's controllers,
 * and a Custom branch of custom zones. FillTree drives the flow. It fetches controllers through
 * the shared LinqSupport instance and calls the private node builders in turn. FillGroups stands
 * apart and hangs groups under whatever node the caller passes. Every node carries a
 * DALINodeObject in its Tag that records the node type and the site, level, controller or ID it
 * stands for. SetCustom reads these tags back to find an existing Custom node.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Dali.Data;

namespace Controllers
{
    class ManageTreeView
    {
        private LinqSupport m_Linq = new LinqSupport();

        //Fill Tree For Controllers and Custom zones
        public TreeNode FillTree(TreeView tvwGateways, int SiteID)
        {
            var child = default(TreeNode);
            var oMyNode = default(TreeNode);
            List<ControllerInfo> oControllers;
            int nLevel;
            // Starts at -1 so the first controller opens a level node. If that controller's level
            // is itself -1, no node is opened and controllers are skipped until the level changes,
            // which the null check below guards.
            int nLastLevel = -1;
            new Controllers.Properties.Settings();
            string sAddress;
            int controllerID;
            // Passed through as the sort order. A level node is opened only when the level differs
            // from the previous controller's, so controllers must arrive grouped by level or a
            // level will appear more than once.
            var sQuery = "SiteID,BuildingLevel descending,ControllerID,Description";

            oControllers = m_Linq.GetControllersResult(SiteID, -1, string.Empty, -1, string.Empty, sQuery);
            // Adds a fresh root to the TreeView on each call, so filling the same site twice gives
            // two site roots.
            oMyNode = SetnSiteID(tvwGateways, SiteID);

            //Fill controllers in the tree
            foreach (var item in oControllers)
            {
                // Value throws InvalidOperationException when BuildingLevel is null.
                nLevel = item.BuildingLevel.Value;
                controllerID = item.ControllerId;
                sAddress = item.Address;
                if (nLastLevel != nLevel)
                {
                    child = SetTree(oMyNode, SiteID, nLevel);
                    nLastLevel = nLevel;
                }
                if (child != null)
                    AddControllerToTree(child, SiteID, nLevel, controllerID, sAddress);
            }

            // Runs after the loop, so the Custom branch sits below every level node.
            FillCustom(oMyNode, SiteID);

            return oMyNode;
        }

        //Add SiteID Item To TreeView
        private TreeNode SetnSiteID(TreeView tvwGateways, int nSiteID)
        {
            var oMyNode = new TreeNode();
            DALINodeObject sNode = new DALINodeObject();

            sNode.NodeType = DALI_NODE_TYPE.DALI_NODE_SITE;
            sNode.SiteID = nSiteID;

            oMyNode.Tag = sNode;
            oMyNode.Text = "SiteCode " + nSiteID.ToString("");
            sNode.Name = oMyNode.Text;
            oMyNode.ImageIndex = 0x0;
            oMyNode.SelectedImageIndex = 0x1;

            tvwGateways.Nodes.Add(oMyNode);

            return oMyNode;
        }

        //Add Level Item To TreeView
        private TreeNode SetTree(TreeNode Node, int SiteID, int nLevel)
        {
            TreeNode child;
            DALINodeObject sNode = new DALINodeObject();

            sNode.NodeType = DALI_NODE_TYPE.DALI_NODE_LEVEL;
            sNode.SiteID = SiteID;
            sNode.Level = nLevel;

            child = new TreeNode();
            child.Tag = sNode;
            // Only the label is shifted, and the Tag keeps the raw level: level 23 shows "Level
            // 003" and level 15 shows "Level -005".
            nLevel = nLevel - 20;
            child.Text = "Level " + nLevel.ToString("000");
            sNode.Name = child.Text;
            child.ImageIndex = 0x0;
            child.SelectedImageIndex = 0x1;

            Node.Nodes.Add(child);

            return child;
        }

        private TreeNode AddCustomToTree(TreeNode Node, int ID, string sName)
        {
            TreeNode child = new TreeNode();
            DALINodeObject sNode = new DALINodeObject();

            sNode.NodeType = DALI_NODE_TYPE.DALI_NODE_CUSTOM_ITEM;
            sNode.ID = ID;
            sNode.Name = sName;

            child.Tag = sNode;
            child.Text = sName;
            child.ImageIndex = 0x3;
            child.SelectedImageIndex = 0x4;

            Node.Nodes.Add(child);

            return child;
        }

        //Add Controller Item To TreeView
        private TreeNode AddControllerToTree(TreeNode Node, int SiteID, int nLevel, int ControllerID, string Address)
        {
            TreeNode child = new TreeNode();
            DALINodeObject sNode = new DALINodeObject();

            sNode.NodeType = DALI_NODE_TYPE.DALI_NODE_CONTROLLER;
            sNode.SiteID = SiteID;
            sNode.Level = nLevel;
            sNode.Controller = ControllerID;

            child.Tag = sNode;
            // Controller 7 at address "A1" gives "ID:007-A1", and the same text becomes the node's
            // Name.
            child.Text = "ID:" + ControllerID.ToString("000") + "-" + Address;
            sNode.Name = child.Text;
            child.ImageIndex = 0x3;
            child.SelectedImageIndex = 0x4;

            Node.Nodes.Add(child);

            return child;
        }

        /// <summary>
        /// FillTree does not call this. The caller picks the parent node, and each call appends
        /// groups again without clearing that node first.
        /// </summary>
        public void FillGroups(TreeNode Node, int nSiteID, int nController, string sFilter)
        {
            List<GroupLevels> groups;
            int nID;
            string sCode;
            string sDescription;

            groups = m_Linq.GetGroupsResult(nSiteID, -1, string.Empty, nController, string.Empty, sFilter);

            //Fill groups in the tree
            foreach (var item in groups)
            {
                // Value throws InvalidOperationException when a group's ID is null.
                nID = item.ID.Value;
                sCode = item.Code;
                sDescription = item.Description;
                AddGroupToTree(Node, nSiteID, nController, sCode, sDescription, nID);
            }
        }

        private TreeNode AddGroupToTree(TreeNode Node, int nSiteID, int nControllerID, string Code, string Description, int ID)
        {
            TreeNode child = new TreeNode();
            DALINodeObject sNode = new DALINodeObject();

            sNode.NodeType = DALI_NODE_TYPE.DALI_NODE_GROUP;
            sNode.SiteID = nSiteID;
            sNode.Controller = nControllerID;
            sNode.ID = ID;
            child.Tag = sNode;
            // Code "01" with description "Hall" gives "GRP:01-Hall".
            child.Text = "GRP:" + Code + "-" + Description;
            sNode.Name = child.Text;
            child.ImageIndex = 0x8;
            child.SelectedImageIndex = 0x9;

            Node.Nodes.Add(child);

            return child;
        }

        public void FillCustom(TreeNode tvwGateways, int SiteID)
        {
            TreeNode child = null;
            List<CustomZone> customs;
            int nID;
            string sName;

            customs = m_Linq.GetCustomZones(SiteID);

            // Reuses and empties an existing Custom node, so refilling replaces the zones rather
            // than doubling them.
            child = SetCustom(tvwGateways);

            //Fill custom zones in the tree
            foreach (var item in customs)
            {
                nID = item.ID;
                // Trim throws NullReferenceException if a zone's Name is null.
                sName = item.Name.Trim();
                AddCustomToTree(child, nID, sName);
            }
        }

        //Add Custom Item To TreeView
        private TreeNode SetCustom(TreeNode tvwGateways)
        {
            DALINodeObject sNode;
            TreeNode child = new TreeNode();

            foreach (TreeNode item in tvwGateways.Nodes)
            {
                // Every child of the passed node must carry a DALINodeObject Tag. Another type
                // throws InvalidCastException, and a null Tag throws NullReferenceException.
                sNode = (DALINodeObject)item.Tag;
                if (sNode.NodeType == DALI_NODE_TYPE.DALI_NODE_CUSTOM)
                {
                    item.Nodes.Clear();
                    return item;
                }
            }

            child = new TreeNode();
            sNode = new DALINodeObject();

            // The Custom node's tag records only its type, with no site ID.
            sNode.NodeType = DALI_NODE_TYPE.DALI_NODE_CUSTOM;
            child.Tag = sNode;
            child.Text = "Custom";
            child.ImageIndex = 0x0;
            child.SelectedImageIndex = 0x1;
            tvwGateways.Nodes.Add(child);

            return child;
        }
    }
}
