/*
 * Lets an administrator keep two group trees in the local settings database through SqliteHelper2:
 * company database entries in DBList and clock devices in Device, each shown as a tree of groups
 * beside a list view of rows. Tree node text is read as "id:name", and every handler that needs a
 * group splits that text on ':' to get the id. Most writing handlers build a SQL string around
 * that id, run it, and then refill the affected tree or list. CurrentGroupID and the current
 * selections in both trees and lists are the shared state that links a double-click filter to
 * later deletes and edits. Edit dialogs receive either raw ids or a ListViewItem whose slot order
 * matches the list columns. Two radio handlers also write a server-mode flag to an ini file beside
 * the executable and read it back into CommonClass.serverRec.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Reflection;
using System.Windows.Forms;
using System.IO;
using System.Data.SqlClient ; 

using Dal;
using MSlLib;

using SelsaVio;
using MSlLib.MSlLib;

namespace SelsaVio
{
    /// <summary>
    /// Admin window over two trees kept in the local settings database. Company database groups and
    /// entries live in DBList, and clock groups and devices live in Device. Every editing handler
    /// returns early while CommonClass.serverRec.ISKeyAccess is set, but viewing still works.
    /// </summary>
    public class SQLServerConnection : Form
    {
        private MSlLib.MSlLib.DatabaseCreator objDBCreate;

        /// <summary>
        /// Designer-created controls. Despite names such as lv_UsersList, btnEditUser and
        /// btnDeleteUser, the captions and columns set in InitializeComponent show that these work
        /// on database entries: "Add Db", "Delete Db", and DBID as the first column.
        /// </summary>
        private System.Windows.Forms.FlowLayoutPanel flowLayoutPanel1;
        private System.Windows.Forms.Label label22;
        private System.Windows.Forms.Button button3;
        private System.Windows.Forms.Panel panel5;
        private System.Windows.Forms.Button btnDeleteUser;
        private System.Windows.Forms.Button btn_EditUSers;
        private System.Windows.Forms.Button btnEditUser;
        private System.Windows.Forms.RadioButton rbAllUsers;
        private System.Windows.Forms.Button btnUserAddGroup;
        private System.Windows.Forms.Button btnUserAddMain;
        private System.Windows.Forms.TreeView tr_UserGroups;
        private System.Windows.Forms.Label label15;
        private System.Windows.Forms.Label label9;
        private System.Windows.Forms.ListView lv_UsersList;
        private System.Windows.Forms.ColumnHeader columnHeader9;
        private System.Windows.Forms.ColumnHeader columnHeader10;
        private System.Windows.Forms.ColumnHeader columnHeader11;
        private System.Windows.Forms.ColumnHeader columnHeader12;
        private System.Windows.Forms.ColumnHeader columnHeader13;
        private System.Windows.Forms.ColumnHeader columnHeader14;
        private System.Windows.Forms.ColumnHeader columnHeader15;
        private System.Windows.Forms.ColumnHeader columnHeader16;
        private System.Windows.Forms.ColumnHeader columnHeader37;
        private System.Windows.Forms.TabControl tabControl3;
        private System.Windows.Forms.TabPage tabPage4;
        private System.Windows.Forms.Panel panel6;
        private System.Windows.Forms.ListView myDeviceList;
        private System.Windows.Forms.ColumnHeader columnHeader1;
        private System.Windows.Forms.ColumnHeader columnHeader2;
        private System.Windows.Forms.ColumnHeader columnHeader3;
        private System.Windows.Forms.TreeView treeDeviceList;
        private System.Windows.Forms.Button btnEdiGroup;
        private System.Windows.Forms.Button btn_NewDevice;
        private System.Windows.Forms.RadioButton rbUsbDevices;
        private System.Windows.Forms.RadioButton rbAlldevices;
        private System.Windows.Forms.Button btnDeleteClock;
        private System.Windows.Forms.Button btnAddSubGroup;
        private System.Windows.Forms.Button btnAddGroupName;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.Label label5;
        private System.Windows.Forms.ColumnHeader columnHeader17;
        private System.Windows.Forms.ColumnHeader colPArentID;
        private System.Windows.Forms.Button btnCreateDBTables;

        /// <summary>
        /// Separates the id from the name in tree node text.
        /// </summary>
        private char[] idNameDelim = new char[] { ':' };
        private char[] delimcomma = new char[] { ',' };
        private char[] delim14 = new char[] { '|' };

        /// <summary>
        /// This is the device group whose clocks are listed. Tree double-click and database
        /// double-click set it, and "All Devices" resets it to 0. Delete uses it to reload the same
        /// filtered view.
        /// </summary>
        int CurrentGroupID = 0;
        int curent = 0;
        string ConnStr = "";
        bool IsDBCreated = false;

        private System.ComponentModel.IContainer components = null;
        
        public SQLServerConnection()
        {
            // Called before the controls are built and the trees are filled, so the settings
            // database is checked before any query runs against it.
            Dal.SqliteHelper2.checkServerDBExist();
            // Must run before RefreshGroupList, which fills tr_UserGroups and treeDeviceList, and
            // those controls are created here.
            InitializeComponent();
            Dal.CommonClass.SetFormThems(this);
            // The ini path is built from the folder of the entry assembly, so it does not depend
            // on the current working directory.
            string sPath = Path.GetDirectoryName(Assembly.GetEntryAssembly().Location);
            sPath = sPath + "\\PushGrndingDB.ini";

            MSlLib.MSlLib.Ini.IniFile myini = new MSlLib.MSlLib.Ini.IniFile(sPath );

            // Only the two trees are filled here. Both list views start empty and are filled by
            // the double-click and All handlers.
            RefreshGroupList("");
        }
        private void RefreshGroupList(string listName)
        {
            // An empty name reloads both trees, and a control name reloads only that tree. Only
            // rows flagged as groups (-1) are used as tree nodes.
            if (listName == "")
            {
                // The Device call below has the same shape, with Is_Group, Parent_ID, ID and
                // GroupName in place of ISGroup, group_Id, DBID and Company.
                Dal.SqliteHelper2.FillTreeView("", ref tr_UserGroups, "ISGroup=-1", "DBID,Company ", "DBList", "group_Id", 0, "DBID", "Company", "Company", false, true);
                Dal.SqliteHelper2.FillTreeView("", ref treeDeviceList, "Is_Group=-1", "ID,GroupName", "Device ", "Parent_ID", 0, "ID", "GroupName", "GroupName", false, true);
           
            }
            else if (listName == "tr_UserGroups")
            {
                Dal.SqliteHelper2.FillTreeView("", ref tr_UserGroups, "ISGroup=-1", "DBID,Company ", "DBList", "group_Id", 0, "DBID", "Company", "Company", false, true);
            }
            else if (listName == "treeDeviceList")
            {
                // Any name other than these two matches no branch, so a misspelt name reloads
                // nothing.
                Dal.SqliteHelper2.FillTreeView("", ref treeDeviceList, "Is_Group=-1", "ID,GroupName", "Device ", "Parent_ID", 0, "ID", "GroupName", "GroupName", false, true);
            }

        }

        /// <summary>
        /// Adds a top-level DBList group. The new row id is fetched before the insert so that the
        /// statement can carry it.
        /// </summary>
        private void btnUserAddMain_Click(object sender, EventArgs e)
        {
            if (CommonClass.serverRec.ISKeyAccess) return;

            string n = Prompt.ShowDialog("Enter Main Group Name", "Group1");
            // An empty answer from the prompt means cancel, and nothing is written.
            if (n != "")
            {
                // GetNextID supplies the next DBID, turned into text for concatenation. The IIf
                // below has the literal true as its condition, so IsStandAloneMode is written as
                // -1. ISActive is -1, ISAccess is 0, and the SQL connection fields and DBName are
                // empty strings.
                string N0 = CommonClass. T11.AsstringF(Dal.SqliteHelper2.GetNextID ("","DBList","DBID",""));
                string N00 = "0";

                // A main group is stored with group_Id 0 and ISGroup -1. The -1 flag is what the
                // tree filter in RefreshGroupList selects, and 0 puts the group at the top level.
                string cd = "Insert Into [DBList]([DBID] , [group_Id] , [ISActive] , [IsStandAloneMode] , [ISWindowsAuthentication] , [Remark] , [SQL_DBNAme] , [SQL_Password] , [SQL_ServerName] , [SQL_UserID] ,  [Company] , [ISAccess],[DBName],[ISGroup]) "
                + " Values ( " + N0 + ",  " + N00
                + ", -1,  " + Dal.CommonClass.T11.IIf(true ,"-1","0"  ) + ", 0,  ''"
                + ",  '',  '',  '',  '',  "
                + Dal.CommonClass.T11.QuotedStr(n) + ", 0, " + Dal.CommonClass.T11.QuotedStr("") + ", -1);";
                Dal.SqliteHelper2.Excute_SQL("", cd);
                // Only the database tree is reloaded, and the device tree and both lists keep what
                // they show.
                RefreshGroupList("tr_UserGroups");
            }


        }

        /// <summary>
        /// Adds a DBList group under the group selected in tr_UserGroups. It writes the same column
        /// values as a main group except group_Id.
        /// </summary>
        private void btnUserAddGroup_Click(object sender, EventArgs e)
        {
            if (CommonClass.serverRec.ISKeyAccess) return;

            string n = Prompt.ShowDialog("Enter Main Group Name", "Group1");
            if (n != "")
            {
                string N0 = CommonClass.T11.AsstringF(Dal.SqliteHelper2.GetNextID ("", "DBList", "DBID", ""));
               string P0 = "0";

               TreeNode tn = tr_UserGroups.SelectedNode;
               // With no node selected, the parent stays 0 and the new group becomes a top-level
               // group.
               if (tn != null) P0 = CommonClass.T11.AsIntegerF(tn.Text.Split(idNameDelim)[0]).ToString();

                // With node "12:Head Office" selected, P0 is "12" and the statement writes
                // group_Id 12. With no selection it writes 0, the same as a main group.
                string cd = "Insert Into [DBList]([DBID] , [group_Id] , [ISActive] , [IsStandAloneMode] , [ISWindowsAuthentication] , [Remark] , [SQL_DBNAme] , [SQL_Password] , [SQL_ServerName] , [SQL_UserID] ,  [Company] , [ISAccess],[DBName],[ISGroup]) "
                + " Values ( " + N0 + ",  " + P0
                + ", -1,  " + Dal.CommonClass.T11.IIf(true, "-1", "0") + ", 0,  ''"
                + ",  '',  '',  '',  '',  "
                + Dal.CommonClass.T11.QuotedStr(n) + ", 0, " + Dal.CommonClass.T11.QuotedStr("") + ", -1);";
                Dal.SqliteHelper2.Excute_SQL("", cd);
                RefreshGroupList("tr_UserGroups");
            }
        }

        /// <summary>
        /// Renames the selected DBList group by its DBID, writing the new name into the column
        /// returned by BiStr("Company", "Company").
        /// </summary>
        private void btn_EditUSers_Click(object sender, EventArgs e)
        {
            if (CommonClass.serverRec.ISKeyAccess) return;


            string N0 = "0";
            TreeNode tn = tr_UserGroups.SelectedNode;
            // Tree node text is read as "id:name". The part before the first ':' is the id and the
            // part after it is the name, so "12:Head Office" gives id 12. Only the text between
            // the first and second colon is offered as the old name.
            if (tn != null) N0 = tn.Text.Split(idNameDelim)[0];
            // Ids of 0 or below, including text that does not parse, are treated as "nothing
            // selected", and no rename takes place.
            if (CommonClass.T11.AsIntegerF(N0) > 0)
            {
                // The old name is shown as the default. An empty answer cancels.
                string n = Prompt.ShowDialog("Enter New Group Name", tn.Text.Split(idNameDelim)[1]);
                if (n != "")
                {
                    // Besides the new name, the statement writes IsStandAloneMode as -1 because
                    // the IIf condition is the literal true. No other columns change.
                    string cd = "Update [DBList] set  [IsStandAloneMode] =" + Dal.CommonClass.T11.IIf(true, "-1", "0") + ", " + CommonClass.T11.BiStr("Company", "Company") + "=" + CommonClass.T11.QuotedStr(n) + " where  DBID=" + CommonClass.T11.AsIntegerF(N0).ToString();
                    Dal.SqliteHelper2.Excute_SQL("", cd);
                    RefreshGroupList("tr_UserGroups");
                }
            }


        }

        /// <summary>
        /// Deletes a database entry picked in lv_UsersList, using the DBID shown in its first
        /// column.
        /// </summary>
        private void btnDeleteUser_Click(object sender, EventArgs e)
        {
            if (CommonClass.serverRec.ISKeyAccess) return;

            if (lv_UsersList.SelectedItems.Count > 0)
            {
                ListViewItem item = lv_UsersList.SelectedItems[0];
                if (item != null)
                {

                    // Only the first selected row is deleted. The list is reloaded only when a
                    // tree group is selected, so without one the deleted row stays visible.
                    Dal.SqliteHelper2.Excute_SQL("", "delete From  DBList where DBID=" + CommonClass.T11.AsIntegerF(item.SubItems[0].Text).ToString());
                    string P0 = "0";
                    TreeNode tn = tr_UserGroups.SelectedNode;
                    if (tn != null)
                    {
                        P0 = CommonClass.T11.AsIntegerF(tn.Text.Split(idNameDelim)[0]).ToString();
                        // The reload uses the group currently selected in the tree, which need not
                        // be the group whose rows were on screen. For example, if All DSBs listed
                        // group 0 while node 5 was selected, the list switches to group 5.
                        Refreshtr_UserGroups(" where (group_Id=" + P0 + ")");
                    }

                }
            }

        }

        private void rbAllUsers_Click(object sender, EventArgs e)
        {
            string P0 = "0";
            // Group 0 lists the database entries whose group_Id is 0, which are the entries
            // attached at the top level.
            Refreshtr_UserGroups(" where (group_Id=" + P0 + ")");
        }

        /// <summary>
        /// Opens User_Edit for a new database entry under the group selected in tr_UserGroups. The
        /// list is not reloaded after the dialog closes.
        /// </summary>
        private void btnEditUser_Click(object sender, EventArgs e)
        {
            if (CommonClass.serverRec.ISKeyAccess) return;


            string[] rows = new string[9];
            string P0 = "0";
            TreeNode tn = tr_UserGroups.SelectedNode;
            if (tn != null)
            {
                // The raw text before ':' is passed as the parent without being parsed as an
                // integer.
                P0 = tn.Text.Split(idNameDelim)[0];

                string N0 = "0";
                rows[0] = string.Format("{0, 3:##0} ", N0);
                rows[1] = string.Format("{0, 10}", "");
                rows[2] = "";
                rows[3] = string.Format("{0, 5}", 2000);
                rows[4] = string.Format("{0, 16}", "");
                rows[5] = string.Format("{0}", 0);
                rows[6] = string.Format("{0}", 1);
                rows[7] = string.Format("{0}", 1);
                rows[8] = P0;
                // The dialog gets id "0" and the selected node's id as its parent, and it opens
                // modally over this window.
                AccessControls.User_Edit Myform = new AccessControls.User_Edit(N0, P0);
                Myform.ShowDialog(this);
            }
            else
            {
                // Only SelectedNode is checked, so a node selected by a single click also passes.
                // This message appears only when the tree has no selection.
                MessageBox.Show("Please double click in main group to be selected or add new group");
            }


        }

        /// <summary>
        /// Fills lv_UsersList from the DBList rows that match cri. The list is cleared first, so an
        /// empty result leaves it blank rather than showing the previous group.
        /// </summary>
        private void Refreshtr_UserGroups(string cri)
        {
            char[] sep = { '\n' };
            lv_UsersList.Items.Clear();
            // cri is appended as is, so it must be empty or begin with " where".
            DataTable dt = SqliteHelper2.OpenRecordSet ("", "Select * From DBList " + cri);

            if (dt.Rows.Count > 0)
            {
                foreach (DataRow dr in dt.Rows)
                {
                    // The order of this array must match the lv_UsersList columns. Other handlers
                    // read SubItems[0] as DBID, [2] as DBName and [8] as group_Id.
                    string[] row = new string[9];
                    row[0] = CommonClass.T11.AsstringF(dr["DBID"]);
                    row[1] = CommonClass.T11.AsstringF(dr[CommonClass.T11.BiStr("Company", "Company")]);
                    row[2] = CommonClass.T11.AsstringF(dr["DBName"]);
                    row[3] = CommonClass.T11.AsstringF(dr["Access_DBPath"]);
                    row[4] = CommonClass.T11.AsstringF(dr["SQL_ServerName"]);
                    row[5] = CommonClass.T11.AsstringF(dr["SQL_DBNAme"]);
                    row[6] = CommonClass.T11.AsstringF(dr["IsStandAloneMode"]);
                    row[7] = CommonClass.T11.AsstringF(dr["ISActive"]);
                    row[8] = CommonClass.T11.AsstringF(dr["group_Id"]);
                    // The string-array constructor makes row[0] both the item text and
                    // SubItems[0], so SubItems[n] holds row[n] for every slot.
                    ListViewItem item = new ListViewItem(row);
                        lv_UsersList.Items.Add(item);

                    // DoEvents keeps the window painting during a long load. Other handlers can
                    // run while the list is only partly filled.
                    Application.DoEvents();
                }


            }
        }

        /// <summary>
        /// Adds a top-level device group to the Device table, which treeDeviceList shows after the
        /// reload.
        /// </summary>
        private void btnAddGroupName_Click(object sender, EventArgs e)
        {
            if (CommonClass.serverRec.ISKeyAccess) return;

            string n = Prompt.ShowDialog("Enter Main Group Name", "Group1");
            if (n != "")
            {
                string N0 = CommonClass.T11.AsstringF(Dal.SqliteHelper2.GetNextID("", "Device", "ID", ""));
                string P0 = "0", Sn = "" ; string DevId = "0";

                // Main device groups always get Parent_ID 0 and Is_Group -1, which is how the
                // device tree finds them.
                string cd = "Insert Into [Device](  [ID] ,[DBID], [GroupName] , [Is_Active] , [Is_Group] , [Parent_ID]) " + 
                    " Values (" + N0 + " , 0, " + Dal.CommonClass.T11.QuotedStr(n) + " ,-1,-1," + P0 + ")";
                Dal.SqliteHelper2.Excute_SQL("", cd);
                RefreshGroupList("treeDeviceList");
            }
        }

        private void btnAddSubGroup_Click(object sender, EventArgs e)
        {
            if (CommonClass.serverRec.ISKeyAccess) return;

            string n = Prompt.ShowDialog("Enter Group Name", "Group1");
            if (n != "")
            {
                string N0 = CommonClass.T11.AsstringF(Dal.SqliteHelper2.GetNextID("", "Device", "ID", ""));
                string P0 = "0", Sn = ""; string DevId = "0";

                TreeNode tn = treeDeviceList.SelectedNode;
                // The new group hangs under the selected device group, or at the top level when
                // nothing is selected.
                if (tn != null) P0 = CommonClass.T11.AsIntegerF(tn.Text.Split(idNameDelim)[0]).ToString();

                 // Groups are stored with DBID 0, Is_Active -1 and Is_Group -1. Only Parent_ID
                 // differs between a main group and a sub group, so a selected node "4:Warehouse"
                 // gives Parent_ID 4.
                 string cd = "Insert Into [Device](  [ID] ,[DBID], [GroupName] , [Is_Active] , [Is_Group] , [Parent_ID]) " + 
                    " Values (" + N0 + " , 0, " + Dal.CommonClass.T11.QuotedStr(n) + " ,-1,-1," + P0 + ")";
                Dal.SqliteHelper2.Excute_SQL("", cd);
                RefreshGroupList("treeDeviceList");
            }

        }

        /// <summary>
        /// Renames a device group by its ID, under the same selection rules as the database-tree
        /// rename.
        /// </summary>
        private void btnEdiGroup_Click(object sender, EventArgs e)
        {
            if (CommonClass.serverRec.ISKeyAccess) return;

            string N0 = "0";
            TreeNode tn = treeDeviceList.SelectedNode;
            if (tn != null) N0 = tn.Text.Split(idNameDelim)[0];
            // Same rule as the database tree: an id must be above 0 before the group name can be
            // changed.
            if (CommonClass.T11.AsIntegerF(N0) > 0)
            {
                string n = Prompt.ShowDialog("Enter New Group Name", tn.Text.Split(idNameDelim)[1]);
                if (n != "")
                {
                    // Only GroupName changes here, unlike the database-tree rename, which also
                    // writes IsStandAloneMode.
                    string cd = "Update [Device] set  [GroupName]=" + CommonClass.T11.QuotedStr(n) + " where  [Id]=" + CommonClass.T11.AsIntegerF(N0).ToString();
                    Dal.SqliteHelper2.Excute_SQL("", cd);
                    RefreshGroupList("treeDeviceList");
                }
            }

        }

        /// <summary>
        /// Opens Device_Edit for a new clock under the device group selected in treeDeviceList. It
        /// carries along the database row selected above, if there is one.
        /// </summary>
        private void btn_NewDevice_Click(object sender, EventArgs e)
        {
            if (CommonClass.serverRec.ISKeyAccess) return;

            string[] rows = new string[5];
            string P0 = "0";
            TreeNode tn = treeDeviceList.SelectedNode;
            if (tn != null)
            {
                // The raw text before ':' is used as the parent without integer parsing, so
                // "4:Warehouse" gives "4".
                P0 = tn.Text.Split(idNameDelim)[0];

                string N0 = "0", N01 = "0";
                // The DBID is taken only when exactly one database row is selected. Otherwise it
                // stays "0".
                if (lv_UsersList.SelectedItems.Count == 1)
                {
                    ListView.SelectedListViewItemCollection items = lv_UsersList.SelectedItems;
                    ListViewItem item = items[0];
                    N01 =  item.SubItems[0].Text;
                }

                // A string argument ignores the "##0" part of the format, so only the width of 3
                // and the trailing space apply. For example, "0" becomes "  0 " and a selected
                // DBID "12" becomes " 12 ".
                rows[0] = string.Format("{0, 3:##0} ", N0);
                rows[1] = string.Format("{0, 3:##0} ", N01);
                rows[2] = "";
                // The width of 5 right-aligns the number, so 2000 becomes " 2000".
                rows[3] = string.Format("{0, 5}", 2000);
                rows[4] = P0;
                // This item is built in the same slot layout as rows from RefreshmyDeviceList, so
                // Device_Edit reads a new device the way it reads a listed one. Slot 0 is ID "0",
                // slot 1 is the selected database's DBID, and slot 4 is the parent group.
                ListViewItem ltm = new ListViewItem(rows);
                if (ltm != null)
                {
                    AccessControls.Device_Edit Myform = new AccessControls.Device_Edit(ltm);
                    // Show returns at once, so no code here waits for the dialog to close. The
                    // device list is not reloaded afterwards.
                    Myform.Show();
                }
            }
            else
            {
                MessageBox.Show("Please double click in main group to be selected or add new group");
            }

        }

        /// <summary>
        /// Deletes a clock from the Device table and then reloads the list filtered by
        /// CurrentGroupID.
        /// </summary>
        private void btnDeleteClock_Click(object sender, EventArgs e)
        {
            if (CommonClass.serverRec.ISKeyAccess) return;

            if (myDeviceList.SelectedItems.Count > 0)
            {
                ListViewItem item = myDeviceList.SelectedItems[0];
                if (item != null)
                {

                    // Only the first selected clock is removed, by its ID in SubItems[0].
                    Dal.SqliteHelper2.Excute_SQL("", "delete From  Device where [ID]=" + CommonClass.T11.AsIntegerF(item.SubItems[0].Text).ToString());

                    // The reload filters on Parent_ID only. After All Devices, CurrentGroupID is
                    // 0, so the list shows rows with Parent_ID 0 rather than every row. After a
                    // database double-click, the DBID filter is dropped.
                    RefreshmyDeviceList(" where(Parent_ID=" + CurrentGroupID.ToString()  +")");

                }
            }
 
        }

        private void rbAlldevices_Click(object sender, EventArgs e)
        {
            string P0 = "0";
            CurrentGroupID = Dal.CommonClass.T11.AsIntegerF(P0);
            // An empty filter lists every Device row, groups included.
            RefreshmyDeviceList("");
        }
        /// <summary>
        /// Fills myDeviceList from the Device rows matching cri. cri is appended to the SELECT as
        /// it is, so it must be empty or start with a where clause. The list is cleared before the
        /// query runs.
        /// </summary>
        private void RefreshmyDeviceList(string cri)
        {
            char[] sep = { '\n' };
            myDeviceList.Items.Clear();
            DataTable dt = SqliteHelper2.OpenRecordSet ("", "Select * From [Device] "+ cri);

            if (dt.Rows.Count > 0)
            {
                foreach (DataRow dr in dt.Rows)
                {
                    // Slots match the myDeviceList columns: ID, DBID, DevName, DevSN, Parent_ID.
                    // Delete reads SubItems[0] as the device ID.
                    string[] row = new string[5];
                    row[0] = CommonClass.T11.AsstringF(dr["ID"]);
                    row[1] = CommonClass.T11.AsstringF(dr["DBID"]);
                    row[2] = CommonClass.T11.AsstringF(dr["DevName"]);
                    row[3] = CommonClass.T11.AsstringF(dr["DevSN"]);
                    row[4] = CommonClass.T11.AsstringF(dr["Parent_ID"]);

                    ListViewItem item = new ListViewItem(row);

                    myDeviceList.Items.Add(item);

                    // DoEvents lets the window repaint while rows are added, so other handlers can
                    // run against a partly filled list.
                    Application.DoEvents();
                }

            }
        }

        /// <summary>
        /// Lists the clocks whose Parent_ID is the selected device group, and stores that group in
        /// CurrentGroupID for later deletes.
        /// </summary>
        private void treeDeviceList_DoubleClick(object sender, EventArgs e)
        {
            string P0 = "0";
            TreeNode tn = treeDeviceList.SelectedNode;
            if (tn != null)
            {
                P0 = tn.Text.Split(idNameDelim)[0];
                // Stored so a later delete reloads this same group.
                CurrentGroupID = Dal.CommonClass.T11.AsIntegerF(P0);
                // Node "4:Warehouse" gives the filter " where (Parent_ID=4)".
                RefreshmyDeviceList(" where (Parent_ID=" + CurrentGroupID.ToString() + ")");
            }


        }

        /// <summary>
        /// Opens Device_Edit modally for the one selected clock. It passes the row itself, whose
        /// slots RefreshmyDeviceList built in the order ID, DBID, DevName, DevSN, Parent_ID. The
        /// list is not reloaded afterwards.
        /// </summary>
        private void myDeviceList_MouseDoubleClick(object sender, MouseEventArgs e)
        {
            if (CommonClass.serverRec.ISKeyAccess) return;

            if (myDeviceList.SelectedItems.Count == 1)
            {
                ListView.SelectedListViewItemCollection items = myDeviceList.SelectedItems;
                ListViewItem item = items[0];
                string val = item.Text;
                if (item != null)
                {
                    AccessControls.Device_Edit Myform = new AccessControls.Device_Edit (item);
                    Myform.ShowDialog(this);

                }

            }

        }

        /// <summary>
        /// Double-clicking a database row filters the clocks by that database and the device group
        /// selected below. Then, unless key access is set, it opens User_Edit for the row.
        /// </summary>
        private void lv_UsersList_MouseDoubleClick(object sender, MouseEventArgs e)
        {
            if (lv_UsersList.SelectedItems.Count == 1)
            {
                ListView.SelectedListViewItemCollection items = lv_UsersList.SelectedItems;
                ListViewItem item = items[0];


                if (item != null)
                {

                    string N0 = "0";
                    TreeNode tn = treeDeviceList.SelectedNode;
                    if (tn != null)
                    {
                        N0 = tn.Text.Split(idNameDelim)[0];

                        CurrentGroupID = Dal.CommonClass.T11.AsIntegerF(N0);
                        // The device list is filtered by both the device group selected in the
                        // lower tree and the DBID of the clicked database row. If no device group
                        // is selected, neither the list nor the serial check runs.
                        RefreshmyDeviceList(" where (Parent_ID=" + CurrentGroupID.ToString() + ")and (DBID=" + Dal.CommonClass.T11.AsIntegerF(item.SubItems[0].Text).ToString() + ")");


                        // Called with the clicked row's DBName and DBID.
                        Dal.SqliteHelper2.checkclockSerials (item.SubItems[2].Text  ,item.SubItems[0].Text);



                    }



                    string val = item.Text;


                    // The key-access check comes after the refresh and serial check on purpose.
                    // Those still run, and only the edit dialog is blocked.
                    if (CommonClass.serverRec.ISKeyAccess)
                    {
                        return;
                    }
                    // Unlike Add Db, which passes id "0", this passes the row's own DBID from slot
                    // 0 and its group_Id from slot 8.
                    AccessControls.User_Edit Myform = new AccessControls.User_Edit(item.SubItems[0].Text, item.SubItems[8].Text);
                    Myform.ShowDialog(this);

                }

            }
        }

        /// <summary>
        /// Lists the DBList entries of the selected group. The id is parsed and turned back into
        /// text, so "12:Head Office" yields the filter " where (group_Id=12)".
        /// </summary>
        private void tr_UserGroups_MouseDoubleClick(object sender, MouseEventArgs e)
        {
            string P0 = "0";


            TreeNode tn = tr_UserGroups.SelectedNode;
            if (tn != null)
            {
                P0 = CommonClass.T11.AsIntegerF(tn.Text.Split(idNameDelim)[0]).ToString();

                    Refreshtr_UserGroups(" where (group_Id=" + P0 + ")");


            }   

        }

        /// <summary>
        /// Closes this form. button3 carries the Close caption.
        /// </summary>
        private void button3_Click(object sender, EventArgs e)
        {
            Close();
        }

        /// <summary>
        /// Writes "0" to IsStanaloneServer in PushGrndingDBserverList.ini beside the executable
        /// when this button becomes checked, and "1" when it is unchecked. It then reads the key
        /// back with a default of "0", so serverRec.IsStanaloneServer is true exactly when the
        /// stored text is "0".
        /// </summary>
        private void rdbIsStanaloneServer_CheckedChanged(object sender, EventArgs e)
        {
            Dal.IniFileHelper.WriteValue("Server", "IsStanaloneServer", Dal.CommonClass.T11.IIf(((RadioButton)sender).Checked, "0", "1"), System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetEntryAssembly().Location) + "\\PushGrndingDBserverList.ini");
            Dal.CommonClass.serverRec.IsStanaloneServer = Dal.IniFileHelper.ReadValue("Server", "IsStanaloneServer", System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetEntryAssembly().Location) + "\\PushGrndingDBserverList.ini", "0") == "0";

        }

        /// <summary>
        /// Mirror of the handler above. Checked writes "1", which makes IsStanaloneServer false,
        /// and unchecked writes "0", which makes it true. Reading the key back after writing means
        /// the flag follows what the file holds.
        /// </summary>
        private void rbdIsMultidbserver_CheckedChanged(object sender, EventArgs e)
        {
            Dal.IniFileHelper.WriteValue("Server", "IsStanaloneServer", Dal.CommonClass.T11.IIf(((RadioButton)sender).Checked, "1", "0"), System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetEntryAssembly().Location) + "\\PushGrndingDBserverList.ini");
            Dal.CommonClass.serverRec.IsStanaloneServer = Dal.IniFileHelper.ReadValue("Server", "IsStanaloneServer", System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetEntryAssembly().Location) + "\\PushGrndingDBserverList.ini", "0") == "0";

        }

        private void btnCreateDBTables_Click(object sender, EventArgs e)
        {
            // Acts only when exactly one database row is selected, and passes that row's DBName.
            if (lv_UsersList.SelectedItems.Count == 1)
            {
                ListView.SelectedListViewItemCollection items = lv_UsersList.SelectedItems;
                ListViewItem item = items[0];

                Dal.SqliteHelper2.createserverDBOnlyADMSTables (item.SubItems[2].Text);
            }
        }

        /// <summary>
        /// Frees the designer components before the base form releases its handle.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Builds and positions the controls and wires every button, both list views and both trees
        /// to the handlers above. rbUsbDevices is hidden and has no handler. The column order of
        /// lv_UsersList and myDeviceList set here is the slot order that Refreshtr_UserGroups and
        /// RefreshmyDeviceList write.
        /// </summary>
        private void InitializeComponent()
        {
            this.flowLayoutPanel1 = new System.Windows.Forms.FlowLayoutPanel();
            this.label22 = new System.Windows.Forms.Label();
            this.button3 = new System.Windows.Forms.Button();
            this.panel5 = new System.Windows.Forms.Panel();
            this.btnDeleteUser = new System.Windows.Forms.Button();
            this.btn_EditUSers = new System.Windows.Forms.Button();
            this.btnEditUser = new System.Windows.Forms.Button();
            this.rbAllUsers = new System.Windows.Forms.RadioButton();
            this.btnUserAddGroup = new System.Windows.Forms.Button();
            this.btnUserAddMain = new System.Windows.Forms.Button();
            this.tr_UserGroups = new System.Windows.Forms.TreeView();
            this.label15 = new System.Windows.Forms.Label();
            this.label9 = new System.Windows.Forms.Label();
            this.lv_UsersList = new System.Windows.Forms.ListView();
            this.columnHeader9 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader10 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader11 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader12 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader13 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader14 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader15 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader16 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader37 = new System.Windows.Forms.ColumnHeader();
            this.tabControl3 = new System.Windows.Forms.TabControl();
            this.tabPage4 = new System.Windows.Forms.TabPage();
            this.panel6 = new System.Windows.Forms.Panel();
            this.myDeviceList = new System.Windows.Forms.ListView();
            this.columnHeader1 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader2 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader3 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader17 = new System.Windows.Forms.ColumnHeader();
            this.colPArentID = new System.Windows.Forms.ColumnHeader();
            this.treeDeviceList = new System.Windows.Forms.TreeView();
            this.btnEdiGroup = new System.Windows.Forms.Button();
            this.btn_NewDevice = new System.Windows.Forms.Button();
            this.rbUsbDevices = new System.Windows.Forms.RadioButton();
            this.rbAlldevices = new System.Windows.Forms.RadioButton();
            this.btnDeleteClock = new System.Windows.Forms.Button();
            this.btnAddSubGroup = new System.Windows.Forms.Button();
            this.btnAddGroupName = new System.Windows.Forms.Button();
            this.label4 = new System.Windows.Forms.Label();
            this.label5 = new System.Windows.Forms.Label();
            this.btnCreateDBTables = new System.Windows.Forms.Button();
            this.flowLayoutPanel1.SuspendLayout();
            this.panel5.SuspendLayout();
            this.tabControl3.SuspendLayout();
            this.tabPage4.SuspendLayout();
            this.panel6.SuspendLayout();
            this.SuspendLayout();
            // 
            // flowLayoutPanel1
            // 
            this.flowLayoutPanel1.Controls.Add(this.label22);
            this.flowLayoutPanel1.Controls.Add(this.button3);
            this.flowLayoutPanel1.Location = new System.Drawing.Point(32, 12);
            this.flowLayoutPanel1.Name = "flowLayoutPanel1";
            this.flowLayoutPanel1.Size = new System.Drawing.Size(785, 43);
            this.flowLayoutPanel1.TabIndex = 38;
            // 
            // label22
            // 
            this.label22.AutoSize = true;
            this.label22.Font = new System.Drawing.Font("Tahoma", 10F, System.Drawing.FontStyle.Bold);
            this.label22.Location = new System.Drawing.Point(3, 0);
            this.label22.Name = "label22";
            this.label22.Size = new System.Drawing.Size(210, 17);
            this.label22.TabIndex = 39;
            this.label22.Text = " Database Connection Wizard";
            // 
            // button3
            // 
            this.button3.BackColor = System.Drawing.Color.Transparent;
            this.button3.FlatAppearance.BorderColor = System.Drawing.Color.White;
            this.button3.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.button3.ImageIndex = 0;
            this.button3.Location = new System.Drawing.Point(219, 3);
            this.button3.Name = "button3";
            this.button3.Size = new System.Drawing.Size(54, 33);
            this.button3.TabIndex = 45;
            this.button3.Text = "Close";
            this.button3.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.button3.UseVisualStyleBackColor = true;
            this.button3.Click += new System.EventHandler(this.button3_Click);
            // 
            // panel5
            // 
            this.panel5.Controls.Add(this.btnCreateDBTables);
            this.panel5.Controls.Add(this.btnDeleteUser);
            this.panel5.Controls.Add(this.btn_EditUSers);
            this.panel5.Controls.Add(this.btnEditUser);
            this.panel5.Controls.Add(this.rbAllUsers);
            this.panel5.Controls.Add(this.btnUserAddGroup);
            this.panel5.Controls.Add(this.btnUserAddMain);
            this.panel5.Controls.Add(this.tr_UserGroups);
            this.panel5.Controls.Add(this.label15);
            this.panel5.Controls.Add(this.label9);
            this.panel5.Controls.Add(this.lv_UsersList);
            this.panel5.Location = new System.Drawing.Point(32, 61);
            this.panel5.Name = "panel5";
            this.panel5.Size = new System.Drawing.Size(783, 185);
            this.panel5.TabIndex = 50;
            // 
            // btnDeleteUser
            // 
            this.btnDeleteUser.Location = new System.Drawing.Point(459, 34);
            this.btnDeleteUser.Name = "btnDeleteUser";
            this.btnDeleteUser.Size = new System.Drawing.Size(78, 25);
            this.btnDeleteUser.TabIndex = 75;
            this.btnDeleteUser.Text = "Delete Db";
            this.btnDeleteUser.UseVisualStyleBackColor = true;
            this.btnDeleteUser.Click += new System.EventHandler(this.btnDeleteUser_Click);
            // 
            // btn_EditUSers
            // 
            this.btn_EditUSers.Location = new System.Drawing.Point(173, 31);
            this.btn_EditUSers.Name = "btn_EditUSers";
            this.btn_EditUSers.Size = new System.Drawing.Size(51, 25);
            this.btn_EditUSers.TabIndex = 74;
            this.btn_EditUSers.Text = "Edit";
            this.btn_EditUSers.UseVisualStyleBackColor = true;
            this.btn_EditUSers.Click += new System.EventHandler(this.btn_EditUSers_Click);
            // 
            // btnEditUser
            // 
            this.btnEditUser.Location = new System.Drawing.Point(347, 34);
            this.btnEditUser.Name = "btnEditUser";
            this.btnEditUser.Size = new System.Drawing.Size(75, 25);
            this.btnEditUser.TabIndex = 73;
            this.btnEditUser.Text = "Add Db";
            this.btnEditUser.UseVisualStyleBackColor = true;
            this.btnEditUser.Click += new System.EventHandler(this.btnEditUser_Click);
            // 
            // rbAllUsers
            // 
            this.rbAllUsers.AutoSize = true;
            this.rbAllUsers.Checked = true;
            this.rbAllUsers.Location = new System.Drawing.Point(262, 38);
            this.rbAllUsers.Name = "rbAllUsers";
            this.rbAllUsers.Size = new System.Drawing.Size(63, 17);
            this.rbAllUsers.TabIndex = 72;
            this.rbAllUsers.TabStop = true;
            this.rbAllUsers.Text = "All DSBs";
            this.rbAllUsers.UseVisualStyleBackColor = true;
            this.rbAllUsers.Click += new System.EventHandler(this.rbAllUsers_Click);
            // 
            // btnUserAddGroup
            // 
            this.btnUserAddGroup.Location = new System.Drawing.Point(92, 31);
            this.btnUserAddGroup.Name = "btnUserAddGroup";
            this.btnUserAddGroup.Size = new System.Drawing.Size(75, 25);
            this.btnUserAddGroup.TabIndex = 71;
            this.btnUserAddGroup.Text = "Add Group";
            this.btnUserAddGroup.UseVisualStyleBackColor = true;
            this.btnUserAddGroup.Click += new System.EventHandler(this.btnUserAddGroup_Click);
            // 
            // btnUserAddMain
            // 
            this.btnUserAddMain.Location = new System.Drawing.Point(9, 31);
            this.btnUserAddMain.Name = "btnUserAddMain";
            this.btnUserAddMain.Size = new System.Drawing.Size(75, 25);
            this.btnUserAddMain.TabIndex = 70;
            this.btnUserAddMain.Text = "Add Main ";
            this.btnUserAddMain.UseVisualStyleBackColor = true;
            this.btnUserAddMain.Click += new System.EventHandler(this.btnUserAddMain_Click);
            // 
            // tr_UserGroups
            // 
            this.tr_UserGroups.Location = new System.Drawing.Point(9, 62);
            this.tr_UserGroups.Name = "tr_UserGroups";
            this.tr_UserGroups.Size = new System.Drawing.Size(212, 93);
            this.tr_UserGroups.TabIndex = 69;
            this.tr_UserGroups.MouseDoubleClick += new System.Windows.Forms.MouseEventHandler(this.tr_UserGroups_MouseDoubleClick);
            // 
            // label15
            // 
            this.label15.AutoSize = true;
            this.label15.Font = new System.Drawing.Font("Tahoma", 10F, System.Drawing.FontStyle.Bold);
            this.label15.Location = new System.Drawing.Point(22, 10);
            this.label15.Name = "label15";
            this.label15.Size = new System.Drawing.Size(55, 17);
            this.label15.TabIndex = 68;
            this.label15.Text = "Db List";
            // 
            // label9
            // 
            this.label9.AutoSize = true;
            this.label9.Font = new System.Drawing.Font("Tahoma", 10F, System.Drawing.FontStyle.Bold);
            this.label9.Location = new System.Drawing.Point(285, 10);
            this.label9.Name = "label9";
            this.label9.Size = new System.Drawing.Size(67, 17);
            this.label9.TabIndex = 67;
            this.label9.Text = "DBs  List";
            // 
            // lv_UsersList
            // 
            this.lv_UsersList.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader9,
            this.columnHeader10,
            this.columnHeader11,
            this.columnHeader12,
            this.columnHeader13,
            this.columnHeader14,
            this.columnHeader15,
            this.columnHeader16,
            this.columnHeader37});
            this.lv_UsersList.FullRowSelect = true;
            this.lv_UsersList.GridLines = true;
            this.lv_UsersList.ImeMode = System.Windows.Forms.ImeMode.On;
            this.lv_UsersList.Location = new System.Drawing.Point(231, 62);
            this.lv_UsersList.Name = "lv_UsersList";
            this.lv_UsersList.Size = new System.Drawing.Size(537, 95);
            this.lv_UsersList.TabIndex = 66;
            this.lv_UsersList.UseCompatibleStateImageBehavior = false;
            this.lv_UsersList.View = System.Windows.Forms.View.Details;
            this.lv_UsersList.MouseDoubleClick += new System.Windows.Forms.MouseEventHandler(this.lv_UsersList_MouseDoubleClick);
            // 
            // columnHeader9
            // 
            this.columnHeader9.Text = "DBID";
            this.columnHeader9.Width = 41;
            // 
            // columnHeader10
            // 
            this.columnHeader10.Text = "Company";
            this.columnHeader10.Width = 81;
            // 
            // columnHeader11
            // 
            this.columnHeader11.Text = "DBName";
            this.columnHeader11.Width = 96;
            // 
            // columnHeader12
            // 
            this.columnHeader12.Text = "Access_DBPath";
            this.columnHeader12.Width = 64;
            // 
            // columnHeader13
            // 
            this.columnHeader13.Text = "SQL_ServerName";
            this.columnHeader13.Width = 85;
            // 
            // columnHeader14
            // 
            this.columnHeader14.Text = "SQL_DBNAme";
            this.columnHeader14.Width = 101;
            // 
            // columnHeader15
            // 
            this.columnHeader15.Text = "IsStandAloneMode";
            this.columnHeader15.Width = 81;
            // 
            // columnHeader16
            // 
            this.columnHeader16.Text = "ISActive";
            // 
            // columnHeader37
            // 
            this.columnHeader37.Text = "group_Id";
            // 
            // tabControl3
            // 
            this.tabControl3.Controls.Add(this.tabPage4);
            this.tabControl3.Location = new System.Drawing.Point(28, 252);
            this.tabControl3.Name = "tabControl3";
            this.tabControl3.SelectedIndex = 0;
            this.tabControl3.Size = new System.Drawing.Size(789, 235);
            this.tabControl3.TabIndex = 49;
            // 
            // tabPage4
            // 
            this.tabPage4.AccessibleName = "";
            this.tabPage4.Controls.Add(this.panel6);
            this.tabPage4.Location = new System.Drawing.Point(4, 22);
            this.tabPage4.Name = "tabPage4";
            this.tabPage4.Padding = new System.Windows.Forms.Padding(3);
            this.tabPage4.Size = new System.Drawing.Size(781, 209);
            this.tabPage4.TabIndex = 1;
            this.tabPage4.Text = "Device";
            this.tabPage4.UseVisualStyleBackColor = true;
            // 
            // panel6
            // 
            this.panel6.Controls.Add(this.myDeviceList);
            this.panel6.Controls.Add(this.treeDeviceList);
            this.panel6.Controls.Add(this.btnEdiGroup);
            this.panel6.Controls.Add(this.btn_NewDevice);
            this.panel6.Controls.Add(this.rbUsbDevices);
            this.panel6.Controls.Add(this.rbAlldevices);
            this.panel6.Controls.Add(this.btnDeleteClock);
            this.panel6.Controls.Add(this.btnAddSubGroup);
            this.panel6.Controls.Add(this.btnAddGroupName);
            this.panel6.Controls.Add(this.label4);
            this.panel6.Controls.Add(this.label5);
            this.panel6.Location = new System.Drawing.Point(7, 6);
            this.panel6.Name = "panel6";
            this.panel6.Size = new System.Drawing.Size(768, 185);
            this.panel6.TabIndex = 39;
            // 
            // myDeviceList
            // 
            this.myDeviceList.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader1,
            this.columnHeader2,
            this.columnHeader3,
            this.columnHeader17,
            this.colPArentID});
            this.myDeviceList.FullRowSelect = true;
            this.myDeviceList.GridLines = true;
            this.myDeviceList.ImeMode = System.Windows.Forms.ImeMode.On;
            this.myDeviceList.Location = new System.Drawing.Point(228, 64);
            this.myDeviceList.Name = "myDeviceList";
            this.myDeviceList.Size = new System.Drawing.Size(533, 102);
            this.myDeviceList.TabIndex = 77;
            this.myDeviceList.UseCompatibleStateImageBehavior = false;
            this.myDeviceList.View = System.Windows.Forms.View.Details;
            this.myDeviceList.MouseDoubleClick += new System.Windows.Forms.MouseEventHandler(this.myDeviceList_MouseDoubleClick);
            // 
            // columnHeader1
            // 
            this.columnHeader1.Text = "ID";
            this.columnHeader1.Width = 41;
            // 
            // columnHeader2
            // 
            this.columnHeader2.Text = "DBID";
            this.columnHeader2.Width = 81;
            // 
            // columnHeader3
            // 
            this.columnHeader3.Text = "DevName";
            this.columnHeader3.Width = 96;
            // 
            // columnHeader17
            // 
            this.columnHeader17.Text = "DevSN";
            // 
            // colPArentID
            // 
            this.colPArentID.Text = "Parent_ID";
            // 
            // treeDeviceList
            // 
            this.treeDeviceList.Location = new System.Drawing.Point(10, 64);
            this.treeDeviceList.Name = "treeDeviceList";
            this.treeDeviceList.Size = new System.Drawing.Size(212, 102);
            this.treeDeviceList.TabIndex = 76;
            this.treeDeviceList.DoubleClick += new System.EventHandler(this.treeDeviceList_DoubleClick);
            // 
            // btnEdiGroup
            // 
            this.btnEdiGroup.Location = new System.Drawing.Point(174, 33);
            this.btnEdiGroup.Name = "btnEdiGroup";
            this.btnEdiGroup.Size = new System.Drawing.Size(51, 25);
            this.btnEdiGroup.TabIndex = 74;
            this.btnEdiGroup.Text = "Edit";
            this.btnEdiGroup.UseVisualStyleBackColor = true;
            this.btnEdiGroup.Click += new System.EventHandler(this.btnEdiGroup_Click);
            // 
            // btn_NewDevice
            // 
            this.btn_NewDevice.Location = new System.Drawing.Point(375, 33);
            this.btn_NewDevice.Name = "btn_NewDevice";
            this.btn_NewDevice.Size = new System.Drawing.Size(102, 25);
            this.btn_NewDevice.TabIndex = 73;
            this.btn_NewDevice.Text = "New";
            this.btn_NewDevice.UseVisualStyleBackColor = true;
            this.btn_NewDevice.Click += new System.EventHandler(this.btn_NewDevice_Click);
            // 
            // rbUsbDevices
            // 
            this.rbUsbDevices.AutoSize = true;
            this.rbUsbDevices.Location = new System.Drawing.Point(678, 103);
            this.rbUsbDevices.Name = "rbUsbDevices";
            this.rbUsbDevices.Size = new System.Drawing.Size(83, 17);
            this.rbUsbDevices.TabIndex = 72;
            this.rbUsbDevices.Text = "Usb Devices";
            this.rbUsbDevices.UseVisualStyleBackColor = true;
            this.rbUsbDevices.Visible = false;
            // 
            // rbAlldevices
            // 
            this.rbAlldevices.AutoSize = true;
            this.rbAlldevices.Checked = true;
            this.rbAlldevices.Location = new System.Drawing.Point(591, 40);
            this.rbAlldevices.Name = "rbAlldevices";
            this.rbAlldevices.Size = new System.Drawing.Size(76, 17);
            this.rbAlldevices.TabIndex = 70;
            this.rbAlldevices.TabStop = true;
            this.rbAlldevices.Text = "All Devices";
            this.rbAlldevices.UseVisualStyleBackColor = true;
            this.rbAlldevices.Click += new System.EventHandler(this.rbAlldevices_Click);
            // 
            // btnDeleteClock
            // 
            this.btnDeleteClock.Location = new System.Drawing.Point(483, 33);
            this.btnDeleteClock.Name = "btnDeleteClock";
            this.btnDeleteClock.Size = new System.Drawing.Size(102, 25);
            this.btnDeleteClock.TabIndex = 69;
            this.btnDeleteClock.Text = "Delete Clock";
            this.btnDeleteClock.UseVisualStyleBackColor = true;
            this.btnDeleteClock.Click += new System.EventHandler(this.btnDeleteClock_Click);
            // 
            // btnAddSubGroup
            // 
            this.btnAddSubGroup.Location = new System.Drawing.Point(93, 33);
            this.btnAddSubGroup.Name = "btnAddSubGroup";
            this.btnAddSubGroup.Size = new System.Drawing.Size(75, 25);
            this.btnAddSubGroup.TabIndex = 68;
            this.btnAddSubGroup.Text = "Add Group";
            this.btnAddSubGroup.UseVisualStyleBackColor = true;
            this.btnAddSubGroup.Click += new System.EventHandler(this.btnAddSubGroup_Click);
            // 
            // btnAddGroupName
            // 
            this.btnAddGroupName.Location = new System.Drawing.Point(12, 32);
            this.btnAddGroupName.Name = "btnAddGroupName";
            this.btnAddGroupName.Size = new System.Drawing.Size(75, 25);
            this.btnAddGroupName.TabIndex = 67;
            this.btnAddGroupName.Text = "Dev Main";
            this.btnAddGroupName.UseVisualStyleBackColor = true;
            this.btnAddGroupName.Click += new System.EventHandler(this.btnAddGroupName_Click);
            // 
            // label4
            // 
            this.label4.AutoSize = true;
            this.label4.Font = new System.Drawing.Font("Tahoma", 10F, System.Drawing.FontStyle.Bold);
            this.label4.Location = new System.Drawing.Point(507, 12);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(80, 17);
            this.label4.TabIndex = 64;
            this.label4.Text = "Device List";
            // 
            // label5
            // 
            this.label5.AutoSize = true;
            this.label5.Font = new System.Drawing.Font("Tahoma", 10F, System.Drawing.FontStyle.Bold);
            this.label5.Location = new System.Drawing.Point(9, 12);
            this.label5.Name = "label5";
            this.label5.Size = new System.Drawing.Size(80, 17);
            this.label5.TabIndex = 65;
            this.label5.Text = "Device List";
            // 
            // btnCreateDBTables
            // 
            this.btnCreateDBTables.Location = new System.Drawing.Point(563, 33);
            this.btnCreateDBTables.Name = "btnCreateDBTables";
            this.btnCreateDBTables.Size = new System.Drawing.Size(102, 25);
            this.btnCreateDBTables.TabIndex = 76;
            this.btnCreateDBTables.Text = "CreateDBTables";
            this.btnCreateDBTables.UseVisualStyleBackColor = true;
            this.btnCreateDBTables.Click += new System.EventHandler(this.btnCreateDBTables_Click);
            // 
            // SQLServerConnection
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(825, 495);
            this.Controls.Add(this.panel5);
            this.Controls.Add(this.tabControl3);
            this.Controls.Add(this.flowLayoutPanel1);
            this.Name = "SQLServerConnection";
            this.Text = "Database Connection";
            this.flowLayoutPanel1.ResumeLayout(false);
            this.flowLayoutPanel1.PerformLayout();
            this.panel5.ResumeLayout(false);
            this.panel5.PerformLayout();
            this.tabControl3.ResumeLayout(false);
            this.tabPage4.ResumeLayout(false);
            this.panel6.ResumeLayout(false);
            this.panel6.PerformLayout();
            this.ResumeLayout(false);

        }
  
    }
}
