/*
 * Main window that shows sites, building levels, controllers, groups and custom zones from a SQL
 * database in a tree and two list views, and acts on the selected row. Selecting a tree node
 * (AfterSelect) fills the controller and group lists through ManageListViews, while a right-click
 * stores the clicked node in m_DNO for the tree context menu. Handlers read list rows back by
 * column position (0 site, 1 controller, 5 group code) and use them to look up IPs, Access file
 * names and graphics paths through LinqSupport. Control actions check the dongle's connect flag,
 * then send ASCII command strings as UDP datagrams to port 1235, either broadcast or to a
 * controller's IP. Import, sync and export of Access .mdb files run on a thread-pool delegate with
 * the form disabled, and finish through Invoke on the UI thread, which rebuilds the tree.
 */
using System;
using System.Data.OleDb;
using System.Data;
using System.Data.SqlClient;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using System.IO;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Net.Sockets;
using System.Net;

using System.Diagnostics;
using DaliSupportMDB;
using DALISQLHelper;

using Controllers.Properties;
using SettingEdit;
using DrameDex;

using PrintableListView;
using DaliUtils;
using WizardXML;
using Dali.Common;

namespace Controllers
{
	public class frmMain : System.Windows.Forms.Form
	{
      /// <summary>
      /// Access-file helper: RetrieveList returns OleDbDataReaders and ExecuteSql runs updates
      /// against the file it has open. The Get, Copy and Export helpers rely on it being open
      /// already; GetGroupDetails opens and closes it itself.
      /// </summary>
      private OPCSupport m_DB				= new OPCSupport();
      private Controllers.Properties.Settings Profile = new Controllers.Properties.Settings();
      /// <summary>
      /// Socket used by PollGroupsStatus; its IPAddress is set before each Open, and it is closed
      /// after the group blocks are read.
      /// </summary>
      private DaliSocket m_DaliSkt			= new DaliSocket();
      private modDALI m_modDali				= new modDALI();
      /// <summary>
      /// After PrimeTheTree this holds the node FillTree returned for the last site; SiteNode falls
      /// back to it when no root node matches a site ID.
      /// </summary>
      private TreeNode m_Node				= null;
      /// <summary>
      /// Collects the gateways built by GetDetails; ShowGroups searches it by ID.
      /// </summary>
      private Gateways m_Gateways			= new Gateways();


      /// <summary>
      /// SQL connection helper, opened and closed around each batch of database work (tree load,
      /// custom zone insert and delete, group status, import).
      /// </summary>
      private DALISQL m_DALISql             = new DALISQL();
      private LinqSupport m_Linq            = new LinqSupport();

      /// <summary>
      /// Tag of the tree node last right-clicked, set in tvwGateways_MouseUp; the tree context menu
      /// handlers and GetSelectedControllers act on it. It stays null until the first right-click.
      /// </summary>
      private DALINodeObject m_DNO          = null;
      /// <summary>
      /// Tag of the node last selected in the tree (AfterSelect); PrimeCurrentGroups and
      /// PrimeCurrentController use it to refill the lists after a column filter change.
      /// </summary>
      private DALINodeObject m_NO_Group = null;

      private string m_ConnectionString     = null;
      private string m_Database = null;  // Access database
      /// <summary>
      /// Full path of the Access file being worked on, set per file in DoImportProject and copied
      /// into gateways by GetDetails.
      /// </summary>
      private string m_FullPath = null;  // Access database
      private string m_IP = null;
      /// <summary>
      /// Folder scanned for *.mdb files on import; loaded from DaliHelper at start and changed by
      /// the Data folder dialog.
      /// </summary>
      private string m_Folder = String.Empty;
      /// <summary>
      /// Controller ID from the last GetDetails call; GetGroups puts it into group node keys.
      /// </summary>
      private int m_PanelID = 0;
      /// <summary>
      /// Cursor of GetNextAddress over the lvwGateways rows; -1 means the next call starts at row
      /// 0.
      /// </summary>
      private int m_PollPosition = 0;
      /// <summary>
      /// Site ID context: PrimeTheTree leaves it at the last site, DoImportProject resets it to -1,
      /// and GetControllerDetails reads it from the Project row only while it is negative.
      /// </summary>
      private int m_SiteID = 0;
      /// <summary>
      /// Full list of group names captured when the search combo is clicked; TextChanged filters
      /// this list and replaces the combo's own items with the result.
      /// </summary>
      private ArrayList m_GroupList     = new ArrayList();
      /// <summary>
      /// Set when the combo text changes because an item was picked, so the next TextChanged skips
      /// filtering once and clears the flag.
      /// </summary>
      private bool m_InternalGroupList  = false;

      private System.ComponentModel.IContainer components;
      private TabControl tabViews;
      private MenuStrip menuStrip1;
      private ToolStripMenuItem mnuClearHighlights;
      private ToolStripMenuItem mnuFindInput;
      private ToolStripMenuItem mnuSelectAll;
      private Timer tmrPoll;
      private ContextMenuStrip contextSeq;
      private ToolStripMenuItem menuitemSeq_Sync;
      private TabPage Gateways;
      private PrintableListView.PrintableListView lvwGateways;
      private ColumnHeader columnHeader1;
      private ColumnHeader columnHeader2;
      private ColumnHeader columnHeader3;
      private ColumnHeader columnHeader4;
      private ColumnHeader columnHeader5;
      private ColumnHeader columnHeader6;
      private ColumnHeader columnHeader7;
      private Timer tmrHolidays;
      private ContextMenuStrip contextHolidays;
      private ToolStripMenuItem mnuSysnHolidays;
      private TreeView tvwGateways;
      private ImageList imageTreeview;
      private TabPage tabGroups;
      private PrintableListView.PrintableListView lvwGroups;
      private ColumnHeader columnHeader8;
      private ColumnHeader columnHeader9;
      private ColumnHeader columnHeader11;
      private ColumnHeader columnHeader77;
      private ColumnHeader columnHeader78;
      private ToolStripMenuItem mnuEditSearchGroups;
      private ToolStripMenuItem lineControllerToolMenuItem;
      private ContextMenuStrip cmenuGroups;
      private ToolStripMenuItem cmenuGroupsDCBMMonitpr;
      private ToolStripMenuItem cmenuGroupsGraphic;
      private ToolStripMenuItem mnuGroupContextStatus;
      private ToolStripMenuItem mnuFileDataFolder;
      private ContextMenuStrip cmenuControllers;
      private ToolStrip toolStrip1;
      private ToolStripButton stripmenuControllerTimer;
      private ToolStripButton mnuControllerCreateCustom;
      private ToolStripMenuItem mnuCustomZone;
      private ToolStripMenuItem mnuCustomZoneCreate;
      private ToolStripMenuItem mnuCustomZoneDelete;
      private ToolStripMenuItem mnuControllersTimers;
      private ToolStripButton mnuSchedules;
      private ToolStripMenuItem mnuControllerSeq;
      private ToolStrip tsGroups;
      private ToolStripComboBox cboGroupSearch;
      private ToolStripSeparator toolStripSeparator1;
      private ToolStripMenuItem mnuFileExit;
      private ToolStripButton mnuGroupOn;
      private ToolStripButton mnuGroupOff;
      private ToolStripMenuItem mnuControllerHolidays;
      private ToolStripMenuItem mnuControllerProperties;
      private ToolStripMenuItem mnuControllerGraphics;
      private ToolStripMenuItem mnuGroupsProperties;
      private ContextMenuStrip cmenuTree;
      private ToolStripMenuItem cmenuTreeProperties;
      private ToolStripMenuItem cmenuTreeGraphics;
      private ToolStripMenuItem controlToolStripMenuItem;
      private ToolStripMenuItem mnuControlMaximum;
      private ToolStripMenuItem mnuControlMinimum;
      private ToolStripMenuItem mnuControlOff;
      private ToolStripSeparator toolStripSeparator3;
      private ToolStripMenuItem cmenuControllerConfigure;
      private ToolStripMenuItem controlToolStripMenuItem1;
      private ToolStripMenuItem maximumToolStripMenuItem;
      private ToolStripMenuItem minimumToolStripMenuItem;
      private ToolStripMenuItem offToolStripMenuItem;
      private ToolStripSeparator toolStripSeparator2;
      private ToolStripMenuItem advancedToolStripMenuItem;
      private ToolStripSeparator toolStripSeparator4;
      private ToolStripMenuItem mnuControllersExport;
      private ToolStripMenuItem mnuControllerUpdate;
      private ToolStripMenuItem mnuControllerWebpage;
      private ToolStripMenuItem mnuGroupsWebpage;
      private ToolStripMenuItem helpToolStripMenuItem;
      private ToolStripMenuItem mnuHelpHelp;
      private ToolStripSeparator toolStripSeparator5;
      private ToolStripMenuItem mnuHelpAbout;
      private HelpProvider helpProvider1;
      private ToolStripMenuItem importToolStripMenuItem;
      private ToolStripMenuItem exportToolStripMenuItem;
      private BackgroundWorker bgwECDSeq;
      private StatusStrip statusStripMain;
      private ToolStripStatusLabel toolStripStatusMainLabel;
      /// <summary>
      /// Dongle state; m_DongleAllowConnect gates every action that sends a UDP command, and
      /// DisplayTitle supplies the window caption.
      /// </summary>
      public DongleSupport m_Dongle = new DongleSupport();
      /// <summary>
      /// Used by ControlCurrentGroup to find a controlling switch for an Off request, and by the
      /// background worker to send the sequence off.
      /// </summary>
      private ECDSupport _ECDXMLSupport = new ECDSupport();
      /// <summary>
      /// Column filter passed to ManageTreeView.FillGroups by PrimeGroups; lvwGroups_ColumnClick
      /// replaces it with a value from settings.
      /// </summary>
      private string m_GroupColumnFilter = "SiteID,ControllerID";
      /// <summary>
      /// Column filter chosen by lvwGateways_ColumnClick and saved to settings as
      /// ControllerCurrentFilter.
      /// </summary>
      private string m_ControlColumnFilter = "SiteID,ControllerID";
      /// <summary>
      /// Names returned by GetType for byte values 0 to 4.
      /// </summary>
      private string[] m_NVType = { "Point", "Light Sensor", "Sequence","Group","Ethernet (UDP)" };
      private string[] m_ProfileType = { "No Change", "Maint", "Action", "Toggle", "Advanced", "Dimmer", "Light Level", "Disabled", "-" };

      /// <summary>
      /// True when the right-clicked node is a controller or a custom zone. AdjustCMenuTree sets
      /// it, and GetSelectedControllers reads it to pick one controller instead of a whole level or
      /// site.
      /// </summary>
      private bool _IsIndividualNodeSelected = false;

		/// <summary>
		/// Builds the form, initialises the dongle, loads the connection settings and fills the
		/// tree. If the first tree load fails with a SQL error, the connection dialog is shown and
		/// the load is tried once more, whatever that second result is.
		/// </summary>
		public frmMain()
		{
			InitializeComponent();
            // Mono's ToolStripComboBox does not raise its Click for a click on the combo box.
            if (Type.GetType("Mono.Runtime") != null)
                cboGroupSearch.ComboBox.Click += new System.EventHandler(this.cboGroupSearch_Click);
            Settings property = new Settings();
            DateTime timeNow = new DateTime(2011, 11, 30);
            // The dongle is initialised and primed before its title is read here and before its
            // connect flag is read by any handler.
            m_Dongle.DongleInitialise();
            m_Dongle.DonglePrimeRuntime();

           // determine the folder for the Access db files
           m_Folder = DaliHelper.GetAccessDbFolder();
           // Kept in m_ConnectionString for later Open calls, such as the group status poll and
           // the custom zone insert and delete.
           m_ConnectionString = DaliHelper.GetConnectionString();
           // A static field, so every LinqSupport instance shares it, including the ones the menu
           // handlers create locally.
           LinqSupport.m_ConnectionString = DaliHelper.GetConnectionString();
           this.Text = m_Dongle.DisplayTitle();
           // Set to -1 so the first GetNextAddress call starts polling at row 0.
           m_PollPosition = -1;

           // PrimeTheTree returns false only for a SqlException; other errors are shown to the
           // user but still count as success.
           var primeSuccessful = PrimeTheTree();
           if (!primeSuccessful)
           {
               ShowDBOptionsDialog();
               // Reloaded so that the retry uses whatever connection string the dialog saved.
               LinqSupport.m_ConnectionString = DaliHelper.GetConnectionString();
               PrimeTheTree();
           }
        }


        /// <summary>
        /// Maps a type byte to a display name: values 0 to 4 index m_NVType (for example 2 gives
        /// "Sequence"), and any larger value gives "Null".
        /// </summary>
        string GetType(byte Value)
        {
            string sRtn;

            if (Value >= 0 && Value <= 4)
            {
                sRtn = m_NVType[Value];
            }
            else
            {
                sRtn = "Null";
            }
            return (sRtn);
        }

        private void cmdFolder_Click(object sender, System.EventArgs e)
        {
        }

        /// <summary>
        /// Rebuilds the whole tree: clears it, adds one subtree per site ID from m_Linq through
        /// ManageTreeView.FillTree, then adds groups under every third-level node. Returns false
        /// only when a SqlException is thrown; any other exception is shown in a message box and
        /// true is still returned, possibly with a partly built tree.
        /// </summary>
        private bool PrimeTheTree()
        {
            DALI_NODE_TYPE type;

            try
            {
                ManageTreeView mtreeview = new ManageTreeView();

                // Clearing first stops a rebuild after an import, sync or export from adding the
                // sites a second time.
                tvwGateways.Nodes.Clear();

                // Open the database
                m_DALISql.Open(DaliHelper.GetConnectionString());
                // Get a set of site name site numbers
                ArrayList sites = m_Linq.GetUniqueSiteID();
                // Each site's FillTree result overwrites m_Node and m_SiteID. After loading, both
                // refer to the last site.
                foreach (int site in sites)
                {
                    m_SiteID = site;
                    m_Node = mtreeview.FillTree(tvwGateways, site);
                }
                // PrimeGroups walks every site's controllers, so it runs once, after all sites.
                PrimeGroups();

                m_DALISql.Close();
            }
            catch (SqlException)
            {
               MessageBox.Show("Failed to connect to database.", "ERROR");
               return false;
            }
            catch (System.Exception excep)
            {
               MessageBox.Show(excep.Message);
            }

            return true;
        }


        private void ShowDBOptionsDialog()
        {
            Settings property = new Settings();

            // Get the current configuration file.
            System.Configuration.Configuration config = System.Configuration.ConfigurationManager.OpenExeConfiguration(System.Configuration.ConfigurationUserLevel.None);

            // Get the connection strings.
            System.Configuration.ConnectionStringSettingsCollection connectionStringsSection = System.Configuration.ConfigurationManager.ConnectionStrings;

            string fileName = "ConnectionString.ini";
            // Append is false, so the file in the working directory is created or emptied as soon
            // as the writer opens, before the dialog is shown. It gets new content only when a
            // modified string is confirmed.
            using (StreamWriter file = new StreamWriter(fileName, false))
            {
                var connectionString = connectionStringsSection[1];
                MonitorConnectionString.BuildString dialog = new MonitorConnectionString.BuildString();
                dialog.ConnectionString = DaliHelper.GetConnectionString();
                if (dialog.ShowDialog())
                {
                    if (dialog.Modified)
                    {
                        // The string goes to the ini file first and then to the config; if
                        // UpdateConnectionString throws, the using block still closes the writer.
                        file.WriteLine(dialog.ConnectionString);
                        // Update the config
                        DaliHelper.UpdateConnectionString(dialog.ConnectionString);

                        // Update connection string for scheduler service - config
                        try
                        {
                            // A failure to update the scheduler's config or to restart the
                            // scheduler service is only logged; the change already saved for this
                            // program stays.
                            DaliHelper.UpdateConnectionString("BMScheduler.exe", dialog.ConnectionString);
                            DaliHelper.RestartService("DALIBuildings Scheduler");
                        }
                        catch (Exception ex)
                        {
                            DaliLogger.Error("Error updating BMScheduler config.", ex);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Populate the groups in the tree view 
        /// </summary>
        private void PrimeGroups()
        {
            DALINodeObject dno;
            ManageTreeView mtreeview = new ManageTreeView();
            // Walks three levels down from each root. Every third-level node must carry a
            // DALINodeObject tag, whose SiteID and Controller select the groups FillGroups adds
            // beneath it; any other tag type throws InvalidCastException, which ends up in
            // PrimeTheTree's general catch.
            foreach (TreeNode Node1 in tvwGateways.Nodes)
                foreach (TreeNode Node2 in Node1.Nodes)
                    foreach (TreeNode Node3 in Node2.Nodes)
                    {
                        dno = (DALINodeObject)Node3.Tag;
                        mtreeview.FillGroups(Node3, dno.SiteID, dno.Controller, m_GroupColumnFilter);
                    }
        }
        /// <summary>
        /// Reads the first row of the open Access file's Project table into a new Gateway, records
        /// its ID and IP in m_PanelID and m_IP, and adds it to m_Gateways. Exceptions are rethrown
        /// to the caller.
        /// </summary>
        private void GetDetails()
        {
           OleDbDataReader odr;
           string sSQL;

           Gateway gw = new Gateway();

           try
           {
              try
              {
                 // The query that includes [Level] is tried first. If it fails, the same query
                 // without that column is run, and the Level read below then fails and sets 0.
                 sSQL= "SELECT Description,AltSiteID,IPAddress,LoopA,LoopB,[Level] FROM Project";
                  odr  = m_DB.RetrieveList(sSQL);
                  // With an empty Project table the reads below throw, and the exception reaches
                  // the caller.
                  odr.Read();
              }
              catch (System.Exception)
              {
                  sSQL = "SELECT Description,AltSiteID,IPAddress,LoopA,LoopB FROM Project";
                  odr = m_DB.RetrieveList(sSQL);
                  odr.Read();
              }


              gw.Database=m_Database;
              gw.FullPath=m_FullPath;

              if (odr.IsDBNull(0) == true)
              {
                 gw.Description=string.Empty;
              }
              else
              {
                 gw.Description=odr.GetString(0);
              }

              // AltSiteID is read with no null check, so a NULL there throws.
              gw.ID=odr.GetInt32(1);
              m_PanelID=gw.ID;

              if (odr.IsDBNull(2) == true)
              {
                 gw.IP=string.Empty;
              }
              else
              {
                 gw.IP=odr.GetString(2);
              }

              m_IP=gw.IP;


              if (odr.IsDBNull(3) == true)
              {
                 gw.LoopA=string.Empty;
              }
              else
              {
                 gw.LoopA=odr.GetString(3);
              }


              if (odr.IsDBNull(4) == true)
              {
                 gw.LoopB=string.Empty;
              }
              else
              {
                 gw.LoopB=odr.GetString(4);
              }

                  // Index 5 exists only when the first query succeeded, so after the fallback
                  // query Level becomes 0; a NULL Level also gives 0.
                  try{
                            gw.Level=odr.GetInt16(5);
                            }
                            catch (System.Exception)
                            {
                                gw.Level=0;
                            }

              // The reader is closed before the gateway is added to m_Gateways.
              odr.Close();

              m_Gateways.Add(gw);
           }

           catch (System.Exception)
           {
              throw;
           }
       }

        /// <summary>
        /// Adds a root "Level" node for a gateway, shifting the stored level down by 20. A Level of
        /// 23 gives Tag "LR003" and text "Level 003"; a Level of 15 gives "-005".
        /// </summary>
        private TreeNode SetTree(Gateway gw)
        {
            int nLevel = gw.Level;
            nLevel -= 20;

           // Add the top levels
            TreeNode Node = new TreeNode();

            Node.Tag = "LR" + nLevel.ToString("000");
            Node.Text = "Level " + nLevel.ToString("000");
            Node.ImageIndex = 0;
            Node.SelectedImageIndex = 1;

            tvwGateways.Nodes.Add(Node);

            return(Node);
        }

        /// <summary>
        /// Adds a child node under Node for the gateway. Unlike SetTree, the tag keeps the raw
        /// level, so Level 23 with ID 5 gives Tag "LI023" and text "ID:005".
        /// </summary>
        private TreeNode AddToTree(TreeNode Node, Gateway gw)
        {

                    TreeNode NewNode = new TreeNode();

                    NewNode.Tag = "LI" + gw.Level.ToString("000");
                    NewNode.Text = "ID:" + gw.ID.ToString("000");
                    NewNode.ImageIndex = 3;
                    NewNode.SelectedImageIndex = 4;

                    Node.Nodes.Add(NewNode);

            return (NewNode);
        }



        /// <summary>
        /// Shows the Access groups of the gateway with ID nID in lvwGroups; an unknown ID returns
        /// without clearing the list.
        /// </summary>
        private void ShowGroups(int nID)
      {
         Gateway gw=m_Gateways.FindGateway(nID);

         if (gw==null)
            return;

         lvwGroups.Items.Clear();
         GetGroupDetails(gw);
         tabViews.SelectedIndex=8;
      }

        /// <summary>
        /// Opens the gateway's Access file, lists its enabled groups in ID order into lvwGroups
        /// (gateway ID as three digits, then code and description), and closes the file again. NULL
        /// codes and descriptions are shown as empty strings; a NULL ID throws.
        /// </summary>
        private void GetGroupDetails(Gateway gw)
        {
            OleDbDataReader odr;
            string sSQL;

            // One DaliGroups instance is reused for every row; only its values are copied into the
            // list items.
            DaliGroups dg = new DaliGroups();

            m_Database = gw.Database;
            m_DB.Open(gw.FullPath);

            sSQL = "SELECT ID,Code,Description FROM Groups WHERE Enabled = true ORDER BY ID";
            odr = m_DB.RetrieveList(sSQL);
            while (odr.Read())
            {
                dg.ID = odr.GetInt32(0);
                if (odr.IsDBNull(1) == true)
                {
                    dg.Code = string.Empty;
                }
                else
                {
                    dg.Code = odr.GetString(1);
                }

                if (odr.IsDBNull(2) == true)
                {
                    dg.Description = string.Empty;
                }
                else
                {
                    dg.Description = odr.GetString(2);
                }


                ListViewItem item;

                item = lvwGroups.Items.Add(gw.ID.ToString("000"));
                item.SubItems.Add(dg.Code);
                item.SubItems.Add(dg.Description);
            }

            odr.Close();
            m_DB.Close();
        }

        /// <summary>
        /// Adds a tree node under Node for each enabled group in the Access file m_DB already has
        /// open, in ID order. The node keys use m_PanelID, so GetDetails must have run for the same
        /// file first: panel 7 with group 12 gives key "GRP:007:12" and text "code:description".
        /// </summary>
        private void GetGroups(TreeNode Node)
        {
            OleDbDataReader odr;
            string sSQL;

            sSQL = "SELECT ID,Code,Description FROM Groups WHERE Enabled = true ORDER BY ID";
            odr = m_DB.RetrieveList(sSQL);
            while (odr.Read())
            {
               int nGroup;
               string sCode;
               string sDescription;

               nGroup=odr.GetInt32(0);

               if (odr.IsDBNull(1) == true)
               {
                  sCode = string.Empty;
               }
               else
               {
                  sCode=odr.GetString(1);
               }

               if (odr.IsDBNull(2) == true)
               {
                  sDescription = string.Empty;
               }
               else
               {
                  sDescription=odr.GetString(2);
               }

                TreeNode NewNode = new TreeNode();

                NewNode=Node.Nodes.Add("GRP:" + m_PanelID.ToString("000") + ":" + nGroup.ToString("00"),sCode + ":" + sDescription);
                NewNode.ImageIndex = 8;
                NewNode.SelectedImageIndex = 9;
            }
            odr.Close();
        }

        /// <summary>
        /// Moves m_PollPosition to the next checked row of lvwGateways and returns that row with
        /// its IP. Once the end is passed it returns false and resets the cursor to -1. With three
        /// rows and only row 2 checked, the first call returns row 2 and leaves the cursor at 2;
        /// the next call moves it to 3, resets it to -1 and returns false.
        /// </summary>
        private bool GetNextAddress(out ListViewItem Item, out string sIP)
        {
            bool bRun=false;
            sIP = string.Empty;
            Item = null;
            m_PollPosition++;

            // Also handles the state a pass leaves when it finds no checked row, where the cursor
            // equals the row count.
            if (m_PollPosition >= lvwGateways.Items.Count)
            {
                m_PollPosition=-1;
                return false;
            }

            try
            {
                while (m_PollPosition < lvwGateways.Items.Count)
                {
                    // The post-increment moves past the row just read, so the decrement below puts
                    // the cursor back on the returned row, and the next call's increment moves to
                    // the row after it.
                    Item = lvwGateways.Items[m_PollPosition++];

                    if (Item.Checked == true)
                    {
                        ExtractItemData(Item, out sIP);
                        m_PollPosition--;
                        return true;
                    }
                }
            }
            catch
            {
               // probably no more items left
            }

            return bRun;
        }

        /// <summary>
        /// Copies column 0 into m_Database and column 1 into sIP. If the row has fewer columns, the
        /// exception is swallowed: the values set so far stay, and sIP stays empty.
        /// </summary>
        private void ExtractItemData(ListViewItem Item, out string sIP)
        {
            sIP = string.Empty;

            try
            {
                m_Database = Item.SubItems[0].Text;
                sIP = Item.SubItems[1].Text;
            }
            catch
            {
            }
        }


        private void tmrPoll_Tick(object sender, System.EventArgs e)
        {
        }

      private void mnuSaveAs_Click(object sender, System.EventArgs e)
      {
      }

      private void tvwGateways_NodeMouseClick(object sender, TreeNodeMouseClickEventArgs e)
      {
      }

      /// <summary>
      /// Refreshes both list views for the node just selected: a site node fills them for the whole
      /// site, a level node for that level, a controller node for one controller, and a custom zone
      /// node through its ID. Group On/Off and the controller tool buttons stay disabled until a
      /// row is selected again; Delete Custom is enabled only for custom zones.
      /// </summary>
      private void tvwGateways_AfterSelect(object sender, TreeViewEventArgs e)
      {
          mnuGroupOn.Enabled=false;
          mnuGroupOff.Enabled = false;

          ManageListViews mlistviews = new ManageListViews();
          try
          {
              m_NO_Group = (DALINodeObject)tvwGateways.SelectedNode.Tag;
          
              ClearToolStrip();
              mnuCustomZoneDelete.Enabled = false;
              lvwGateways.Tag = tvwGateways.SelectedNode.Text;

              switch (m_NO_Group.NodeType)
              {                  
                  case    DALI_NODE_TYPE.DALI_NODE_SITE:
                      // A site node passes -1 for the level and controller it doesn't carry; a
                      // level node passes -1 only for the controller.
                      mlistviews.FillControllerView(lvwGateways, m_NO_Group.SiteID, -1, -1);
                      mlistviews.FillGroupView(lvwGroups, m_NO_Group.SiteID, -1, -1);
                      break;

                  case    DALI_NODE_TYPE.DALI_NODE_LEVEL:
                      mlistviews.FillControllerView(lvwGateways, m_NO_Group.SiteID, m_NO_Group.Level, -1);
                      mlistviews.FillGroupView(lvwGroups, m_NO_Group.SiteID, m_NO_Group.Level, -1);
                      break;

                  case    DALI_NODE_TYPE.DALI_NODE_CONTROLLER:
                      mlistviews.FillControllerView(lvwGateways, m_NO_Group.SiteID, m_NO_Group.Level, m_NO_Group.Controller);
                      mlistviews.FillGroupView(lvwGroups, m_NO_Group.SiteID, m_NO_Group.Level, m_NO_Group.Controller);
                      break;

                    case DALI_NODE_TYPE.DALI_NODE_CUSTOM_ITEM:
                      mlistviews.FillControllerView(lvwGateways, lvwGroups, m_NO_Group.ID);
                      mnuCustomZoneDelete.Enabled = true;
                      break;
              }
          }
          catch (System.Exception excep)
          {
              // Exceptions, including a null selection or a tag that isn't a DALINodeObject, are
              // only written to the console.
              Console.WriteLine(excep.Message);
          }
      }

        /// <summary>
        /// Refills only lvwGroups for m_NO_Group, the last selected node, using the same rules as
        /// AfterSelect; it runs after a group column filter change. Before any selection m_NO_Group
        /// is null, and the NullReferenceException is written to the console.
        /// </summary>
        private void PrimeCurrentGroups()
        {
            ManageListViews mlistviews = new ManageListViews();
            try
            {
                switch (m_NO_Group.NodeType)
                {
                    case DALI_NODE_TYPE.DALI_NODE_SITE:
                        mlistviews.FillGroupView(lvwGroups, m_NO_Group.SiteID, -1, -1);
                        break;

                    case DALI_NODE_TYPE.DALI_NODE_LEVEL:
                        mlistviews.FillGroupView(lvwGroups, m_NO_Group.SiteID, m_NO_Group.Level, -1);
                        break;

                    case DALI_NODE_TYPE.DALI_NODE_CONTROLLER:
                        mlistviews.FillGroupView(lvwGroups, m_NO_Group.SiteID, m_NO_Group.Level, m_NO_Group.Controller);
                        break;

                    case DALI_NODE_TYPE.DALI_NODE_CUSTOM_ITEM:
                        // For a custom zone this fill call reloads both list views, not only the
                        // groups.
                        mlistviews.FillControllerView(lvwGateways, lvwGroups, m_NO_Group.ID);
                        break;
                }
            }
            catch (System.Exception excep)
            {
                Console.WriteLine(excep.Message);
            }


        }
        /// <summary>
        /// Refills only lvwGateways for the last selected node after a controller column filter
        /// change. A custom zone node matches no case, so its list stays as it is.
        /// </summary>
        private void PrimeCurrentController()
        {
            ManageListViews mlistviews = new ManageListViews();
            try
            {
                switch (m_NO_Group.NodeType)
                {
                    case DALI_NODE_TYPE.DALI_NODE_SITE:
                        mlistviews.FillControllerView(lvwGateways, m_NO_Group.SiteID, -1, -1);
                        break;

                    case DALI_NODE_TYPE.DALI_NODE_LEVEL:
                        mlistviews.FillControllerView(lvwGateways, m_NO_Group.SiteID, m_NO_Group.Level, -1);
                        break;

                    case DALI_NODE_TYPE.DALI_NODE_CONTROLLER:
                        mlistviews.FillControllerView(lvwGateways, m_NO_Group.SiteID, m_NO_Group.Level, m_NO_Group.Controller);
                        break;
                }
            }
            catch (System.Exception excep)
            {
                Console.WriteLine(excep.Message);
            }


        }

      /// <summary>
      /// Disables the controller commands; lvwGateways_SelectedIndexChanged enables the same five
      /// items again when a row is selected.
      /// </summary>
      private void ClearToolStrip()
      {
         stripmenuControllerTimer.Enabled=false;
         mnuControllersTimers.Enabled=false;
         mnuCustomZoneCreate.Enabled=false;
         mnuControllerSeq.Enabled=false;

         mnuControllerHolidays.Enabled=false;
      }

      /// <summary>
      /// Parses everything after the first three characters as an integer, which matches the
      /// "ID:nnn" text AddToTree writes: "ID:005" gives 5. A string shorter than three characters,
      /// or with non-digits after them, throws.
      /// </summary>
      int ExtractID(string Path)
      {
         int nPanelID=-1;
         
         string sPanelID=Path.Substring(3);
         nPanelID= int.Parse(sPanelID);

         return(nPanelID);
      }

      private void tvwGateways_DoubleClick(object sender, System.EventArgs e)
      {

      }

      /// <summary>
      /// Fills a ControllerInfo from the first Project row of the open Access file and tags it with
      /// m_Database; when m_SiteID is negative, the site ID is taken from the row. Any exception is
      /// shown in a message box, and the partly filled object is still returned through data.
      /// </summary>
      private void GetControllerDetails(out Dali.Data.ControllerInfo data)
      {
          data = new Dali.Data.ControllerInfo();

          try
          {
              OleDbDataReader odr;
              string sSQL;

              sSQL = "SELECT* FROM Project";
              odr = m_DB.RetrieveList(sSQL);
              odr.Read();

              data.Controllerdb = m_Database;
              if (m_SiteID < 0)
              {
                  m_SiteID = (int)odr["SiteID"];
              }
              data.SiteId = m_SiteID;
              data.ControllerId = (int)odr["AltSiteID"];
              data.Description = ReadString(odr, "Description");
              data.Address = ReadString(odr, "Address");
              data.Location = ReadString(odr, "Location");
              // Unboxing a DBNull into a nullable type throws, so a NULL in any of these cast
              // columns ends the read at that point.
              data.Longitude = (double?)odr["Longitude"];
              data.Latitude = (double?)odr["Latitude"];
              // Unboxing needs the exact stored type, so the value is unboxed as short and then
              // widened to int; unboxing a short straight to int? would throw.
              data.TimeBias = (int?)(short?)odr["TimeBias"];
              data.StandardText = ReadString(odr, "StandardText");
              data.SummerText = ReadString(odr, "SummerText");
              data.IPAddress = ReadString(odr, "IPAddress");
              data.SubnetMask = ReadString(odr, "Subnetmask");
              data.LineA = ReadString(odr, "LoopA");
              data.LineB = ReadString(odr, "LoopB");
              data.BuildingLevel = (int?)(short?)odr["Level"];
          }
          catch (SqlException excep)
          {
              MessageBox.Show(excep.Message);
          }
          catch (System.Exception excep)
          {
              MessageBox.Show(excep.Message);
          }
      }

      /// <summary>
      /// Copies every enabled Groups row of the open Access file into the SQL store through
      /// m_Linq.InsertGroups, stamped with the given site and controller IDs. A new Group object is
      /// built per row. All exceptions are swallowed, so a failing row ends the copy without any
      /// message.
      /// </summary>
      private void CopyGroups(int SiteID, int ControllerID)
      {
          OleDbDataReader odr;
          string sSQL;

          sSQL = "SELECT * FROM Groups WHERE Enabled = true ORDER BY ID";

          try
          {
              odr = m_DB.RetrieveList(sSQL);

              while (odr.Read())
              {
                  Dali.Data.Group dg = new Dali.Data.Group();
                  dg.SiteId = SiteID;
                  dg.ControllerId = ControllerID;
                  dg.Id = (int?)odr["ID"];
                  dg.Code = ReadString(odr, "Code");
                  dg.Description = ReadString(odr, "Description");
                  dg.CategoryId = (int?)odr["CategoryID"];
                  dg.Inputs = ReadString(odr, "Inputs");
                  dg.Outputs = ReadString(odr, "Outputs");
                  dg.Points = ReadString(odr, "Points");
                  dg.Schedule = ReadString(odr, "Schedule");
                  dg.ScheduleFlags = ReadString(odr, "ScheduleFlags");
                  dg.NVs = ReadString(odr, "NVs");
                  dg.Notes = ReadString(odr, "Notes");
                  dg.SelectorId = (int?)odr["SelectorID"];
                  m_Linq.InsertGroups(dg);
              }

              odr.Close();
          }
          catch (SqlException)
          {
          }
          catch (System.Exception)
          {
          }
      }

      /// <summary>
      /// Copies enabled Timer rows into the SQL store for the given site and controller. One Timer
      /// instance is reused: the IDs are set once before the loop, and every other field is
      /// overwritten per row before InsertTimer. Suspended is always written as false. An
      /// exception, such as a NULL in a cast column, stops the copy and is written to the console.
      /// </summary>
      private void CopyTimers(int SiteID, int ControllerID)
      {
          OleDbDataReader odr;
          string sSQL;
          Dali.Data.Timer ti = new Dali.Data.Timer();

          sSQL = "SELECT * FROM Timer WHERE Enabled = TRUE ORDER BY ID";

          try
          {
              odr = m_DB.RetrieveList(sSQL);
              ti.SiteId = SiteID;
              ti.ControllerId = ControllerID;


              while (odr.Read())
              {
                  ti.Id = (int?)odr["ID"];
                  ti.Code = ReadString(odr, "Code");
                  ti.Description = ReadString(odr, "Description");
                  ti.Enabled = (bool?)odr["Enabled"];
                  ti.Suspended = false;
                  ti.StartDate = (DateTime?)odr["StartDate"];
                  // Duration, Mask and Style are unboxed as short and Frequency as byte before
                  // widening, since an unboxing cast must name the stored type.
                  ti.Duration = (int?)(short?)odr["Duration"];
                  ti.Frequency = (byte?)odr["Frequency"];
                  ti.Mask = (int?)(short?)odr["Mask"];
                  ti.Style = (int?)(short?)odr["Style"];
                  ti.StartTime = (int?)odr["StartTime"];
                  ti.EndTime = (int?)odr["EndTime"];
                  ti.Interval = (int?)odr["Interval"];
                  m_Linq.InsertTimer(ti);
              }

              odr.Close();
          }
          catch (System.Exception excep)
          {
              Console.WriteLine(excep.Message);
          }
      }

      /// <summary>
      /// Copies enabled Sequences rows (ID, code, description, enabled flag, steps) for the given
      /// site and controller, reusing one Sequence instance as CopyTimers does. Errors stop the
      /// copy and go to the console.
      /// </summary>
      private void CopySequences(int SiteID, int ControllerID)
      {
          OleDbDataReader odr;
          string sSQL;

          Dali.Data.Sequence Seq = new Dali.Data.Sequence();
          sSQL = "SELECT * FROM Sequences WHERE Enabled = true ORDER BY ID";

          try
          {
              odr = m_DB.RetrieveList(sSQL);
              Seq.SiteId = SiteID;
              Seq.ControllerId = ControllerID;


              while (odr.Read())
              {
                  Seq.Id = (int?)odr["ID"];
                  Seq.Code = ReadString(odr, "Code");
                  Seq.Description = ReadString(odr, "Description");
                  Seq.Enabled = (bool?)odr["Enabled"];
                  Seq.Steps = ReadString(odr, "Steps");

                  m_Linq.InsertSequence(Seq);
              }

              odr.Close();
          }
          catch (System.Exception excep)
          {
              Console.WriteLine(excep.Message);
          }
      }

      /// <summary>
      /// Copies all Holidays rows, enabled or not, for the given site and controller, building a
      /// new Holiday per row.
      /// </summary>
      private void CopyHolidays(int SiteID, int ControllerID)
      {
          OleDbDataReader odr;
          string sSQL;

          sSQL = "SELECT * FROM Holidays ORDER BY ID";

          try
          {
              odr = m_DB.RetrieveList(sSQL);

              while (odr.Read())
              {
                  short sDuration;
                  int nID;

                  Dali.Data.Holiday hol = new Dali.Data.Holiday();
                  hol.SiteId = SiteID;
                  hol.ControllerId = ControllerID;
                  hol.Id = (int?)odr["ID"];
                  hol.Code = ReadString(odr, "Code");
                  // A blank code is replaced with "HOL" plus the ID in at least two digits: ID 3
                  // gives "HOL03", ID 123 gives "HOL123". A NULL ID has already thrown at the cast
                  // above.
                  nID = hol.Id.Value;
                  if (hol.Code == string.Empty)
                      hol.Code = "HOL" + nID.ToString("00");
                  hol.Description = ReadString(odr, "Description");
                  hol.Enabled = (bool?)odr["Enabled"];
                  hol.StartDate = (DateTime?)odr["Date"];
                  // Duration is unboxed as short, so a NULL or any other stored type throws and
                  // ends the copy.
                  sDuration = (short)odr["Duration"];
                  hol.Duration=(int?)sDuration;

                  m_Linq.InsertHolidays(hol);
              }

              odr.Close();
          }
          catch (System.Exception excep)
          {
              Console.WriteLine(excep.Message);
          }
      }

      // Reads a string and makes sure any trailing spaces are trimmed.
      private string ReadString(OleDbDataReader rd, string sField)
      {
          string val;

          try
          {
              val = (string)rd[sField];
              val = val.Trim();
          } catch (Exception)
          {
              // A DBNull value fails the string cast and a missing column fails the lookup, so
              // both come back as an empty string, just like a blank field.
              val = string.Empty;
          }

          return val;
      }

      /// <summary>
      /// Runs the group search dialog and shows the first match: both lists are filled for its
      /// site, level and controller, then its code is selected in lvwGroups. An empty result list,
      /// or a match with no building level, throws here, because nothing catches it.
      /// </summary>
      private void mnuEditSearchGroups_Click(object sender, EventArgs e)
      {
      
          dlgSearchGroups form = new dlgSearchGroups();
          ManageListViews mlistviews = new ManageListViews();

          if (form.ShowDialog(this) == DialogResult.OK)
          {
              List<Dali.Data.GroupLevels> lgroup = form.m_Groups;

              Dali.Data.GroupLevels dGroup = lgroup[0];
              ClearToolStrip();

              mlistviews.FillControllerView(lvwGateways, dGroup.SiteID, dGroup.BuildingLevel.Value, dGroup.ControllerID);
              mlistviews.FillGroupView(lvwGroups, dGroup.SiteID, dGroup.BuildingLevel.Value, dGroup.ControllerID);

              //select the group code
              mlistviews.SelectGroupCode(lvwGroups, dGroup.Code);
          }
      }

      /// <summary>
      /// Runs the controller search dialog and loads its group and controller results straight into
      /// the two list views.
      /// </summary>
      private void lineControllerToolMenuItem_Click(object sender, EventArgs e)
      {
          dlgSearchControllers form = new dlgSearchControllers();
          ManageListViews mlistviews = new ManageListViews();

          if (form.ShowDialog()==DialogResult.OK)
          {
              List<Dali.Data.GroupLevels> lgroup = form.m_Groups;

              ClearToolStrip();
              mlistviews.FillGroupView(lvwGroups, lgroup);

              List<Dali.Data.ControllerInfo> lcontrol = form.m_Controllers;
              mlistviews.FillControllerView(lvwGateways, lcontrol);
          }
      }

        /// <summary>
        /// Reads the site (column 0) and controller (column 1) from the focused row, looks up that
        /// controller's Access file name, and opens it in the external editor. A non-numeric cell
        /// makes int.Parse throw.
        /// </summary>
        private void lvwGateways_DoubleClick(object sender, EventArgs e)
        {
            if (lvwGateways.FocusedItem == null)
            {
                return;
            }
            string sDatabase;

            int nPanelID = 0;
            int ID = 0;
            

            string s = lvwGateways.FocusedItem.SubItems[0].Text.Trim();
            nPanelID = int.Parse(s);
            s = lvwGateways.FocusedItem.SubItems[1].Text.Trim();
            ID = int.Parse(s);

            sDatabase=m_Linq.GetControllerdb(nPanelID, ID);
            LaunchDALI(sDatabase);
      }

      /// <summary>
      /// Starts BM2697.exe from the application's own folder, with dbName as its argument string.
      /// If the start fails, for example because the file is missing, a warning names the path.
      /// </summary>
      private void LaunchDALI(string dbName)
      {
          Settings profile = new Settings();
         string sDALIPath = System.IO.Path.GetDirectoryName(Application.ExecutablePath) + "\\BM2697.exe";
         try
         {
                  Process.Start(sDALIPath,dbName);
         }  
         catch
         {
            MessageBox.Show(this,"Unable to open '"+sDALIPath+"'.","Start Application",MessageBoxButtons.OK,MessageBoxIcon.Exclamation);
         }
      }


      /// <summary>
      /// Opens the control dialog for the focused group and broadcasts the command it returns, if
      /// the dongle allows connecting. The group number is taken from column 5: the text after the
      /// two-letter prefix, plus 64 when the prefix is "GB". So "GB05" gives 69, and any other
      /// prefix followed by 05 gives 5.
      /// </summary>
      private void cmenuGroupsControl_Click(object sender, System.EventArgs e)
      {
          dlgControl dlg = new dlgControl();
          if (lvwGroups.FocusedItem == null)
          {
              return;
          }

          int nController, nGroup;
          string s = lvwGroups.FocusedItem.SubItems[5].Text.Trim();
          // A code of fewer than two characters, or a non-numeric rest, throws here.
          nGroup = int.Parse(s.Substring(2));
          if (s.Substring(0, 2) == "GB")
          {
              nGroup += 64;
          }

          s = lvwGroups.FocusedItem.SubItems[1].Text.Trim();
          nController = int.Parse(s);

          dlg.nController = nController;
          dlg.nGroup = nGroup;
          if (dlg.ShowDialog() == DialogResult.OK)
          {
              string sCommand;
              sCommand= dlg.sCommand;

              // The dongle is checked only after the dialog closes, so the dialog opens even
              // without permission to connect.
              if (m_Dongle.m_DongleAllowConnect == false)
              {

                  MessageBox.Show("Unable to connect. This function is enabled by the appropriate Lorsalix Dongle", "Access warning");
                  return;
              }
              Send(sCommand, "255.255.255.255");
          }
      }

      /// <summary>
      /// Same lookup as the controller double-click, taking the site and controller from the group
      /// row's first two columns.
      /// </summary>
      private void lvwGroups_DoubleClick(object sender, EventArgs e)
        {
            if (lvwGroups.FocusedItem == null)
            {
                return;
            }
            string sDatabase;

            int nPanelID = 0;
            int ID = 0;
            

            string s = lvwGroups.FocusedItem.SubItems[0].Text.Trim();
            nPanelID = int.Parse(s);
            s = lvwGroups.FocusedItem.SubItems[1].Text.Trim();
            ID = int.Parse(s);

            sDatabase=m_Linq.GetControllerdb(nPanelID, ID);
            LaunchDALI(sDatabase);
      }


      private void cmenuGroupsDCBMMonitpr_Click(object sender, System.EventArgs e)
        {
            if (lvwGroups.FocusedItem == null)
            {
                return;
            }
            string sDatabase;

            int nPanelID = 0;
            int ID = 0;

            string s = lvwGroups.FocusedItem.SubItems[0].Text.Trim();
            nPanelID = int.Parse(s);
            s = lvwGroups.FocusedItem.SubItems[1].Text.Trim();
            ID = int.Parse(s);
            sDatabase=m_Linq.GetControllerdb(nPanelID, ID);
            LaunchDALI(sDatabase);
        }

        /// <summary>
        /// Sends message as ASCII bytes in one UDP datagram to SendTo on GroupPort (1235).
        /// IPAddress.Parse runs outside the try, so an empty or malformed address throws to the
        /// caller; errors while sending are only written to the console.
        /// </summary>
        private static void Send(string message,string SendTo="255.255.255.255")
        {
            UdpClient client = new UdpClient();
            IPAddress groupAddress = IPAddress.Parse(SendTo);
            IPEndPoint groupEP = new IPEndPoint(groupAddress, GroupPort);

            try
            {
                Console.WriteLine("Sending datagram : {0}", message);
                // ASCII encoding turns any character outside 0 to 127 into '?'.
                byte[] sendbuf = Encoding.ASCII.GetBytes(message);

                client.Send(sendbuf, sendbuf.Length, groupEP);
                client.Close();
            }
            catch (Exception e)
            {
                Console.WriteLine(e.ToString());
            }

        }
        static IPAddress GroupAddress = IPAddress.Parse("255.255.255.255");
        /// <summary>
        /// Destination port of every datagram Send sends.
        /// </summary>
        static int GroupPort = 1235;


        /// <summary>
        /// Looks up the controller IP for the focused group row and refreshes the status column of
        /// that controller's groups. The site cell's text is passed on as it stands, not the parsed
        /// number.
        /// </summary>
        private void mnuGroupContextStatus_Click(object sender, EventArgs e)
        {
            GroupStatus gs=new GroupStatus();
            string sGroup;
            string sController;
            string sTemp;

            int nController = 0;
            int nPanelID = 0;

            if (lvwGroups.FocusedItem == null)
            {
                return;
            }

            sGroup=lvwGroups.FocusedItem.SubItems[0].Text.Trim();
            nPanelID=int.Parse(sGroup);
            sController=lvwGroups.FocusedItem.SubItems[1].Text.Trim();
            nController=int.Parse(sController);
            sTemp=lvwGroups.FocusedItem.SubItems[5].Text.Trim();

            m_DALISql.Open(m_ConnectionString);
            string sIP=m_Linq.GetControllerIP(nPanelID, nController);
            PollGroupsStatus(sIP, sGroup, sController);


            m_DALISql.Close();
        }

        /// <summary>
        /// Reads group status from the controller at sIP and writes it into column 7 of each
        /// lvwGroups row for that site and controller. GroupIndex splits each column-5 code into a
        /// block index and a position. A block is read from the socket only when its index differs
        /// from the previous row's, so consecutive rows that share a block need one read.
        /// </summary>
        void PollGroupsStatus(string sIP, string sSite, string sController)
        {
            int nGroup = 0;
            int nIndex = 0;
            int nIPrev = -1;
            string sGroup;
            string sStatus;
            ArrayList alSite;
            ManageListViews mlistviews = new ManageListViews();
            GroupStatus gs=new GroupStatus();
            GroupInfo[] ginfo=null;

            try
            {
                m_DaliSkt.IPAddress=sIP;
                m_DaliSkt.Open();

                alSite=mlistviews.GetControllersGroups(sSite,sController, lvwGroups);
                foreach (ListViewItem Item in alSite)
                {
                    sGroup=Item.SubItems[5].Text.Trim();
                    gs.GroupIndex(sGroup, out nGroup, out nIndex);
                    if (nIndex != nIPrev)
                    {
                        m_DaliSkt.ReadGroups(nIndex,out ginfo);
                        nIPrev=nIndex;
                    }

                    if (ginfo!=null)
                    {
                        // If ReadGroups leaves ginfo null, the row is left unchanged. A position
                        // outside the block throws, which ends the whole pass in the catch below.
                        sStatus = ginfo[nGroup].ToString();
                        Item.SubItems[7].Text=sStatus;
                    }
                }
                m_DaliSkt.Close();
            }
            catch (System.Exception excep)
            {
                Console.WriteLine(excep.Message);
            }


        }

      /// <summary>
      /// Shows the data folder dialog. Import asks for confirmation, saves the new folder and
      /// imports every file in it again; Sync (Reimport) works only while the folder is unchanged,
      /// and otherwise asks the user for an Import.
      /// </summary>
      private void mnuFileDataFolder_Click(object sender, EventArgs e)
      {
          dlgImport Dlg = new dlgImport();
          Dlg.Path = m_Folder;
          if (Dlg.ShowDialog() == DialogResult.OK)
          {
              // Compared before m_Folder can change, so Sync sees whether the dialog's path
              // differs from the folder in use.
              bool bSamePath = m_Folder == Dlg.Path;

              if (Dlg.Import)
              {
                  DialogResult dr = MessageBox.Show("Import will erase all of your current configuration settings. Are you sure?", "Warning", MessageBoxButtons.OKCancel, MessageBoxIcon.Warning);
                  if (dr == DialogResult.OK)
                  {
                      m_Folder = Dlg.Path;
                      // The new folder is saved before the import starts, so later runs use it
                      // too.
                      DaliHelper.UpdateAccessDbFolder(m_Folder);
                      ImportProject();
                  }
              }
              else if (Dlg.Reimport)
              {
                  if (bSamePath)
                  {
                      ReimportProject();
                  }
                  else
                  {
                      toolStripStatusMainLabel.Text = string.Empty;
                      MessageBox.Show("Path has been changed. Please do an 'Import'.", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                  }
              }
          }

          System.Windows.Forms.Cursor.Current = Cursors.WaitCursor;
      }

      /// <summary>
      /// Worker-thread body of a full import. It builds the summary here and runs EndImport on the
      /// UI thread through Invoke, because EndImport touches controls. Three files give "Import
      /// finished. 3 database(s) imported."; zero gives "No database imported."
      /// </summary>
      private void StartImport()
      {
          var nAccessFiles = DoImportProject(true);
          var message = string.Format("Import finished. {0}", nAccessFiles == 0 ? "No database imported." : nAccessFiles + " database(s) imported.");

          this.Invoke(new EndImportDelegate(EndImport), message);
      }

      /// <summary>
      /// Same as StartImport, but it adds only files not yet recorded and reports them as synced.
      /// </summary>
      private void StartReimport()
      {
          var nAccessFiles = DoImportProject(false);
          var message = string.Format("Sync finished. {0}", nAccessFiles == 0 ? "No database synced." : nAccessFiles + " database(s) synced.");

          this.Invoke(new EndImportDelegate(EndImport), message);
      }

      /// <summary>
      /// Runs on the UI thread after an import, sync or export: rebuilds the tree, shows the
      /// summary and undoes DisableForm.
      /// </summary>
      private void EndImport(string message)
      {
          PrimeTheTree();

          toolStripStatusMainLabel.Text = message;
          EnableForm();
          this.Cursor = Cursors.Default;
      }

      /// <summary>
      /// Starts a full import on a thread-pool thread through the delegate's BeginInvoke, after
      /// disabling the form, which stays disabled until EndImport. The catch covers only errors
      /// raised while starting it.
      /// </summary>
      private void ImportProject()
      {
          try
          {
              this.Cursor = System.Windows.Forms.Cursors.WaitCursor;
              toolStripStatusMainLabel.Text = "Importing...";

              DisableForm();
              StartImportDelegate importDelegate = new StartImportDelegate(StartImport);
              importDelegate.BeginInvoke(null, null);
          }
          catch (System.Exception excep)
          {
              toolStripStatusMainLabel.Text = string.Empty;
              MessageBox.Show(excep.Message);
          }
      }

      /// <summary>
      /// Starts a sync the same way; the local variable named StartImport holds a delegate to
      /// StartReimport.
      /// </summary>
      private void ReimportProject()
      {
          try
          {
              this.Cursor = System.Windows.Forms.Cursors.WaitCursor;
              toolStripStatusMainLabel.Text = "Syncing...";

              DisableForm();
              StartImportDelegate StartImport = new StartImportDelegate(StartReimport);
              StartImport.BeginInvoke(null, null);
          }
          catch (System.Exception excep)
          {
              toolStripStatusMainLabel.Text = string.Empty;
              MessageBox.Show(excep.Message);
          }
      }

      /// <summary>
      /// Imports the .mdb files in m_Folder and returns how many of them AccessImporter.Import
      /// reported as imported. With forceImport, all ControllerInfo rows are deleted first and
      /// every file is imported. Otherwise a file is imported only when no ControllerInfo has its
      /// file name as Controllerdb. A folder that can't be listed returns 0 without touching the
      /// database.
      /// </summary>
      private int DoImportProject(bool forceImport)
      {
          int nAccessFiles = 0;

          FileInfo[] acFiles;
          try
          {
              DirectoryInfo di = new DirectoryInfo(m_Folder);
              // This pattern lists files in the top folder only, not in subfolders.
              acFiles = di.GetFiles("*.mdb");
          }
          catch (System.Exception)
          {
              return 0;
          }

          m_SiteID = -1;


          EasyProjectSupport eps=new EasyProjectSupport();
          Dali.Data.ControllerInfo cInfo = new Dali.Data.ControllerInfo();

          // Get open access database
          m_DALISql.Open(DaliHelper.GetConnectionString());
          if (forceImport)
          {
              // The deletion happens before any file is imported, so controllers whose files then
              // fail to import are absent until a later import succeeds.
              Dali.Data.ControllerInfo.DeleteAll();
          }

          // Run a check for the existing files.
          var acc = new Dali.Logic.AccessImporter();
          Dali.Data.DALIBuildings db;
          IQueryable<Dali.Data.ControllerInfo> query;
          foreach (FileInfo fi in acFiles)
          {
              // set the name and path of the Access file
              m_Database = fi.Name;
              // m_Database and m_FullPath are left holding the last file's name and path.
              m_FullPath = fi.FullName;

              bool bImport = forceImport;
              if (!forceImport)
              {
                  db = new Dali.Data.DALIBuildings(DaliHelper.GetConnectionString());
                  query = from c in db.ControllerInfo
                          where c.Controllerdb.Equals(m_Database)
                          select c;

                  bImport = query.Count() == 0;
              }

              if (bImport)
              {
                  // Only a true result counts toward the returned total.
                  bool bGot = acc.Import(fi.FullName);
                  if (bGot)
                  {
                      nAccessFiles++;
                  }

              }
          }

          // Close access database
          m_DALISql.Close();

          return nAccessFiles;
      }
      /// <summary>
      /// Returns the site and controller of the first selected lvwGateways row, or 0 and 0 when no
      /// row is selected; the callers treat a controller of 0 as no selection.
      /// </summary>
      private void GetSelectedController(out int SiteID, out int ControllerID)
        {
            string sTemp;

            SiteID = 0;
            ControllerID = 0;
            if (lvwGateways.SelectedIndices.Count > 0)
            {
                int idx = lvwGateways.SelectedIndices[0];

                sTemp = lvwGateways.Items[idx].SubItems[0].Text.Trim();
                SiteID=int.Parse(sTemp);

                sTemp = lvwGateways.Items[idx].SubItems[1].Text.Trim();
                ControllerID=int.Parse(sTemp);
                
            }
        }
        private void mnuHelpAbout_Click(object sender, EventArgs e)
        {
            AboutBox1 frm = new AboutBox1();
            frm.ShowDialog();
        }



        private void cmenuControllersMonitor_Click(object sender, System.EventArgs e)
        {
            if (lvwGateways.FocusedItem == null)
            {
                return;
            }
            string sDatabase;

            int nPanelID = 0;
            int ID = 0;

            string s = lvwGateways.FocusedItem.SubItems[0].Text.Trim();
            nPanelID = int.Parse(s);
            s = lvwGateways.FocusedItem.SubItems[1].Text.Trim();
            ID = int.Parse(s);
            sDatabase=m_Linq.GetControllerdb(nPanelID, ID);
            LaunchDALI(sDatabase);
        }

      private void stripmenuControllerTimer_Click(object sender, EventArgs e)
      {
          ControllerTimer();
      }

      /// <summary>
      /// Opens the timer dialog for the selected controller after the dongle check; without a
      /// selected row nothing opens.
      /// </summary>
      private void ControllerTimer()
      {
          ManageListViews mlistviews = new ManageListViews();
          dlgTimers Dlg = new dlgTimers();
          if (m_Dongle.m_DongleAllowConnect == false)
          {

              MessageBox.Show("Unable to connect. This function is enabled by the appropriate Lorsalix Dongle", "Access warning");
              return;
          }
          int nSiteID;
          int nController;

          // find the selected controller
          GetSelectedController(out nSiteID, out nController);

          // The dialog's list is cleared before Prime fills it.
          Dlg.lvwList.Items.Clear();

          if (nController > 0)
          {
              Dlg.Prime(lvwGateways, nSiteID, nController);
              Dlg.ShowDialog();
          }
      }

      /// <summary>
      /// Same flow as ControllerTimer, for the sequence dialog.
      /// </summary>
      private void ControllerSequence()
      {
          ManageListViews mlistviews = new ManageListViews();
          dlgSequences Dlg = new dlgSequences();

          if (m_Dongle.m_DongleAllowConnect == false)
          {

              MessageBox.Show("Unable to connect. This function is enabled by the appropriate Lorsalix Dongle", "Access warning");
              return;
          }
          int nSiteID;
          int nController;

          // find the selected controller
          GetSelectedController(out nSiteID, out nController);

          if (nController > 0)
          {
              Dlg.Prime(lvwGateways, nSiteID, nController);
              Dlg.ShowDialog();
          }
      }

      /// <summary>
      /// Same flow, for the holiday list dialog, reached from the Holidays menu item.
      /// </summary>
      private void ControllerHistory()
      {
          dlgHolidayList Dlg = new dlgHolidayList();
          if (m_Dongle.m_DongleAllowConnect == false)
          {

              MessageBox.Show("Unable to connect. This function is enabled by the appropriate Lorsalix Dongle", "Access warning");
              return;
          }

          int nSiteID;
          int nController;

          // find the selected controller
          GetSelectedController(out nSiteID, out nController);

          if (nController > 0)
          {
              Dlg.Prime(lvwGateways, nSiteID, nController);
              Dlg.ShowDialog();
          }
      }

      private void mnuControllerCreateCustom_Click(object sender, System.EventArgs e)
      {
          CreateCustom();
      }

      /// <summary>
      /// Runs the custom zone editor primed with the controller list, inserts the zone it returns,
      /// then refreshes the custom zone nodes under that zone's site node. The dialog's row value
      /// (nRow) is stored as the zone's SiteID.
      /// </summary>
      public void CreateCustom()
      {
          EditCustom dlg = new EditCustom();
          ManageTreeView m_mtreeview = new ManageTreeView();
          DALICustom dali = new DALICustom();
          string sList = string.Empty;
          string sDescription = string.Empty;
          string sName = string.Empty;
          Int32 nSiteID = 0;

          dlg.Prime(this.lvwGateways, nSiteID, sName, sDescription);
          if (dlg.ShowDialog() == DialogResult.OK)
          {
              Int32 nRow;
              // retrieve parameters
              dlg.Extract(out sName, out sDescription, out sList, out nRow);
              dali.Name = sName;
              dali.Description = sDescription;
              dali.List = sList;
              dali.SiteID = nRow;


              m_DALISql.Open(m_ConnectionString);
              m_DALISql.InsertCustom(dali);
              // The refresh is of the zone's own site.
              m_mtreeview.FillCustom(SiteNode(dali.SiteID), dali.SiteID);
              m_DALISql.Close();
          }
      }

      /// <summary>The tree's node of a site; the last site's node if the site has none.</summary>
      private TreeNode SiteNode(int SiteID)
      {
          foreach (TreeNode node in tvwGateways.Nodes)
          {
              // Every root node's tag is cast to DALINodeObject, so a root with any other tag type
              // throws.
              if (((DALINodeObject)node.Tag).SiteID == SiteID)
                  return node;
          }
          return m_Node;
      }

      /// <summary>
      /// Enables the controller commands only while at least one row is selected.
      /// </summary>
      private void lvwGateways_SelectedIndexChanged(object sender, EventArgs e)
      {
          if (lvwGateways.SelectedIndices.Count < 1)
          {
              ClearToolStrip();
              return;
          }

          stripmenuControllerTimer.Enabled=true;
          mnuCustomZoneCreate.Enabled=true;
          mnuControllersTimers.Enabled=true;
          mnuControllerSeq.Enabled=true;

          mnuControllerHolidays.Enabled=true;
      }

      /// <summary>
      /// Deletes the selected custom zone after a Yes answer and refreshes that site's custom zone
      /// nodes. Other node types do nothing; errors only produce a console message.
      /// </summary>
      private void mnuCustomZoneDelete_Click(object sender, EventArgs e)
      {
          DALINodeObject dno;

          ManageTreeView mtreeview = new ManageTreeView();

          try
          {
              if (tvwGateways.SelectedNode == null)
              {
                  return;
              }

              dno = (DALINodeObject)tvwGateways.SelectedNode.Tag;

              DALI_NODE_TYPE type = dno.NodeType;

              if (type == DALI_NODE_TYPE.DALI_NODE_CUSTOM_ITEM)
              {
                if (MessageBox.Show("Do you really want to delete Custom Zone " + dno.Name + " ?", "Custom Zone", System.Windows.Forms.MessageBoxButtons.YesNo) == System.Windows.Forms.DialogResult.Yes)
                {
                    m_DALISql.Open(m_ConnectionString);
                    m_DALISql.DeleteCustom(dno.ID);
                    // A zone node sits under the Custom node of its site's node.
                    TreeNode site = tvwGateways.SelectedNode.Parent.Parent;
                    mtreeview.FillCustom(site, ((DALINodeObject)site.Tag).SiteID);
                    m_DALISql.Close();
                }
              }
          }
          catch (System.Exception excep)
          {
              Console.WriteLine(excep.Message);
          }
      }

      private void mnuCustomZoneCreate_Click(object sender, EventArgs e)
      {
          CreateCustom();
      }

      private void mnuControllersTimers_Click(object sender, EventArgs e)
      {
          ControllerTimer();
      }

      

      private void mnuSchedules_Click(object sender, EventArgs e)
      {
          dlgScheduleMgr dlg = new dlgScheduleMgr();
          dlg.ShowDialog();
      }

      private void mnuControllerSeq_Click(object sender, EventArgs e)
      {
          ControllerSequence();
      }

      /// <summary>
      /// Rebuilds the search combo and m_GroupList from column 6 of every lvwGroups row, then opens
      /// the drop-down. The flag is reset so the next typed text filters again.
      /// </summary>
      private void cboGroupSearch_Click(object sender, EventArgs e)
      {

       
          cboGroupSearch.Items.Clear();
          m_GroupList.Clear();
          m_InternalGroupList = false;

          Console.WriteLine("Click");
          foreach (ListViewItem item in lvwGroups.Items)
          {
              string sGroupName=item.SubItems[6].Text;
              cboGroupSearch.Items.Add(sGroupName);
              m_GroupList.Add(sGroupName);
          }
          cboGroupSearch.DroppedDown = true;

      }

      /// <summary>
      /// Filters the group names as the user types: the combo's items are replaced by the entries
      /// of m_GroupList that DaliSearch.FilterList keeps for the current text. A change caused by
      /// picking an item only clears m_InternalGroupList and returns.
      /// </summary>
      private void cboGroupSearch_TextChanged(object sender, EventArgs e)
      {
          Console.WriteLine("TextChanged");

          if (m_InternalGroupList == true)
          {
              m_InternalGroupList=false;
              Console.WriteLine("TextChanged internal");
              return;
          }

          Console.WriteLine("TextChanged external");
          DaliSearch dalisearch = new DaliSearch();

          cboGroupSearch.Items.Clear();
          m_InternalGroupList = false;

          ArrayList comboarray =dalisearch.FilterList(m_GroupList, cboGroupSearch.Text, false, false, false);
          foreach (string comboitem in comboarray)
          {
              cboGroupSearch.Items.Add(comboitem);
          }

          // Puts the caret after the last character so typing continues at the end.
          cboGroupSearch.SelectionStart = cboGroupSearch.Text.Length;

      }

      private void tsGroups_ItemClicked(object sender, ToolStripItemClickedEventArgs e)
      {
      }

      /// <summary>
      /// Marks the next TextChanged as caused by a selection, so it doesn't filter again.
      /// </summary>
      private void cboGroupSearch_SelectedIndexChanged(object sender, EventArgs e)
      {
          Console.WriteLine("Index changed");
          m_InternalGroupList = true;
      }

      private void cboGroupSearch_DropDown(object sender, EventArgs e)
      {
          Console.WriteLine("DropDown");
      }

      /// <summary>
      /// Selects the lvwGroups row whose name matches the picked item and marks the following
      /// TextChanged as internal. Any error, including an empty selection, is ignored.
      /// </summary>
      private void cboGroupSearch_DropDownClosed(object sender, EventArgs e)
      {
          ManageListViews mlistviews = new ManageListViews();
          try
          {
              string sSearch = (string)cboGroupSearch.SelectedItem;
              Console.WriteLine("DropDownClosed: " + sSearch);
              mlistviews.SelectGroupname(lvwGroups, sSearch);
              m_InternalGroupList = true;
          }
          catch (System.Exception)
          {
          }
      }

    private void mnuFileExit_Click(object sender, EventArgs e)
    {
        this.Close();
    }

    /// <summary>
    /// The On button depends on the selection alone. Off also needs the sequence worker to be idle,
    /// because an Off request may start that worker.
    /// </summary>
    private void lvwGroups_SelectedIndexChanged(object sender, EventArgs e)
    {
        if (lvwGroups.SelectedIndices.Count > 0)
        {
             if (bgwECDSeq.IsBusy==false)
                 mnuGroupOff.Enabled = true;
             mnuGroupOn.Enabled = true;
        }
        else
        {
            mnuGroupOff.Enabled = false;
            mnuGroupOn.Enabled = false;
        }

}

    /// <summary>
    /// Sends the On command for the focused group, then enables Off again if no Off sequence is
    /// still running.
    /// </summary>
    private void mnuGroupOn_Click(object sender, EventArgs e)
    {
        ControlCurrentGroup((byte)DALIPort2.GBCMD_ON);
        if (bgwECDSeq.IsBusy == false)
            mnuGroupOff.Enabled = true;
    }

    private void mnuGroupOff_Click(object sender, EventArgs e)
    {
        ControlCurrentGroup((byte)DALIPort2.GBCMD_OFF);
    }

    /// <summary>
    /// Switches the focused group On, Off or to GBCMD_MAX after a Yes/No confirmation and the
    /// dongle check. The group code in column 5 is a two-letter prefix plus a number; nByteAddress
    /// keeps the number, and a "GB" prefix adds 64 to nGroup and sets nCmd to 1. An Off request for
    /// a group that FindControllingSwitch reports below 64 goes to the background sequence instead
    /// of a direct command.
    /// </summary>
    private void ControlCurrentGroup(byte btCmd)
    {
        int nSite, nController;
        byte nGroup, nByteAddress, nCmd;
        string sGroup;
        string sTemp;
        string sStr;
        bool isOffRequest = false;
        string sIP;

        if (lvwGroups.FocusedItem == null)
        {
            return;
        }

        sTemp = lvwGroups.FocusedItem.SubItems[0].Text.Trim();
        nSite = int.Parse(sTemp);

        sGroup = lvwGroups.FocusedItem.SubItems[5].Text.Trim();
        // byte.Parse throws for numbers above 255. For a "GB" group, adding 64 to a byte above 191
        // wraps around, because C# arithmetic is unchecked by default.
        nGroup = byte.Parse(sGroup.Substring(2));
        nByteAddress = nGroup;
        if (sGroup.Substring(0, 2) == "GB")
        {
            nGroup += 64;
            nCmd = 1;
        }
        else
        {
            nCmd = 0;
        }

        sTemp = lvwGroups.FocusedItem.SubItems[1].Text.Trim();
        nController = int.Parse(sTemp);

        sTemp = "Do you want to switch controller: " + sTemp + " Group: " + sGroup + " ";
        string sFullCmd, sCommand;
        switch (btCmd)
        {
            case (byte)DALIPort2.GBCMD_OFF:
                sFullCmd = "8000";
                sCommand = "Off";
                isOffRequest = true;
                break;
            case (byte)DALIPort2.GBCMD_ON:
                sFullCmd = "8005";
                sCommand = "On";
                break;
            case (byte)DALIPort2.GBCMD_MAX:
                sFullCmd = "8006";
                sCommand = "On";
                break;
            // Any other command code returns before the confirmation is shown.
            default:
                return;
        }

        if (MessageBox.Show(sTemp +sCommand, "Warring", MessageBoxButtons.YesNo) != DialogResult.Yes)  
        {
            return;
        }

        if (m_Dongle.m_DongleAllowConnect == false)
        {

            MessageBox.Show("Unable to connect. This function is enabled by the appropriate Lorsalix Dongle", "Access warning");
            return;
        }

        sIP =m_Linq.GetControllerIP(nSite, nController);
        // For such an Off request, the Off button is disabled and SendSequenceOff runs on
        // bgwECDSeq, unless it is already running; no frame is sent.
        if (isOffRequest && _ECDXMLSupport.FindControllingSwitch(sIP, nCmd, nByteAddress) < 64)
        {
            mnuGroupOff.Enabled = false;
            if (bgwECDSeq.IsBusy == false)
                bgwECDSeq.RunWorkerAsync();
            return;
        }

        // Builds the frame that goes straight to the controller's IP. For controller 12, group
        // "GB05" and On, the parts "$012", "015007", "069", "8005" and "00*" give
        // "$012015007069800500*".
        sStr = "$" + nController.ToString("000");
        sStr += "015007";     // command
        sStr += nGroup.ToString("000");
        sStr += sFullCmd;
        sStr += "00*";
        Send(sStr, sIP);
    }

      private void mnuControllerHolidays_Click(object sender, EventArgs e)
      {
          ControllerHistory();
      }

      private void tvwGateways_DragDrop(object sender, DragEventArgs e)
      {

      }

      private void tvwGateways_DragEnter(object sender, DragEventArgs e)
      {

      }

      private void tvwGateways_DragOver(object sender, DragEventArgs e)
      {

      }

      private void cmenuGroups_Opening(object sender, CancelEventArgs e)
      {

      }

      /// <summary>
      /// Edits the graphics path of the first selected controller and saves it on OK; the
      /// controller ID is read from column 1.
      /// </summary>
      private void mnuControllerProperties_Click(object sender, EventArgs e)
      {
          dlgControllerProp dlg = new dlgControllerProp();
          LinqSupport linq = new LinqSupport();

          if (lvwGateways.SelectedIndices.Count > 0)
          {
              int idx = lvwGateways.SelectedIndices[0];
              string sTemp;

              int nSite = 0;
              int nController = 0;
              sTemp = lvwGateways.Items[idx].SubItems[0].Text.Trim();
              nSite = int.Parse(sTemp);

              sTemp = lvwGateways.Items[idx].SubItems[1].Text.Trim();
              int nControllerID = int.Parse(sTemp);

              sTemp = lvwGateways.Items[idx].SubItems[1].Text.Trim();
              nController = int.Parse(sTemp);

              dlg.Graphics=linq.GetGraphicsController(nSite, nController,true);
              if (dlg.ShowDialog()==DialogResult.OK)
              {
                  string sGraphics=dlg.Graphics;
                  linq.SetGraphicsController(nSite,nController,sGraphics);
              }
          }
      }

      /// <summary>
      /// Opens the layout file for the right-clicked node through the shell. When a node has no
      /// graphics, wider scopes are tried: a level falls back to its site, a controller to its
      /// level then its site, and a group to its controller, level and site in turn; sites and
      /// custom zones have no fallback. Nothing opens when every lookup is null or empty. Errors,
      /// including having no right-clicked node, go to the console.
      /// </summary>
      private void cmenuTreeGraphics_Click(object sender, EventArgs e)
      {
          LinqSupport linq = new LinqSupport();
          string sGraphics = string.Empty;
          try
          {
              DALI_NODE_TYPE type = m_DNO.NodeType;

              switch (type)
              {
                  case DALI_NODE_TYPE.DALI_NODE_SITE:
                      Console.WriteLine("Properties Site: " + m_DNO.SiteID.ToString());
                      sGraphics = linq.GetGraphicsSite(m_DNO.SiteID, false);
                      break;

                  case DALI_NODE_TYPE.DALI_NODE_LEVEL:
                      Console.WriteLine("Properties Level:" + m_DNO.SiteID.ToString() + ":" + m_DNO.Level.ToString());
                      sGraphics=linq.GetGraphicsLevel(m_DNO.SiteID, m_DNO.Level, false);
                      if (sGraphics == null || sGraphics.Length == 0)
                      {
                           sGraphics=linq.GetGraphicsSite(m_DNO.SiteID, false);
                      }

                      break;

                  case DALI_NODE_TYPE.DALI_NODE_CONTROLLER:
                      sGraphics = linq.GetGraphicsController(m_DNO.SiteID, m_DNO.Controller, false);
                      if (sGraphics == null || sGraphics.Length == 0)
                      {
                          sGraphics=linq.GetGraphicsLevel(m_DNO.SiteID, m_DNO.Level, false);
                      }
                      if (sGraphics == null || sGraphics.Length == 0)
                      {
                          sGraphics=linq.GetGraphicsSite(m_DNO.SiteID, false);
                      }
                      break;

                  case DALI_NODE_TYPE.DALI_NODE_GROUP:
                      Console.WriteLine("Properties Group: " + m_DNO.SiteID.ToString() + ":" + m_DNO.Level.ToString() + ":" + m_DNO.Controller.ToString() + ":" + m_DNO.ID.ToString());
                      sGraphics = linq.GetGraphicsGroups(m_DNO.SiteID, m_DNO.Controller, m_DNO.ID, false);
                      if (sGraphics == null || sGraphics.Length == 0)
                      {
                          sGraphics= linq.GetControllerGraphics(m_DNO.SiteID, m_DNO.Controller);
                      }
                      if (sGraphics == null || sGraphics.Length == 0)
                      {
                          sGraphics=linq.GetGraphicsLevel(m_DNO.SiteID, m_DNO.Level, false);
                      }
                      if (sGraphics == null || sGraphics.Length == 0)
                      {
                          sGraphics=linq.GetGraphicsSite(m_DNO.SiteID, false);
                      }
                      break;

                      case DALI_NODE_TYPE.DALI_NODE_CUSTOM_ITEM:
                      Console.WriteLine("Properties Custom: " + m_DNO.SiteID.ToString() + ":" + m_DNO.ID.ToString());
                      sGraphics=linq.GetGraphicsCustomZone(m_DNO.ID,false);
                      break;

              }

              if (sGraphics != null && sGraphics.Length > 0)
              {
                  System.Diagnostics.Process.Start(sGraphics);
              }
          }
          catch (System.Exception excep)
          {
              Console.WriteLine(excep.Message);
          }

      }

      /// <summary>
      /// Opens the layout for the first selected controller. When the tree's selected node is a
      /// custom zone with graphics, those are used; otherwise the controller's graphics, then its
      /// level's (level read from column 4), then its site's.
      /// </summary>
      private void mnuControllerGraphics_Click(object sender, EventArgs e)
      {
          dlgControllerProp dlg = new dlgControllerProp();
          LinqSupport linq = new LinqSupport();
          string sGraphics = string.Empty;
          string sTemp;
          int nSite;
          int nControllerID = 0;
          int nController = 0;
          int nLevel = 0;
          bool bCustomZone = false;

          try
          {
              if (lvwGateways.SelectedIndices.Count > 0)
              {
                  int idx = lvwGateways.SelectedIndices[0];


                  if (tvwGateways.SelectedNode!=null)
                  {
                      DALINodeObject dno = (DALINodeObject)tvwGateways.SelectedNode.Tag;
                      bCustomZone = (dno.NodeType == DALI_NODE_TYPE.DALI_NODE_CUSTOM_ITEM);
                      // The custom zone lookup runs for any selected node, but its result is kept
                      // only when the node is a custom zone with a non-empty path.
                      sGraphics = linq.GetGraphicsCustomZone(dno.ID, false);
                  }

                  if (bCustomZone == false || sGraphics.Equals(string.Empty))
                  {

                      sTemp = lvwGateways.Items[idx].SubItems[0].Text.Trim();
                      nSite = int.Parse(sTemp);

                      sTemp = lvwGateways.Items[idx].SubItems[1].Text.Trim();
                      nController = int.Parse(sTemp);

                      sTemp = lvwGateways.Items[idx].SubItems[4].Text.Trim();
                      nLevel = int.Parse(sTemp);

                      sGraphics = linq.GetGraphicsController(nSite, nController, false);
                      if (sGraphics == null || sGraphics.Length == 0)
                      {
                          sGraphics = linq.GetGraphicsLevel(nSite, nLevel, false);
                      }
                      if (sGraphics == null || sGraphics.Length == 0)
                      {
                          sGraphics = linq.GetGraphicsSite(nSite, false);
                      }
                  }

                  if (sGraphics != null && sGraphics.Length > 0)
                  {
                      System.Diagnostics.Process.Start(sGraphics);
                  }
              }
          }
          catch (System.Exception)
          {
          }
      }

      /// <summary>
      /// Opens the layout for the focused group: the custom zone's graphics when the tree selection
      /// is a zone that has them, otherwise the group's, then the controller's, level's and site's
      /// in turn. Errors are ignored.
      /// </summary>
      private void cmenuGroupsGraphic_Click(object sender, EventArgs e)
      {
          dlgControllerProp dlg = new dlgControllerProp();
          LinqSupport linq = new LinqSupport();
          string sTemp;
          string sSite;
          string sController;

          int nSite=0;
          int nControllerID = 0;
          int nController = 0;
          int nLevel = 0;
          int nGroup = 0;
          string sGraphics = string.Empty;
          string sGroup;
          bool bCustomZone = false;

          if (lvwGroups.FocusedItem == null)
          {
              return;
          }

          try
          {
              if (tvwGateways.SelectedNode != null)
              {
                  DALINodeObject dno = (DALINodeObject)tvwGateways.SelectedNode.Tag;
                  bCustomZone = (dno.NodeType == DALI_NODE_TYPE.DALI_NODE_CUSTOM_ITEM);
                  sGraphics = linq.GetGraphicsCustomZone(dno.ID, false);
              }

              if (bCustomZone == false || sGraphics.Equals(string.Empty))
              {
                  sSite = lvwGroups.FocusedItem.SubItems[0].Text.Trim();
                  nSite = int.Parse(sSite);

                  sController = lvwGroups.FocusedItem.SubItems[1].Text.Trim();
                  nController = int.Parse(sController);

                  sGroup = lvwGroups.FocusedItem.SubItems[5].Text.Trim();
                  // Takes exactly the two characters after the prefix, so "GB05" and the same
                  // number under any other prefix both give 5, and a code with only one digit
                  // throws.
                  nGroup = int.Parse(sGroup.Substring(2, 2));

                  sGraphics = linq.GetGraphicsGroups(nSite, nController, nGroup, false);

                  if (sGraphics == null || sGraphics.Length == 0)
                  {
                      sGraphics = linq.GetGraphicsController(nSite, nController, false);
                  }
                  if (sGraphics == null || sGraphics.Length == 0)
                  {
                      sGraphics = linq.GetGraphicsLevel(nSite, nLevel, false);
                  }
                  if (sGraphics == null || sGraphics.Length == 0)
                  {
                      sGraphics = linq.GetGraphicsSite(nSite, false);
                  }
              }

              if (sGraphics != null && sGraphics.Length > 0)
              {
                  System.Diagnostics.Process.Start(sGraphics);
              }
          }
          catch (System.Exception)
          {
          }
      }

      /// <summary>
      /// Edits the graphics path of the focused group (site, controller and the two-digit group
      /// number from column 5) and saves it on OK.
      /// </summary>
      private void mnuGroupsProperties_Click(object sender, EventArgs e)
      {
          string sTemp;
          string sGraphics;

          int nSite;
          int nControllerID = 0;
          int nController = 0;
          int nLevel = 0;
          int nGroup = 0;
          dlgControllerProp dlg = new dlgControllerProp();
          LinqSupport linq = new LinqSupport();

          if (lvwGroups.FocusedItem == null)
          {
              return;
          }

          sTemp = lvwGroups.FocusedItem.SubItems[0].Text.Trim();
          nSite = int.Parse(sTemp);

          sTemp = lvwGroups.FocusedItem.SubItems[1].Text.Trim();
          nController = int.Parse(sTemp);

          sTemp = lvwGroups.FocusedItem.SubItems[5].Text.Trim();
          nGroup = int.Parse(sTemp.Substring(2, 2));


          dlg.Graphics = linq.GetGraphicsGroups(nSite, nController, nGroup, true);
          if (dlg.ShowDialog() == DialogResult.OK)
          {
              sGraphics = dlg.Graphics;
              linq.SetGraphicsGroups(nSite, nController, nGroup, sGraphics);
          }
      }

      /// <summary>
      /// Edits the graphics path of the right-clicked node: reads it for the node's type, shows it
      /// in the dialog, and on OK writes the new value back through the matching setter. Unlike the
      /// Layout commands, there is no fallback to wider scopes.
      /// </summary>
      private void cmenuTreeProperties_Click(object sender, EventArgs e)
      {
          dlgControllerProp dlg = new dlgControllerProp();
          LinqSupport linq = new LinqSupport();
          string sGraphics=string.Empty;
          try
          {
              DALI_NODE_TYPE type = m_DNO.NodeType;

              switch (type)
              {
                  case DALI_NODE_TYPE.DALI_NODE_SITE:
                      Console.WriteLine("Properties Site: " + m_DNO.SiteID.ToString());
                      sGraphics=linq.GetGraphicsSite(m_DNO.SiteID, true);
                      break;

                  case DALI_NODE_TYPE.DALI_NODE_LEVEL:
                      Console.WriteLine("Properties Level:" + m_DNO.SiteID.ToString() + ":" + m_DNO.Level.ToString());
                      sGraphics = linq.GetGraphicsLevel(m_DNO.SiteID, m_DNO.Level, true);
                      break;

                  case DALI_NODE_TYPE.DALI_NODE_CONTROLLER:
                      Console.WriteLine("Properties Controller: " + m_DNO.SiteID.ToString() + ":" + m_DNO.Level.ToString() + ":" + m_DNO.Controller.ToString());
                      sGraphics=linq.GetGraphicsController(m_DNO.SiteID, m_DNO.Controller, true);
                      break;

                  case DALI_NODE_TYPE.DALI_NODE_GROUP:
                      Console.WriteLine("Properties Group: " + m_DNO.SiteID.ToString() + ":" + m_DNO.Level.ToString() + ":" + m_DNO.Controller.ToString() + ":" + m_DNO.ID.ToString());
                      sGraphics=linq.GetGraphicsGroups(m_DNO.SiteID, m_DNO.Controller, m_DNO.ID,true);
                      break;

                  case DALI_NODE_TYPE.DALI_NODE_CUSTOM_ITEM:
                      Console.WriteLine("Properties Custom: " + m_DNO.SiteID.ToString() + ":" + m_DNO.ID.ToString());
                      sGraphics=linq.GetGraphicsCustomZone(m_DNO.ID,true);
                      break;
              }

              dlg.Graphics = sGraphics;
              if (dlg.ShowDialog()==DialogResult.OK)
              {
                  sGraphics=dlg.Graphics;
                 type = m_DNO.NodeType;

                 switch (type)
                  {
                      case DALI_NODE_TYPE.DALI_NODE_SITE:
                          Console.WriteLine("Properties Site: " + m_DNO.SiteID.ToString());
                          linq.SetGraphicsSite(m_DNO.SiteID, sGraphics);
                          break;

                      case DALI_NODE_TYPE.DALI_NODE_LEVEL:
                          Console.WriteLine("Properties Level:" + m_DNO.SiteID.ToString() + ":" + m_DNO.Level.ToString());
                          linq.SetGraphicsLevel(m_DNO.SiteID, m_DNO.Level, sGraphics);
                          break;

                      case DALI_NODE_TYPE.DALI_NODE_CONTROLLER:
                          Console.WriteLine("Properties Controller: " + m_DNO.SiteID.ToString() + ":" + m_DNO.Level.ToString() + ":" + m_DNO.Controller.ToString());
                          linq.SetGraphicsController(m_DNO.SiteID, m_DNO.Controller,sGraphics);
                          break;

                      case DALI_NODE_TYPE.DALI_NODE_GROUP:
                          Console.WriteLine("Properties Group: " + m_DNO.SiteID.ToString() + ":" + m_DNO.Level.ToString() + ":" + m_DNO.Controller.ToString() + ":" + m_DNO.ID.ToString());
                          linq.SetGraphicsGroups(m_DNO.SiteID, m_DNO.Controller, m_DNO.ID,sGraphics);
                          break;

                      case DALI_NODE_TYPE.DALI_NODE_CUSTOM_ITEM:
                          Console.WriteLine("Properties Custom: " + m_DNO.SiteID.ToString() + ":" + m_DNO.ID.ToString());
                          linq.SetGraphicsCustomZone(m_DNO.ID,sGraphics);
                          break;
                  }
              }
          }
          catch (System.Exception excep)
          {
              Console.WriteLine(excep.Message);
          }
      }

      /// <summary>
      /// On a right-click, selects the node under the pointer, which raises AfterSelect and
      /// refreshes the lists, and records its tag in m_DNO for the context menu. Over empty space
      /// the menu is hidden and the tag read throws; the exception is swallowed, so m_DNO keeps the
      /// previous node.
      /// </summary>
      private void tvwGateways_MouseUp(object sender, MouseEventArgs e)
        {
            Point ClickPoint = new Point(e.X, e.Y);

            TreeNode CurrentNode = tvwGateways.GetNodeAt(ClickPoint);
            if (e.Button == MouseButtons.Right)
            {
                // Select the clicked node
                try
                {
                    tvwGateways.SelectedNode = CurrentNode;
                    if (CurrentNode == null)
                        cmenuTree.Hide();

                    m_DNO = (DALINodeObject)CurrentNode.Tag;
                    AdjustCMenuTree();
                }
                catch (Exception)
                {

                }
            }
        }

      /// <summary>
      /// Relabels the Import and Export items for the right-clicked node: "Import"/"Export" for a
      /// controller or custom zone, "Import All"/"Export All" for any other node.
      /// </summary>
      private void AdjustCMenuTree()
      {
          if (m_DNO != null)
          {
              _IsIndividualNodeSelected = m_DNO.NodeType == DALI_NODE_TYPE.DALI_NODE_CONTROLLER || m_DNO.NodeType == DALI_NODE_TYPE.DALI_NODE_CUSTOM_ITEM;
              importToolStripMenuItem.Text = _IsIndividualNodeSelected ? "Import" : "Import All";
              exportToolStripMenuItem.Text = _IsIndividualNodeSelected ? "Export" : "Export All";
          }
      }

      private void cmenuControllers_Opening(object sender, CancelEventArgs e)
      {

      }

      /// <summary>
      /// Picks the filter stored in settings for the clicked controller column (0 to 8), saves it
      /// as the current controller filter and refills the controller list. A column outside 0 to 8
      /// keeps the previous filter but is still saved and refilled.
      /// </summary>
      private void lvwGateways_ColumnClick(object sender, ColumnClickEventArgs e)
        {
            string sFilter=string.Empty;
            int nIndex;
            Settings profile = new Settings();

            nIndex = e.Column;
            switch (nIndex)
            {
                case 0:
                    m_ControlColumnFilter = profile.CnSiteFilter;
                    break;
                case 1:
                    m_ControlColumnFilter = profile.CnControllerFilter;
                    break;
                case 2:
                    m_ControlColumnFilter = profile.CnDescriptionFilter;
                    break;
                case 3:
                    m_ControlColumnFilter = profile.CnLocationFilter;
                    break;
                case 4:
                    m_ControlColumnFilter = profile.CnLevelFilter;
                    break;
                case 5:
                    m_ControlColumnFilter = profile.CnLineAFilter;
                    break;
                case 6:
                    m_ControlColumnFilter = profile.CnLineBFilter;
                    break;
                case 7:
                    m_ControlColumnFilter = profile.CnIPAddressFilter;
                    break;
                case 8:
                    m_ControlColumnFilter = profile.CnSubnetMaskFilter;
                    break;
            }

            // Saved to user settings, so the choice is kept for later runs.
            profile.ControllerCurrentFilter = m_ControlColumnFilter;
            profile.Save();
            PrimeCurrentController();
        }

      /// <summary>
      /// Shows the groups context menu at the pointer on a right-click, but only when a row has
      /// focus.
      /// </summary>
      private void lvwGroups_MouseUp(object sender, MouseEventArgs e)
      {
            Point ClickPoint = new Point(e.X, e.Y);

            // test for Focused item
            if (lvwGroups.FocusedItem == null)
            {
                return;
            }

            if (e.Button == MouseButtons.Right)
            {
                cmenuGroups.Show(lvwGroups, ClickPoint);
            }
      }

      /// <summary>
      /// Same as the group list: the controllers context menu opens only on a right-click with a
      /// focused row.
      /// </summary>
      private void lvwGateways_MouseUp(object sender, MouseEventArgs e)
        {
            Point ClickPoint = new Point(e.X, e.Y);
            // test for Focused item
            if (lvwGateways.FocusedItem == null)
            {
                return;
            }

            if (e.Button == MouseButtons.Right)
            {
                cmenuControllers.Show(lvwGateways, ClickPoint);
            }

      }

      /// <summary>
      /// Same as the controller columns, for the group columns: columns 0 to 3, 5 and 6 have
      /// filters, and any other column, including 4, keeps the previous one. The chosen filter also
      /// drives later PrimeGroups calls through m_GroupColumnFilter.
      /// </summary>
      private void lvwGroups_ColumnClick(object sender, ColumnClickEventArgs e)
      {
            string sFilter = string.Empty;
            int nIndex;
            Settings profile = new Settings();

            nIndex = e.Column;
            switch (nIndex)
            {
                case 0:
                    m_GroupColumnFilter = profile.GroupSiteFilter;
                    break;
                case 1:
                    m_GroupColumnFilter = profile.GroupControllerFilter;
                    break;
                case 2:
                    m_GroupColumnFilter = profile.GroupLevelFilter;
                    break;
                case 3:
                    m_GroupColumnFilter = profile.GroupAddressFilter;
                    break;
                    case 5:
                    m_GroupColumnFilter = profile.GroupCodeFilter;
                    break;
                case 6:
                    m_GroupColumnFilter = profile.GroupDescriptionFilter;
                    break;
            }

            profile.GroupCurrentFilter = m_GroupColumnFilter;
            profile.Save();
            PrimeCurrentGroups();
      }

        /// <summary>
        /// Broadcasts a fixed command for the focused controller after the dongle check: controller
        /// 7 gives "$007014014000011000500*".
        /// </summary>
        private void mnuControlMaximum_Click(object sender, EventArgs e)
        {
            if (lvwGateways.FocusedItem == null)
            {
                return;
            }
            if (m_Dongle.m_DongleAllowConnect == false)
            {

                MessageBox.Show("Unable to connect. This function is enabled by the appropriate Lorsalix Dongle", "Access warning");
                return;
            }

            int nID;

            string s = lvwGateways.FocusedItem.SubItems[0].Text.Trim();
            int nPanelID = int.Parse(s);
            s = lvwGateways.FocusedItem.SubItems[1].Text.Trim();
            nID = int.Parse(s);

            string sCommand = "$" + nID.ToString("000");
            sCommand += "014014000011000500*";
            Send(sCommand, "255.255.255.255");
        }

        /// <summary>
        /// Same frame as Maximum with the Minimum tail: controller 7 gives
        /// "$007014014010010000600*".
        /// </summary>
        private void mnuControlMinimum_Click(object sender, EventArgs e)
        {
            if (lvwGateways.FocusedItem == null)
            {
                return;
            }
            if (m_Dongle.m_DongleAllowConnect == false)
            {

                MessageBox.Show("Unable to connect. This function is enabled by the appropriate Lorsalix Dongle", "Access warning");
                return;
            }

            int nID;

            string s = lvwGateways.FocusedItem.SubItems[0].Text.Trim();
            int nPanelID = int.Parse(s);
            s = lvwGateways.FocusedItem.SubItems[1].Text.Trim();
            nID = int.Parse(s);

            string sCommand = "$" + nID.ToString("000");
            sCommand += "014014010010000600*";
            Send(sCommand, "255.255.255.255");
        }

        /// <summary>
        /// Same frame with the Off tail: controller 7 gives "$007014014010010000000*".
        /// </summary>
        private void mnuControlOff_Click(object sender, EventArgs e)
        {
            if (lvwGateways.FocusedItem == null)
            {
                return;
            }
            if (m_Dongle.m_DongleAllowConnect == false)
            {

                MessageBox.Show("Unable to connect. This function is enabled by the appropriate Lorsalix Dongle", "Access warning");
                return;
            }

            int nID;

            string s = lvwGateways.FocusedItem.SubItems[0].Text.Trim();
            int nPanelID = int.Parse(s);
            s = lvwGateways.FocusedItem.SubItems[1].Text.Trim();
            nID = int.Parse(s);

            string sCommand = "$" + nID.ToString("000");
            sCommand += "014014010010000000*";
            Send(sCommand, "255.255.255.255");
        }

        private void mnuControlAdvanced_Click(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// Opens the focused controller's Access file in the external editor, as a double-click
        /// does.
        /// </summary>
        private void cmenuControllerConfigure_Click(object sender, EventArgs e)
        {
            if (lvwGateways.FocusedItem == null)
            {
                return;
            }
            string sDatabase;

            int nPanelID = 0;
            int ID = 0;

            string s = lvwGateways.FocusedItem.SubItems[0].Text.Trim();
            nPanelID = int.Parse(s);
            s = lvwGateways.FocusedItem.SubItems[1].Text.Trim();
            ID = int.Parse(s);
            sDatabase=m_Linq.GetControllerdb(nPanelID, ID);
            LaunchDALI(sDatabase);
        }

        /// <summary>
        /// The group menu's Maximum sends the GBCMD_ON code, 8005.
        /// </summary>
        private void maximumToolStripMenuItem_Click(object sender, EventArgs e)
        {
            ControlCurrentGroup((byte)DALIPort2.GBCMD_ON);
        }

        /// <summary>
        /// The group menu's Minimum sends the GBCMD_MAX code, 8006.
        /// </summary>
        private void minimumToolStripMenuItem_Click(object sender, EventArgs e)
        {
            ControlCurrentGroup((byte)DALIPort2.GBCMD_MAX);
        }

        /// <summary>
        /// Off goes through the same path as the toolbar button, so it may start the Off sequence
        /// instead of sending a frame.
        /// </summary>
        private void offToolStripMenuItem_Click(object sender, EventArgs e)
        {
            ControlCurrentGroup((byte)DALIPort2.GBCMD_OFF);
        }

        /// <summary>
        /// Same as the group Control dialog, except that the dongle is checked before the dialog
        /// opens.
        /// </summary>
        private void advancedToolStripMenuItem_Click(object sender, EventArgs e)
        {
            dlgControl dlg = new dlgControl();
            if (lvwGroups.FocusedItem == null)
            {
                return;
            }

            if (m_Dongle.m_DongleAllowConnect == false)
            {

                MessageBox.Show("Unable to connect. This function is enabled by the appropriate Lorsalix Dongle", "Access warning");
                return;
            }

            int nController, nGroup;
            string s = lvwGroups.FocusedItem.SubItems[5].Text.Trim();
            nGroup = int.Parse(s.Substring(2));
            if (s.Substring(0, 2) == "GB")
            {
                nGroup += 64;
            }

            s = lvwGroups.FocusedItem.SubItems[1].Text.Trim();
            nController = int.Parse(s);

            dlg.nController = nController;
            dlg.nGroup = nGroup;
            if (dlg.ShowDialog() == DialogResult.OK)
            {
                string sCommand;
                sCommand= dlg.sCommand;
                Send(sCommand, "255.255.255.255");
             }
            
        }

        private void mnuControllersExport_Click(object sender, EventArgs e)
        {
            DoExport();
        }

        

        /// <summary>
        /// Writes a schedule's values back to its Timer row in the open Access file. StartDate is
        /// written as an Access date literal in the form #yyyy-MM-dd#, and the Interval column name
        /// is bracketed. Errors are only written to the console.
        /// </summary>
        void ExportTimers(DALISchedule lc)
        {
            TimerInfo scheduler = new TimerInfo();

            string sSQL = "UPDATE Timer SET StartDate =  #" + lc.StartDate.Year.ToString("0000") + "-" + lc.StartDate.Month.ToString("00") + "-" + lc.StartDate.Day.ToString("00");
            sSQL += "# , Duration = " + lc.Duration.ToString();
            sSQL += ", Frequency =" + lc.Frequency.ToString();
            sSQL += ", Mask =" + lc.Mask.ToString();
            sSQL += ", Style =" + lc.Style.ToString();
            sSQL += ", StartTime = " + lc.StartTime.ToString();
            sSQL += ", EndTime =" + lc.EndTime.ToString();
            sSQL += ", [Interval] =" + lc.Interval.ToString();
            sSQL += " WHERE  ID = " + lc.ID.ToString();

            try
            {
                m_DB.ExecuteSql(sSQL);
            }
            catch (System.Exception excep)
            {
                Console.WriteLine(excep.Message);
            }
        }

        /// <summary>
        /// Writes a sequence's steps back to its Sequences row. Single quotes are doubled, so a'b
        /// is sent as 'a''b' and stored as a'b; null Steps writes an empty string.
        /// </summary>
        void ExportSequences(Dali.Data.Sequence Seq)
        {
            string sSQL = "UPDATE Sequences SET Steps = '" + (Seq.Steps ?? string.Empty).Replace("'", "''") + "' WHERE  ID = " + Seq.Id.ToString();

            try
            {
                m_DB.ExecuteSql(sSQL);
            }
            catch (System.Exception excep)
            {
                Console.WriteLine(excep.Message);
            }
        }

        /// <summary>
        /// Writes a holiday's date and duration back to its Holidays row; [Date] is bracketed
        /// because Date is a reserved word in Access SQL.
        /// </summary>
        void ExportHolidays(DALISchedule lc)
        {
            TimerInfo scheduler = new TimerInfo();

            string sSQL = "UPDATE Holidays SET [Date] =  #" + lc.StartDate.Year.ToString("0000") + "-" + lc.StartDate.Month.ToString("00") + "-" + lc.StartDate.Day.ToString("00");
            sSQL += "# , Duration = " + lc.Duration.ToString();
            sSQL += " WHERE  ID = " + lc.ID.ToString();

            try
            {
                m_DB.ExecuteSql(sSQL);
            }
            catch (System.Exception excep)
            {
                Console.WriteLine(excep.Message);
            }
        }




        /// <summary>
        /// Builds the full path of the focused controller's Access file from the configured folder
        /// and its stored name, and asks whether to update the controller from it.
        /// </summary>
        private void mnuControllerUpdate_Click(object sender, EventArgs e)
        {
            if (lvwGateways.FocusedItem == null)
            {
                return;
            }
            string sDatabase;
            string sFile;

            int nPanelID = 0;
            int ID = 0;

            string s = lvwGateways.FocusedItem.SubItems[0].Text.Trim();
            nPanelID = int.Parse(s);
            s = lvwGateways.FocusedItem.SubItems[1].Text.Trim();
            ID = int.Parse(s);
            sDatabase=m_Linq.GetControllerdb(nPanelID, ID);

            sFile = DaliHelper.GetAccessDbFolder() + "\\" + sDatabase;

            MessageBox.Show("Update controller ID:"+ID.ToString()+" from database "+sFile+" ?","Import",MessageBoxButtons.YesNo);
        }


      private void mnuControllerWebpage_Click(object sender, EventArgs e)
      {
          LinqSupport linq = new LinqSupport();

          string sIP;
          string sURL;

          int nSite = 0;
          int nController = 0;
          

          try
          {
              if (lvwGateways.SelectedIndices.Count == 1)
              {
                  int idx = lvwGateways.SelectedIndices[0];
                  string sTemp;

                  sTemp = lvwGateways.Items[idx].SubItems[0].Text.Trim();
                  nSite = int.Parse(sTemp);

                  sTemp = lvwGateways.Items[idx].SubItems[1].Text.Trim();
                  nController = int.Parse(sTemp);

                  sIP = m_Linq.GetControllerIP(nSite, nController);

                  sURL = "http://" + sIP + "/";
                  System.Diagnostics.Process.Start(sURL);

              }
          }
          catch (System.Exception)
          {
          }

      }

      /// <summary>
      /// Opens the controller's groups.htm page for the focused group row.
      /// </summary>
      private void mnuGroupsWebpage_Click(object sender, EventArgs e)
      {
          LinqSupport linq = new LinqSupport();

          string sIP;
          string sURL;

          int nSite = 0;
          int nController = 0;

          string sTemp;

          try
          {

              if (lvwGroups.FocusedItem == null)
              {
                  return;
              }

              sTemp = lvwGroups.FocusedItem.SubItems[0].Text.Trim();
              nSite = int.Parse(sTemp);

              sTemp = lvwGroups.FocusedItem.SubItems[1].Text.Trim();
              nController = int.Parse(sTemp);

                  sIP = m_Linq.GetControllerIP(nSite, nController);

                  sURL = "http://" + sIP + "/groups.htm";
                  System.Diagnostics.Process.Start(sURL);

          }
          catch (System.Exception)
          {
          }

      }

    private void mnuHelpHelp_Click(object sender, EventArgs e)
    {
        DisplayHelp();
    }

      


      /// <summary>
      /// Opens the .chm help file in the application's startup folder; if that fails, a message
      /// names the path.
      /// </summary>
      private void DisplayHelp()
      {

          string sHelpPath = Application.StartupPath + "\\DC_BLD_HELP.chm";
          try
          {
              Help.ShowHelp(this, sHelpPath);
          }
          catch (System.Exception)
          {
              MessageBox.Show("Cannot load the help file: " + sHelpPath);
          }

      }

      /// <summary>
      /// After confirmation, collects the controllers for the right-clicked node on the UI thread,
      /// then imports their details on a thread-pool thread with the form disabled. Without a
      /// right-clicked node nothing happens.
      /// </summary>
      private void importToolStripMenuItem_Click(object sender, EventArgs e)
      {
          DialogResult dr = MessageBox.Show("Import will erase all of your current configuration settings. Are you sure?", "Warning", MessageBoxButtons.OKCancel, MessageBoxIcon.Warning);
          if (dr == DialogResult.OK && m_DNO != null)
          {
              var controllers = GetSelectedControllers();

              this.Cursor = System.Windows.Forms.Cursors.WaitCursor;
              toolStripStatusMainLabel.Text = "Importing...";

              DisableForm();
              StartImportPartialDelegate StartImports = new StartImportPartialDelegate(StartImportPartial);
              StartImports.BeginInvoke(controllers, null, null);
          }
      }

      /// <summary>
      /// Worker body: counts the controllers whose ImportDetails succeeds and reports through
      /// EndImport on the UI thread.
      /// </summary>
      void StartImportPartial(IList<Dali.Data.ControllerInfo> controllers)
      {
          int nAccessFiles = 0;

          var accessImporter = new Dali.Logic.AccessImporter();
          foreach (var cInfo in controllers)
          {
              bool bGot = accessImporter.ImportDetails(cInfo);
              if (bGot)
              {
                  nAccessFiles++;
              }
          }

          var message = string.Format("Import finished. {0}", nAccessFiles == 0 ? "No database imported." : nAccessFiles + " database(s) imported.");

          this.Invoke(new EndImportDelegate(EndImport), message);
      }

      private void exportToolStripMenuItem_Click(object sender, EventArgs e)
      {
          DoExport();
      }

      /// <summary>
      /// Export counterpart of the tree Import, used by both the tree menu and the controller
      /// context menu; it also needs a right-clicked tree node, and it reuses the partial-import
      /// delegate type.
      /// </summary>
      private void DoExport()
      {
          DialogResult dr = MessageBox.Show("Export will erase all of your current configuration settings. Are you sure?", "Warning", MessageBoxButtons.OKCancel, MessageBoxIcon.Warning);
          if (dr == DialogResult.OK && m_DNO != null)
          {
              var controllers = GetSelectedControllers();

              this.Cursor = System.Windows.Forms.Cursors.WaitCursor;
              toolStripStatusMainLabel.Text = "Exporting...";

              DisableForm();
              StartImportPartialDelegate StartImports = new StartImportPartialDelegate(StartExportPartial);
              StartImports.BeginInvoke(controllers, null, null);
          }
      }

      /// <summary>
      /// Worker body: counts successful exports and reports through EndImport on the UI thread.
      /// </summary>
      void StartExportPartial(IList<Dali.Data.ControllerInfo> controllers)
      {
          int nAccessFiles = 0;

          var accessImporter = new Dali.Logic.AccessImporter();
          foreach (var cInfo in controllers)
          {
              bool bGot = accessImporter.Export(cInfo);
              if (bGot)
              {
                  nAccessFiles++;
              }
          }

          var message = string.Format("Export finished. {0}", nAccessFiles == 0 ? "No database exported." : nAccessFiles + " database(s) exported.");

          this.Invoke(new EndImportDelegate(EndImport), message);
      }

      private IList<Dali.Data.ControllerInfo> GetSelectedControllers()
        {

            IList<Dali.Data.ControllerInfo> controllers = new List<Dali.Data.ControllerInfo>();
            // Controller and custom-zone nodes yield one controller, taken from m_DNO.Controller.
            // Level and site nodes yield every controller in that level or site. Any other node
            // type returns an empty list.
            if (_IsIndividualNodeSelected)
            {
                int nController = m_DNO.Controller;
                var query = Dali.Data.ControllerInfo.FindById(nController);

                controllers = new List<Dali.Data.ControllerInfo>();
                controllers.Add(query);
            }
            else if (m_DNO.NodeType == DALI_NODE_TYPE.DALI_NODE_LEVEL)
            {
                int nLevel = m_DNO.Level;
                controllers = Dali.Data.ControllerInfo.FindByLevel(nLevel);
            }
            else if (m_DNO.NodeType == DALI_NODE_TYPE.DALI_NODE_SITE)
            {
                int nSite = m_DNO.SiteID;
                controllers = Dali.Data.ControllerInfo.FindBySite(nSite);
            }

            return controllers;
        }

      /// <summary>
      /// Disables the File, Edit and Help menus, the tree, both lists and the tab control, and
      /// hides the close box while a worker runs; EnableForm reverses each of these steps.
      /// </summary>
      private void DisableForm()
      {
          mnuClearHighlights.Enabled = false;
          mnuFindInput.Enabled = false;
          helpToolStripMenuItem.Enabled = false;

          tvwGateways.Enabled = false;
          lvwGateways.Enabled = false;
          lvwGroups.Enabled = false;
          tabViews.Enabled = false;

          this.ControlBox = false;
      }

      private void EnableForm()
      {
          mnuClearHighlights.Enabled = true;
          mnuFindInput.Enabled = true;
          helpToolStripMenuItem.Enabled = true;

          tvwGateways.Enabled = true;
          lvwGateways.Enabled = true;
          lvwGroups.Enabled = true;
          tabViews.Enabled = true;
          this.ControlBox = true;
      }

      /// <summary>
      /// Only logs. The Off button is enabled again by a later group selection or On click, both of
      /// which check IsBusy.
      /// </summary>
      private void bgwECDSeq_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
      {
          Console.WriteLine("Finished DoWork");
      }

      /// <summary>
      /// Runs SendSequenceOff on the worker thread, off the UI thread; ControlCurrentGroup starts
      /// it only while the worker is idle.
      /// </summary>
      private void bgwECDSeq_DoWork(object sender, DoWorkEventArgs e)
      {
          Console.WriteLine("Into DoWork");
          _ECDXMLSupport.SendSequenceOff();
          Console.WriteLine("Out of DoWork");
      }

      /// <summary>
      /// Delegate for the full import and sync bodies, started with BeginInvoke.
      /// </summary>
      private delegate void StartImportDelegate();
      /// <summary>
      /// Delegate for the partial import and export bodies, which take the controller list.
      /// </summary>
      private delegate void StartImportPartialDelegate(IList<Dali.Data.ControllerInfo> controllers);

      /// <summary>
      /// Used with Invoke to run EndImport on the UI thread.
      /// </summary>
      private delegate void EndImportDelegate(string message);

      /// <summary>
      /// Clean up any resources being used.
      /// </summary>
      protected override void Dispose( bool disposing )
      {
              // The designer components are disposed only when Dispose is called from code, not
              // from a finalizer.
              if( disposing )
              {
                  if (components != null) 
                  {
                      components.Dispose();
                  }
              }
              base.Dispose( disposing );
      }
      #region Windows Form Designer generated code

      /// <summary>
      /// Required method for Designer support - do not modify
      /// the contents of this method with the code editor.
      /// </summary>
      private void InitializeComponent()
      {
          this.components = new System.ComponentModel.Container();
          System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(Controllers.frmMain));
          this.tabViews = new System.Windows.Forms.TabControl();
          this.Gateways = new System.Windows.Forms.TabPage();
          this.toolStrip1 = new System.Windows.Forms.ToolStrip();
          this.stripmenuControllerTimer = new System.Windows.Forms.ToolStripButton();
          this.mnuControllerCreateCustom = new System.Windows.Forms.ToolStripButton();
          this.mnuSchedules = new System.Windows.Forms.ToolStripButton();
          this.lvwGateways = new PrintableListView.PrintableListView();
          this.columnHeader1 = new System.Windows.Forms.ColumnHeader();
          this.columnHeader2 = new System.Windows.Forms.ColumnHeader();
          this.columnHeader3 = new System.Windows.Forms.ColumnHeader();
          this.columnHeader4 = new System.Windows.Forms.ColumnHeader();
          this.columnHeader5 = new System.Windows.Forms.ColumnHeader();
          this.columnHeader6 = new System.Windows.Forms.ColumnHeader();
          this.columnHeader7 = new System.Windows.Forms.ColumnHeader();
          this.columnHeader77 = new System.Windows.Forms.ColumnHeader();
          this.columnHeader78 = new System.Windows.Forms.ColumnHeader();
          this.tabGroups = new System.Windows.Forms.TabPage();
          this.tsGroups = new System.Windows.Forms.ToolStrip();
          this.cboGroupSearch = new System.Windows.Forms.ToolStripComboBox();
          this.mnuGroupOn = new System.Windows.Forms.ToolStripButton();
          this.mnuGroupOff = new System.Windows.Forms.ToolStripButton();
          this.lvwGroups = new PrintableListView.PrintableListView();
          this.columnHeader8 = new System.Windows.Forms.ColumnHeader();
          this.columnHeader9 = new System.Windows.Forms.ColumnHeader();
          this.columnHeader11 = new System.Windows.Forms.ColumnHeader();
          this.cmenuGroups = new System.Windows.Forms.ContextMenuStrip(this.components);
          this.mnuGroupContextStatus = new System.Windows.Forms.ToolStripMenuItem();
          this.cmenuGroupsGraphic = new System.Windows.Forms.ToolStripMenuItem();
          this.controlToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
          this.maximumToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
          this.minimumToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
          this.offToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
          this.toolStripSeparator2 = new System.Windows.Forms.ToolStripSeparator();
          this.advancedToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
          this.toolStripSeparator4 = new System.Windows.Forms.ToolStripSeparator();
          this.cmenuGroupsDCBMMonitpr = new System.Windows.Forms.ToolStripMenuItem();
          this.mnuGroupsProperties = new System.Windows.Forms.ToolStripMenuItem();
          this.mnuGroupsWebpage = new System.Windows.Forms.ToolStripMenuItem();
          this.cmenuControllers = new System.Windows.Forms.ContextMenuStrip(this.components);
          this.mnuControllersTimers = new System.Windows.Forms.ToolStripMenuItem();
          this.mnuControllerSeq = new System.Windows.Forms.ToolStripMenuItem();
          this.mnuControllerHolidays = new System.Windows.Forms.ToolStripMenuItem();
          this.mnuControllerGraphics = new System.Windows.Forms.ToolStripMenuItem();
          this.controlToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
          this.mnuControlMaximum = new System.Windows.Forms.ToolStripMenuItem();
          this.mnuControlMinimum = new System.Windows.Forms.ToolStripMenuItem();
          this.mnuControlOff = new System.Windows.Forms.ToolStripMenuItem();
          this.toolStripSeparator3 = new System.Windows.Forms.ToolStripSeparator();
          this.cmenuControllerConfigure = new System.Windows.Forms.ToolStripMenuItem();
          this.mnuControllerProperties = new System.Windows.Forms.ToolStripMenuItem();
          this.mnuControllersExport = new System.Windows.Forms.ToolStripMenuItem();
          this.mnuControllerUpdate = new System.Windows.Forms.ToolStripMenuItem();
          this.mnuControllerWebpage = new System.Windows.Forms.ToolStripMenuItem();
          this.menuStrip1 = new System.Windows.Forms.MenuStrip();
          this.mnuClearHighlights = new System.Windows.Forms.ToolStripMenuItem();
          this.mnuFileDataFolder = new System.Windows.Forms.ToolStripMenuItem();
          this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
          this.mnuFileExit = new System.Windows.Forms.ToolStripMenuItem();
          this.mnuFindInput = new System.Windows.Forms.ToolStripMenuItem();
          this.mnuSelectAll = new System.Windows.Forms.ToolStripMenuItem();
          this.mnuEditSearchGroups = new System.Windows.Forms.ToolStripMenuItem();
          this.lineControllerToolMenuItem = new System.Windows.Forms.ToolStripMenuItem();
          this.mnuCustomZone = new System.Windows.Forms.ToolStripMenuItem();
          this.mnuCustomZoneCreate = new System.Windows.Forms.ToolStripMenuItem();
          this.mnuCustomZoneDelete = new System.Windows.Forms.ToolStripMenuItem();
          this.helpToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
          this.mnuHelpHelp = new System.Windows.Forms.ToolStripMenuItem();
          this.toolStripSeparator5 = new System.Windows.Forms.ToolStripSeparator();
          this.mnuHelpAbout = new System.Windows.Forms.ToolStripMenuItem();
          this.tmrPoll = new System.Windows.Forms.Timer(this.components);
          this.contextSeq = new System.Windows.Forms.ContextMenuStrip(this.components);
          this.menuitemSeq_Sync = new System.Windows.Forms.ToolStripMenuItem();
          this.tmrHolidays = new System.Windows.Forms.Timer(this.components);
          this.contextHolidays = new System.Windows.Forms.ContextMenuStrip(this.components);
          this.mnuSysnHolidays = new System.Windows.Forms.ToolStripMenuItem();
          this.tvwGateways = new System.Windows.Forms.TreeView();
          this.cmenuTree = new System.Windows.Forms.ContextMenuStrip(this.components);
          this.cmenuTreeProperties = new System.Windows.Forms.ToolStripMenuItem();
          this.cmenuTreeGraphics = new System.Windows.Forms.ToolStripMenuItem();
          this.importToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
          this.exportToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
          this.imageTreeview = new System.Windows.Forms.ImageList(this.components);
          this.helpProvider1 = new System.Windows.Forms.HelpProvider();
          this.statusStripMain = new System.Windows.Forms.StatusStrip();
          this.toolStripStatusMainLabel = new System.Windows.Forms.ToolStripStatusLabel();
          this.bgwECDSeq = new System.ComponentModel.BackgroundWorker();
          this.tabViews.SuspendLayout();
          this.Gateways.SuspendLayout();
          this.toolStrip1.SuspendLayout();
          this.tabGroups.SuspendLayout();
          this.tsGroups.SuspendLayout();
          this.cmenuGroups.SuspendLayout();
          this.cmenuControllers.SuspendLayout();
          this.menuStrip1.SuspendLayout();
          this.contextHolidays.SuspendLayout();
          this.cmenuTree.SuspendLayout();
          this.statusStripMain.SuspendLayout();
          this.SuspendLayout();
          // 
          // tabViews
          // 

          this.tabViews.Anchor = ((System.Windows.Forms.AnchorStyles) ((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                      | System.Windows.Forms.AnchorStyles.Left)
                      | System.Windows.Forms.AnchorStyles.Right)));
          this.tabViews.Controls.Add(this.Gateways);
          this.tabViews.Controls.Add(this.tabGroups);
          this.tabViews.Location = new System.Drawing.Point(275, 27);
          this.tabViews.Name = "tabViews";
          this.tabViews.SelectedIndex = 0;
          this.tabViews.Size = new System.Drawing.Size(934, 538);
          this.tabViews.TabIndex = 1;
          // 
          // Gateways
          // 
          this.Gateways.Controls.Add(this.toolStrip1);
          this.Gateways.Controls.Add(this.lvwGateways);
          this.Gateways.Location = new System.Drawing.Point(4, 22);
          this.Gateways.Name = "Gateways";
          this.Gateways.Size = new System.Drawing.Size(926, 512);
          this.Gateways.TabIndex = 3;
          this.Gateways.Text = "Controllers";
          this.Gateways.UseVisualStyleBackColor = true;
          // 
          // toolStrip1
          // 
          this.toolStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.stripmenuControllerTimer,
            this.mnuControllerCreateCustom,
            this.mnuSchedules});
          this.toolStrip1.Location = new System.Drawing.Point(0, 0);
          this.toolStrip1.Name = "toolStrip1";
          this.toolStrip1.Size = new System.Drawing.Size(926, 25);
          this.toolStrip1.TabIndex = 5;
          this.toolStrip1.Text = "toolStrip1";
          // 
          // stripmenuControllerTimer
          // 
          this.stripmenuControllerTimer.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
          this.stripmenuControllerTimer.Enabled = false;
          this.stripmenuControllerTimer.Image = ((System.Drawing.Image)(resources.GetObject("stripmenuControllerTimer.Image")));
          this.stripmenuControllerTimer.ImageTransparentColor = System.Drawing.Color.Magenta;
          this.stripmenuControllerTimer.Name = "stripmenuControllerTimer";
          this.stripmenuControllerTimer.Size = new System.Drawing.Size(23, 22);
          this.stripmenuControllerTimer.Text = "Timer";
          this.stripmenuControllerTimer.ToolTipText = "Edit Timers";
          this.stripmenuControllerTimer.Click += new System.EventHandler(this.stripmenuControllerTimer_Click);
          // 
          // mnuControllerCreateCustom
          // 
          this.mnuControllerCreateCustom.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
          this.mnuControllerCreateCustom.Image = ((System.Drawing.Image)(resources.GetObject("mnuControllerCreateCustom.Image")));
          this.mnuControllerCreateCustom.ImageTransparentColor = System.Drawing.Color.Magenta;
          this.mnuControllerCreateCustom.Name = "mnuControllerCreateCustom";
          this.mnuControllerCreateCustom.Size = new System.Drawing.Size(23, 22);
          this.mnuControllerCreateCustom.Tag = "Create Custom Object";
          this.mnuControllerCreateCustom.Text = "toolStripButton1";
          this.mnuControllerCreateCustom.ToolTipText = "Custom zones";
          this.mnuControllerCreateCustom.Click += new System.EventHandler(this.mnuControllerCreateCustom_Click);
          // 
          // mnuSchedules
          // 
          this.mnuSchedules.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
          this.mnuSchedules.Image = ((System.Drawing.Image)(resources.GetObject("mnuSchedules.Image")));
          this.mnuSchedules.ImageTransparentColor = System.Drawing.Color.Magenta;
          this.mnuSchedules.Name = "mnuSchedules";
          this.mnuSchedules.Size = new System.Drawing.Size(23, 22);
          this.mnuSchedules.Text = "toolStripButton1";
          this.mnuSchedules.ToolTipText = "Schedule manager";
          this.mnuSchedules.Click += new System.EventHandler(this.mnuSchedules_Click);
          // 
          // lvwGateways
          // 
          this.lvwGateways.AllowDrop = true;
          this.lvwGateways.Anchor = ((System.Windows.Forms.AnchorStyles) ((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                      | System.Windows.Forms.AnchorStyles.Left)
                      | System.Windows.Forms.AnchorStyles.Right)));
          this.lvwGateways.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader1,
            this.columnHeader2,
            this.columnHeader3,
            this.columnHeader4,
            this.columnHeader5,
            this.columnHeader6,
            this.columnHeader7,
            this.columnHeader77,
            this.columnHeader78});
          this.lvwGateways.FitToPage = false;
          this.lvwGateways.FullRowSelect = true;
          this.lvwGateways.Location = new System.Drawing.Point(0, 27);
          this.lvwGateways.Name = "lvwGateways";
          this.lvwGateways.Size = new System.Drawing.Size(926, 484);
          this.lvwGateways.TabIndex = 4;
          this.lvwGateways.Title = "";
          this.lvwGateways.UseCompatibleStateImageBehavior = false;
          this.lvwGateways.View = System.Windows.Forms.View.Details;
          this.lvwGateways.ColumnClick += new System.Windows.Forms.ColumnClickEventHandler(this.lvwGateways_ColumnClick);
          this.lvwGateways.SelectedIndexChanged += new System.EventHandler(this.lvwGateways_SelectedIndexChanged);
          this.lvwGateways.DoubleClick += new System.EventHandler(this.lvwGateways_DoubleClick);
          this.lvwGateways.MouseUp += new System.Windows.Forms.MouseEventHandler(this.lvwGateways_MouseUp);
          // 
          // columnHeader1
          // 
          this.columnHeader1.Text = "SiteID";
          // 
          // columnHeader2
          // 
          this.columnHeader2.Text = "ControllerID";
          this.columnHeader2.Width = 82;
          // 
          // columnHeader3
          // 
          this.columnHeader3.Text = "Description";
          this.columnHeader3.Width = 107;
          // 
          // columnHeader4
          // 
          this.columnHeader4.Text = "Location";
          this.columnHeader4.Width = 125;
          // 
          // columnHeader5
          // 
          this.columnHeader5.Text = "Level";
          this.columnHeader5.Width = 63;
          // 
          // columnHeader6
          // 
          this.columnHeader6.Text = "LineA";
          this.columnHeader6.Width = 92;
          // 
          // columnHeader7
          // 
          this.columnHeader7.Text = "LineB";
          this.columnHeader7.Width = 77;
          // 
          // columnHeader77
          // 
          this.columnHeader77.Text = "IPAddress";
          this.columnHeader77.Width = 94;
          // 
          // columnHeader78
          // 
          this.columnHeader78.Text = "SubnetMask";
          this.columnHeader78.Width = 131;
          // 
          // tabGroups
          // 
          this.tabGroups.Controls.Add(this.tsGroups);
          this.tabGroups.Controls.Add(this.lvwGroups);
          this.tabGroups.Location = new System.Drawing.Point(4, 22);
          this.tabGroups.Name = "tabGroups";
          this.tabGroups.Size = new System.Drawing.Size(926, 512);
          this.tabGroups.TabIndex = 10;
          this.tabGroups.Text = "Groups";
          this.tabGroups.UseVisualStyleBackColor = true;
          // 
          // tsGroups
          // 
          this.tsGroups.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.cboGroupSearch,
            this.mnuGroupOn,
            this.mnuGroupOff});
          this.tsGroups.Location = new System.Drawing.Point(0, 0);
          this.tsGroups.Name = "tsGroups";
          this.tsGroups.Size = new System.Drawing.Size(926, 25);
          this.tsGroups.TabIndex = 6;
          this.tsGroups.Text = "Turn Group On";
          this.tsGroups.ItemClicked += new System.Windows.Forms.ToolStripItemClickedEventHandler(this.tsGroups_ItemClicked);
          // 
          // cboGroupSearch
          // 
          this.cboGroupSearch.AutoSize = false;
          this.cboGroupSearch.Name = "cboGroupSearch";
          this.cboGroupSearch.Size = new System.Drawing.Size(250, 23);
          this.cboGroupSearch.DropDown += new System.EventHandler(this.cboGroupSearch_DropDown);
          this.cboGroupSearch.DropDownClosed += new System.EventHandler(this.cboGroupSearch_DropDownClosed);
          this.cboGroupSearch.SelectedIndexChanged += new System.EventHandler(this.cboGroupSearch_SelectedIndexChanged);
          this.cboGroupSearch.Click += new System.EventHandler(this.cboGroupSearch_Click);
          this.cboGroupSearch.TextChanged += new System.EventHandler(this.cboGroupSearch_TextChanged);
          // 
          // mnuGroupOn
          // 
          this.mnuGroupOn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
          this.mnuGroupOn.Enabled = false;
          this.mnuGroupOn.Image = ((System.Drawing.Image)(resources.GetObject("mnuGroupOn.Image")));
          this.mnuGroupOn.ImageTransparentColor = System.Drawing.Color.Magenta;
          this.mnuGroupOn.Name = "mnuGroupOn";
          this.mnuGroupOn.Size = new System.Drawing.Size(23, 22);
          this.mnuGroupOn.Text = "Turn Group On";
          this.mnuGroupOn.Click += new System.EventHandler(this.mnuGroupOn_Click);
          // 
          // mnuGroupOff
          // 
          this.mnuGroupOff.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
          this.mnuGroupOff.Enabled = false;
          this.mnuGroupOff.Image = ((System.Drawing.Image)(resources.GetObject("mnuGroupOff.Image")));
          this.mnuGroupOff.ImageTransparentColor = System.Drawing.Color.Magenta;
          this.mnuGroupOff.Name = "mnuGroupOff";
          this.mnuGroupOff.Size = new System.Drawing.Size(23, 22);
          this.mnuGroupOff.Text = "Turn Group Off";
          this.mnuGroupOff.Click += new System.EventHandler(this.mnuGroupOff_Click);
          // 
          // lvwGroups
          // 
          this.lvwGroups.Anchor = ((System.Windows.Forms.AnchorStyles) ((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                      | System.Windows.Forms.AnchorStyles.Left)
                      | System.Windows.Forms.AnchorStyles.Right)));
          this.lvwGroups.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader8,
            this.columnHeader9,
            this.columnHeader11});
          this.lvwGroups.FitToPage = false;
          this.lvwGroups.FullRowSelect = true;
          this.lvwGroups.HideSelection = false;
          this.lvwGroups.Location = new System.Drawing.Point(0, 24);
          this.lvwGroups.MultiSelect = false;
          this.lvwGroups.Name = "lvwGroups";
          this.lvwGroups.Size = new System.Drawing.Size(926, 488);
          this.lvwGroups.TabIndex = 5;
          this.lvwGroups.Title = "";
          this.lvwGroups.UseCompatibleStateImageBehavior = false;
          this.lvwGroups.View = System.Windows.Forms.View.Details;
          this.lvwGroups.ColumnClick += new System.Windows.Forms.ColumnClickEventHandler(this.lvwGroups_ColumnClick);
          this.lvwGroups.SelectedIndexChanged += new System.EventHandler(this.lvwGroups_SelectedIndexChanged);
          this.lvwGroups.DoubleClick += new System.EventHandler(this.lvwGroups_DoubleClick);
          this.lvwGroups.MouseUp += new System.Windows.Forms.MouseEventHandler(this.lvwGroups_MouseUp);
          // 
          // columnHeader8
          // 
          this.columnHeader8.Text = "PanelID";
          this.columnHeader8.Width = 54;
          // 
          // columnHeader9
          // 
          this.columnHeader9.Text = "Code";
          // 
          // columnHeader11
          // 
          this.columnHeader11.Text = "Description";
          this.columnHeader11.Width = 84;
          // 
          // cmenuGroups
          // 
          this.cmenuGroups.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnuGroupContextStatus,
            this.cmenuGroupsGraphic,
            this.controlToolStripMenuItem1,
            this.toolStripSeparator4,
            this.cmenuGroupsDCBMMonitpr,
            this.mnuGroupsProperties,
            this.mnuGroupsWebpage});
          this.cmenuGroups.Name = "cmenuGroups";
          this.cmenuGroups.Size = new System.Drawing.Size(137, 142);
          this.cmenuGroups.Opening += new System.ComponentModel.CancelEventHandler(this.cmenuGroups_Opening);
          // 
          // mnuGroupContextStatus
          // 
          this.mnuGroupContextStatus.Name = "mnuGroupContextStatus";
          this.mnuGroupContextStatus.Size = new System.Drawing.Size(136, 22);
          this.mnuGroupContextStatus.Text = "Get Status...";
          this.mnuGroupContextStatus.Click += new System.EventHandler(this.mnuGroupContextStatus_Click);
          // 
          // cmenuGroupsGraphic
          // 
          this.cmenuGroupsGraphic.Name = "cmenuGroupsGraphic";
          this.cmenuGroupsGraphic.Size = new System.Drawing.Size(136, 22);
          this.cmenuGroupsGraphic.Text = "Layout...";
          this.cmenuGroupsGraphic.Click += new System.EventHandler(this.cmenuGroupsGraphic_Click);
          // 
          // controlToolStripMenuItem1
          // 
          this.controlToolStripMenuItem1.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.maximumToolStripMenuItem,
            this.minimumToolStripMenuItem,
            this.offToolStripMenuItem,
            this.toolStripSeparator2,
            this.advancedToolStripMenuItem});
          this.controlToolStripMenuItem1.Name = "controlToolStripMenuItem1";
          this.controlToolStripMenuItem1.Size = new System.Drawing.Size(136, 22);
          this.controlToolStripMenuItem1.Text = "Control";
          // 
          // maximumToolStripMenuItem
          // 
          this.maximumToolStripMenuItem.Name = "maximumToolStripMenuItem";
          this.maximumToolStripMenuItem.Size = new System.Drawing.Size(128, 22);
          this.maximumToolStripMenuItem.Text = "Maximum";
          this.maximumToolStripMenuItem.Click += new System.EventHandler(this.maximumToolStripMenuItem_Click);
          // 
          // minimumToolStripMenuItem
          // 
          this.minimumToolStripMenuItem.Name = "minimumToolStripMenuItem";
          this.minimumToolStripMenuItem.Size = new System.Drawing.Size(128, 22);
          this.minimumToolStripMenuItem.Text = "Minimum";
          this.minimumToolStripMenuItem.Click += new System.EventHandler(this.minimumToolStripMenuItem_Click);
          // 
          // offToolStripMenuItem
          // 
          this.offToolStripMenuItem.Name = "offToolStripMenuItem";
          this.offToolStripMenuItem.Size = new System.Drawing.Size(128, 22);
          this.offToolStripMenuItem.Text = "Off";
          this.offToolStripMenuItem.Click += new System.EventHandler(this.offToolStripMenuItem_Click);
          // 
          // toolStripSeparator2
          // 
          this.toolStripSeparator2.Name = "toolStripSeparator2";
          this.toolStripSeparator2.Size = new System.Drawing.Size(125, 6);
          // 
          // advancedToolStripMenuItem
          // 
          this.advancedToolStripMenuItem.Name = "advancedToolStripMenuItem";
          this.advancedToolStripMenuItem.Size = new System.Drawing.Size(128, 22);
          this.advancedToolStripMenuItem.Text = "Advanced";
          this.advancedToolStripMenuItem.Click += new System.EventHandler(this.advancedToolStripMenuItem_Click);
          // 
          // toolStripSeparator4
          // 
          this.toolStripSeparator4.Name = "toolStripSeparator4";
          this.toolStripSeparator4.Size = new System.Drawing.Size(133, 6);
          // 
          // cmenuGroupsDCBMMonitpr
          // 
          this.cmenuGroupsDCBMMonitpr.Name = "cmenuGroupsDCBMMonitpr";
          this.cmenuGroupsDCBMMonitpr.Size = new System.Drawing.Size(136, 22);
          this.cmenuGroupsDCBMMonitpr.Text = "Configure...";
          this.cmenuGroupsDCBMMonitpr.Click += new System.EventHandler(this.cmenuGroupsDCBMMonitpr_Click);
          // 
          // mnuGroupsProperties
          // 
          this.mnuGroupsProperties.Name = "mnuGroupsProperties";
          this.mnuGroupsProperties.Size = new System.Drawing.Size(136, 22);
          this.mnuGroupsProperties.Text = "Properties...";
          this.mnuGroupsProperties.Click += new System.EventHandler(this.mnuGroupsProperties_Click);
          // 
          // mnuGroupsWebpage
          // 
          this.mnuGroupsWebpage.Name = "mnuGroupsWebpage";
          this.mnuGroupsWebpage.Size = new System.Drawing.Size(136, 22);
          this.mnuGroupsWebpage.Text = "Web Page...";
          this.mnuGroupsWebpage.Click += new System.EventHandler(this.mnuGroupsWebpage_Click);
          // 
          // cmenuControllers
          // 
          this.cmenuControllers.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnuControllersTimers,
            this.mnuControllerSeq,
            this.mnuControllerHolidays,
            this.mnuControllerGraphics,
            this.controlToolStripMenuItem,
            this.toolStripSeparator3,
            this.cmenuControllerConfigure,
            this.mnuControllerProperties,
            this.mnuControllersExport,
            this.mnuControllerUpdate,
            this.mnuControllerWebpage});
          this.cmenuControllers.Name = "cmenuControllers";
          this.cmenuControllers.Size = new System.Drawing.Size(140, 230);
          this.cmenuControllers.Opening += new System.ComponentModel.CancelEventHandler(this.cmenuControllers_Opening);
          // 
          // mnuControllersTimers
          // 
          this.mnuControllersTimers.Name = "mnuControllersTimers";
          this.mnuControllersTimers.Size = new System.Drawing.Size(139, 22);
          this.mnuControllersTimers.Text = "Timers...";
          this.mnuControllersTimers.Click += new System.EventHandler(this.mnuControllersTimers_Click);
          // 
          // mnuControllerSeq
          // 
          this.mnuControllerSeq.Name = "mnuControllerSeq";
          this.mnuControllerSeq.Size = new System.Drawing.Size(139, 22);
          this.mnuControllerSeq.Text = "Sequences...";
          this.mnuControllerSeq.Click += new System.EventHandler(this.mnuControllerSeq_Click);
          // 
          // mnuControllerHolidays
          // 
          this.mnuControllerHolidays.Name = "mnuControllerHolidays";
          this.mnuControllerHolidays.Size = new System.Drawing.Size(139, 22);
          this.mnuControllerHolidays.Text = "Holidays...";
          this.mnuControllerHolidays.Click += new System.EventHandler(this.mnuControllerHolidays_Click);
          // 
          // mnuControllerGraphics
          // 
          this.mnuControllerGraphics.Name = "mnuControllerGraphics";
          this.mnuControllerGraphics.Size = new System.Drawing.Size(139, 22);
          this.mnuControllerGraphics.Text = "Layout...";
          this.mnuControllerGraphics.Click += new System.EventHandler(this.mnuControllerGraphics_Click);
          // 
          // controlToolStripMenuItem
          // 
          this.controlToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnuControlMaximum,
            this.mnuControlMinimum,
            this.mnuControlOff});
          this.controlToolStripMenuItem.Name = "controlToolStripMenuItem";
          this.controlToolStripMenuItem.Size = new System.Drawing.Size(139, 22);
          this.controlToolStripMenuItem.Text = "Control";
          // 
          // mnuControlMaximum
          // 
          this.mnuControlMaximum.Name = "mnuControlMaximum";
          this.mnuControlMaximum.Size = new System.Drawing.Size(128, 22);
          this.mnuControlMaximum.Text = "Maximum";
          this.mnuControlMaximum.Click += new System.EventHandler(this.mnuControlMaximum_Click);
          // 
          // mnuControlMinimum
          // 
          this.mnuControlMinimum.Name = "mnuControlMinimum";
          this.mnuControlMinimum.Size = new System.Drawing.Size(128, 22);
          this.mnuControlMinimum.Text = "Minimum";
          this.mnuControlMinimum.Click += new System.EventHandler(this.mnuControlMinimum_Click);
          // 
          // mnuControlOff
          // 
          this.mnuControlOff.Name = "mnuControlOff";
          this.mnuControlOff.Size = new System.Drawing.Size(128, 22);
          this.mnuControlOff.Text = "Off";
          this.mnuControlOff.Click += new System.EventHandler(this.mnuControlOff_Click);
          // 
          // toolStripSeparator3
          // 
          this.toolStripSeparator3.Name = "toolStripSeparator3";
          this.toolStripSeparator3.Size = new System.Drawing.Size(136, 6);
          // 
          // cmenuControllerConfigure
          // 
          this.cmenuControllerConfigure.Name = "cmenuControllerConfigure";
          this.cmenuControllerConfigure.Size = new System.Drawing.Size(139, 22);
          this.cmenuControllerConfigure.Text = "Configure...";
          this.cmenuControllerConfigure.Click += new System.EventHandler(this.cmenuControllerConfigure_Click);
          // 
          // mnuControllerProperties
          // 
          this.mnuControllerProperties.Name = "mnuControllerProperties";
          this.mnuControllerProperties.Size = new System.Drawing.Size(139, 22);
          this.mnuControllerProperties.Text = "Properties...";
          this.mnuControllerProperties.Click += new System.EventHandler(this.mnuControllerProperties_Click);
          // 
          // mnuControllersExport
          // 
          this.mnuControllersExport.Enabled = false;
          this.mnuControllersExport.Name = "mnuControllersExport";
          this.mnuControllersExport.Size = new System.Drawing.Size(139, 22);
          this.mnuControllersExport.Text = "Export";
          this.mnuControllersExport.Click += new System.EventHandler(this.mnuControllersExport_Click);
          // 
          // mnuControllerUpdate
          // 
          this.mnuControllerUpdate.Enabled = false;
          this.mnuControllerUpdate.Name = "mnuControllerUpdate";
          this.mnuControllerUpdate.Size = new System.Drawing.Size(139, 22);
          this.mnuControllerUpdate.Text = "Update...";
          this.mnuControllerUpdate.Click += new System.EventHandler(this.mnuControllerUpdate_Click);
          // 
          // mnuControllerWebpage
          // 
          this.mnuControllerWebpage.Name = "mnuControllerWebpage";
          this.mnuControllerWebpage.Size = new System.Drawing.Size(139, 22);
          this.mnuControllerWebpage.Text = "Web Page...";
          this.mnuControllerWebpage.Click += new System.EventHandler(this.mnuControllerWebpage_Click);
          // 
          // menuStrip1
          // 
          this.menuStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnuClearHighlights,
            this.mnuFindInput,
            this.helpToolStripMenuItem});
          this.menuStrip1.Location = new System.Drawing.Point(0, 0);
          this.menuStrip1.Name = "menuStrip1";
          this.menuStrip1.Size = new System.Drawing.Size(1209, 24);
          this.menuStrip1.TabIndex = 4;
          this.menuStrip1.Text = "menuStrip1";
          // 
          // mnuClearHighlights
          // 
          this.mnuClearHighlights.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnuFileDataFolder,
            this.toolStripSeparator1,
            this.mnuFileExit});
          this.mnuClearHighlights.Name = "mnuClearHighlights";
          this.mnuClearHighlights.Size = new System.Drawing.Size(37, 20);
          this.mnuClearHighlights.Text = "File";
          // 
          // mnuFileDataFolder
          // 
          this.mnuFileDataFolder.Image = global::Controllers.Properties.Resources.Folder;
          this.mnuFileDataFolder.Name = "mnuFileDataFolder";
          this.mnuFileDataFolder.Size = new System.Drawing.Size(152, 22);
          this.mnuFileDataFolder.Text = "Data folder...";
          this.mnuFileDataFolder.Click += new System.EventHandler(this.mnuFileDataFolder_Click);
          // 
          // toolStripSeparator1
          // 
          this.toolStripSeparator1.Name = "toolStripSeparator1";
          this.toolStripSeparator1.Size = new System.Drawing.Size(149, 6);
          // 
          // mnuFileExit
          // 
          this.mnuFileExit.Name = "mnuFileExit";
          this.mnuFileExit.Size = new System.Drawing.Size(152, 22);
          this.mnuFileExit.Text = "E&xit";
          this.mnuFileExit.Click += new System.EventHandler(this.mnuFileExit_Click);
          // 
          // mnuFindInput
          // 
          this.mnuFindInput.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnuSelectAll,
            this.mnuCustomZone});
          this.mnuFindInput.Name = "mnuFindInput";
          this.mnuFindInput.Size = new System.Drawing.Size(39, 20);
          this.mnuFindInput.Text = "Edit";
          // 
          // mnuSelectAll
          // 
          this.mnuSelectAll.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnuEditSearchGroups,
            this.lineControllerToolMenuItem});
          this.mnuSelectAll.Image = global::Controllers.Properties.Resources.files_search_24;
          this.mnuSelectAll.Name = "mnuSelectAll";
          this.mnuSelectAll.Size = new System.Drawing.Size(152, 22);
          this.mnuSelectAll.Text = "Search...";
          // 
          // mnuEditSearchGroups
          // 
          this.mnuEditSearchGroups.Name = "mnuEditSearchGroups";
          this.mnuEditSearchGroups.Size = new System.Drawing.Size(161, 22);
          this.mnuEditSearchGroups.Text = "DaliGroups...";
          this.mnuEditSearchGroups.Click += new System.EventHandler(this.mnuEditSearchGroups_Click);
          // 
          // lineControllerToolMenuItem
          // 
          this.lineControllerToolMenuItem.Name = "lineControllerToolMenuItem";
          this.lineControllerToolMenuItem.Size = new System.Drawing.Size(161, 22);
          this.lineControllerToolMenuItem.Text = "Line Controller...";
          this.lineControllerToolMenuItem.Click += new System.EventHandler(this.lineControllerToolMenuItem_Click);
          // 
          // mnuCustomZone
          // 
          this.mnuCustomZone.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnuCustomZoneCreate,
            this.mnuCustomZoneDelete});
          this.mnuCustomZone.Name = "mnuCustomZone";
          this.mnuCustomZone.Size = new System.Drawing.Size(152, 22);
          this.mnuCustomZone.Text = "Custom zones";
          // 
          // mnuCustomZoneCreate
          // 
          this.mnuCustomZoneCreate.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right;
          this.mnuCustomZoneCreate.Name = "mnuCustomZoneCreate";
          this.mnuCustomZoneCreate.Size = new System.Drawing.Size(153, 22);
          this.mnuCustomZoneCreate.Text = "Create Custom";
          this.mnuCustomZoneCreate.Click += new System.EventHandler(this.mnuCustomZoneCreate_Click);
          // 
          // mnuCustomZoneDelete
          // 
          this.mnuCustomZoneDelete.Name = "mnuCustomZoneDelete";
          this.mnuCustomZoneDelete.Size = new System.Drawing.Size(153, 22);
          this.mnuCustomZoneDelete.Text = "Delele Custom";
          this.mnuCustomZoneDelete.Click += new System.EventHandler(this.mnuCustomZoneDelete_Click);
          // 
          // helpToolStripMenuItem
          // 
          this.helpToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnuHelpHelp,
            this.toolStripSeparator5,
            this.mnuHelpAbout});
          this.helpToolStripMenuItem.Name = "helpToolStripMenuItem";
          this.helpToolStripMenuItem.Size = new System.Drawing.Size(44, 20);
          this.helpToolStripMenuItem.Text = "Help";
          // 
          // mnuHelpHelp
          // 
          this.mnuHelpHelp.Name = "mnuHelpHelp";
          this.mnuHelpHelp.Size = new System.Drawing.Size(218, 22);
          this.mnuHelpHelp.Text = "Help";
          this.mnuHelpHelp.Click += new System.EventHandler(this.mnuHelpHelp_Click);
          // 
          // toolStripSeparator5
          // 
          this.toolStripSeparator5.Name = "toolStripSeparator5";
          this.toolStripSeparator5.Size = new System.Drawing.Size(215, 6);
          // 
          // mnuHelpAbout
          // 
          this.mnuHelpAbout.Name = "mnuHelpAbout";
          this.mnuHelpAbout.Size = new System.Drawing.Size(218, 22);
          this.mnuHelpAbout.Text = "About DCBMDALIBuildings";
          this.mnuHelpAbout.Click += new System.EventHandler(this.mnuHelpAbout_Click);
          // 
          // tmrPoll
          // 
          this.tmrPoll.Interval = 3000;
          this.tmrPoll.Tick += new System.EventHandler(this.tmrPoll_Tick);
          // 
          // contextSeq
          // 
          this.contextSeq.Name = "contextSeq";
          this.contextSeq.Size = new System.Drawing.Size(61, 4);
          // 
          // menuitemSeq_Sync
          // 
          this.menuitemSeq_Sync.Name = "menuitemSeq_Sync";
          this.menuitemSeq_Sync.Size = new System.Drawing.Size(32, 19);
          // 
          // contextHolidays
          // 
          this.contextHolidays.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnuSysnHolidays});
          this.contextHolidays.Name = "contextHolidays";
          this.contextHolidays.Size = new System.Drawing.Size(68, 26);
          // 
          // mnuSysnHolidays
          // 
          this.mnuSysnHolidays.Name = "mnuSysnHolidays";
          this.mnuSysnHolidays.Size = new System.Drawing.Size(67, 22);
          // 
          // tvwGateways
          // 
          this.tvwGateways.AllowDrop = true;
          this.tvwGateways.Anchor = ((System.Windows.Forms.AnchorStyles) (((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                      | System.Windows.Forms.AnchorStyles.Left)));
          this.tvwGateways.ContextMenuStrip = this.cmenuTree;
          this.tvwGateways.ImageIndex = 6;
          this.tvwGateways.ImageList = this.imageTreeview;
          this.tvwGateways.Location = new System.Drawing.Point(0, 27);
          this.tvwGateways.Name = "tvwGateways";
          this.tvwGateways.SelectedImageIndex = 7;
          this.tvwGateways.Size = new System.Drawing.Size(273, 538);
          this.tvwGateways.TabIndex = 5;
          this.tvwGateways.AfterSelect += new System.Windows.Forms.TreeViewEventHandler(this.tvwGateways_AfterSelect);
          this.tvwGateways.NodeMouseClick += new System.Windows.Forms.TreeNodeMouseClickEventHandler(this.tvwGateways_NodeMouseClick);
          this.tvwGateways.DragDrop += new System.Windows.Forms.DragEventHandler(this.tvwGateways_DragDrop);
          this.tvwGateways.DragEnter += new System.Windows.Forms.DragEventHandler(this.tvwGateways_DragEnter);
          this.tvwGateways.DragOver += new System.Windows.Forms.DragEventHandler(this.tvwGateways_DragOver);
          this.tvwGateways.DoubleClick += new System.EventHandler(this.tvwGateways_DoubleClick);
          this.tvwGateways.MouseUp += new System.Windows.Forms.MouseEventHandler(this.tvwGateways_MouseUp);
          // 
          // cmenuTree
          // 
          this.cmenuTree.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.cmenuTreeProperties,
            this.cmenuTreeGraphics,
            this.importToolStripMenuItem,
            this.exportToolStripMenuItem});
          this.cmenuTree.Name = "cmenuTree";
          this.cmenuTree.Size = new System.Drawing.Size(153, 114);
          // 
          // cmenuTreeProperties
          // 
          this.cmenuTreeProperties.Name = "cmenuTreeProperties";
          this.cmenuTreeProperties.Size = new System.Drawing.Size(127, 22);
          this.cmenuTreeProperties.Text = "Properties";
          this.cmenuTreeProperties.Click += new System.EventHandler(this.cmenuTreeProperties_Click);
          // 
          // cmenuTreeGraphics
          // 
          this.cmenuTreeGraphics.Name = "cmenuTreeGraphics";
          this.cmenuTreeGraphics.Size = new System.Drawing.Size(127, 22);
          this.cmenuTreeGraphics.Text = "Layout...";
          this.cmenuTreeGraphics.Click += new System.EventHandler(this.cmenuTreeGraphics_Click);
          // 
          // importToolStripMenuItem
          // 
          this.importToolStripMenuItem.Name = "importToolStripMenuItem";
          this.importToolStripMenuItem.Size = new System.Drawing.Size(127, 22);
          this.importToolStripMenuItem.Text = "Import";
          this.importToolStripMenuItem.Click += new System.EventHandler(this.importToolStripMenuItem_Click);
          // 
          // exportToolStripMenuItem
          // 
          this.exportToolStripMenuItem.Name = "exportToolStripMenuItem";
          this.exportToolStripMenuItem.Size = new System.Drawing.Size(127, 22);
          this.exportToolStripMenuItem.Text = "Export";
          this.exportToolStripMenuItem.Click += new System.EventHandler(this.exportToolStripMenuItem_Click);
          // 
          // imageTreeview
          // 
          this.imageTreeview.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageTreeview.ImageStream")));
          this.imageTreeview.TransparentColor = System.Drawing.Color.Transparent;
          this.imageTreeview.Images.SetKeyName(0, "layout_add.png");
          this.imageTreeview.Images.SetKeyName(1, "layout_add.png");
          this.imageTreeview.Images.SetKeyName(2, "layout_delete.png");
          this.imageTreeview.Images.SetKeyName(3, "keyboard.png");
          this.imageTreeview.Images.SetKeyName(4, "keyboard_add.png");
          this.imageTreeview.Images.SetKeyName(5, "keyboard_delete.png");
          this.imageTreeview.Images.SetKeyName(6, "building.png");
          this.imageTreeview.Images.SetKeyName(7, "building_add.png");
          this.imageTreeview.Images.SetKeyName(8, "asterisk_yellow.png");
          this.imageTreeview.Images.SetKeyName(9, "asterisk_yellow.png");
          this.imageTreeview.Images.SetKeyName(10, "time.png");
          this.imageTreeview.Images.SetKeyName(11, "time_add.png");
          this.imageTreeview.Images.SetKeyName(12, "calendar.png");
          this.imageTreeview.Images.SetKeyName(13, "calendar_add.png");
          this.imageTreeview.Images.SetKeyName(14, "text_list_numbers.png");
          this.imageTreeview.Images.SetKeyName(15, "text_list_numbers.png");
          this.imageTreeview.Images.SetKeyName(16, "pill.png");
          this.imageTreeview.Images.SetKeyName(17, "pill_add.png");
          this.imageTreeview.Images.SetKeyName(18, "lightbulb.png");
          this.imageTreeview.Images.SetKeyName(19, "lightbulb_add.png");
          this.imageTreeview.Images.SetKeyName(20, "page.png");
          this.imageTreeview.Images.SetKeyName(21, "page_add.png");
          this.imageTreeview.Images.SetKeyName(22, "script.png");
          this.imageTreeview.Images.SetKeyName(23, "script_add.png");
          // 
          // helpProvider1
          // 
          this.helpProvider1.HelpNamespace = "DC_BLD_HELP.chm";
          // 
          // statusStripMain
          // 
          this.statusStripMain.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripStatusMainLabel});
          this.statusStripMain.Location = new System.Drawing.Point(0, 543);
          this.statusStripMain.Name = "statusStripMain";
          this.statusStripMain.Size = new System.Drawing.Size(1209, 22);
          this.statusStripMain.TabIndex = 6;
          this.statusStripMain.Text = "statusStrip1";
          // 
          // toolStripStatusMainLabel
          // 
          this.toolStripStatusMainLabel.Name = "toolStripStatusMainLabel";
          this.toolStripStatusMainLabel.Size = new System.Drawing.Size(0, 17);
          // 
          // bgwECDSeq
          // 
          this.bgwECDSeq.DoWork += new System.ComponentModel.DoWorkEventHandler(this.bgwECDSeq_DoWork);
          this.bgwECDSeq.RunWorkerCompleted += new System.ComponentModel.RunWorkerCompletedEventHandler(this.bgwECDSeq_RunWorkerCompleted);
          // 
          // frmMain
          // 
          this.AllowDrop = true;
          this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
          this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
          this.ClientSize = new System.Drawing.Size(1209, 565);
          this.Controls.Add(this.statusStripMain);
          this.Controls.Add(this.tvwGateways);
          this.Controls.Add(this.menuStrip1);
          this.Controls.Add(this.tabViews);
          this.HelpButton = true;
          this.helpProvider1.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
          this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
          this.MainMenuStrip = this.menuStrip1;
          this.Name = "frmMain";
          this.helpProvider1.SetShowHelp(this, true);
          this.Text = "DALIBuildings";
          this.tabViews.ResumeLayout(false);
          this.Gateways.ResumeLayout(false);
          this.Gateways.PerformLayout();
          this.toolStrip1.ResumeLayout(false);
          this.toolStrip1.PerformLayout();
          this.tabGroups.ResumeLayout(false);
          this.tabGroups.PerformLayout();
          this.tsGroups.ResumeLayout(false);
          this.tsGroups.PerformLayout();
          this.cmenuGroups.ResumeLayout(false);
          this.cmenuControllers.ResumeLayout(false);
          this.menuStrip1.ResumeLayout(false);
          this.menuStrip1.PerformLayout();
          this.contextHolidays.ResumeLayout(false);
          this.cmenuTree.ResumeLayout(false);
          this.statusStripMain.ResumeLayout(false);
          this.statusStripMain.PerformLayout();
          this.ResumeLayout(false);
          this.PerformLayout();

      }
      #endregion
  }
}
