/*
 * Manages a local catalogue of databases and devices, each kept as a tree of group rows plus a
 * list of detail rows, all read and written through SqliteHelper. The constructor fills both trees
 * through RefreshGroupList, and the add and edit handlers insert or update group rows and then
 * refill the tree they changed. Double-clicking a tree node fills the matching list with the rows
 * whose parent column equals that node's ID, which is the text before the first ':' in the node.
 * Double-clicking a list row opens AccessControls.User_Edit or AccessControls.Device_Edit on it.
 * Every handler that writes data first returns at once when CommonClass.serverRec.ISKeyAccess is
 * set.
 */
using System;
using System.Windows.Forms;
using System.Data;
using SelsaVio.DBProcess;
using System.Data.OleDb;
using System.Data.SQLite;
using System.IO;
using System.Reflection;
using System.Data.SqlClient;
using MSlLib.MSlLib;
using MSlLib.MSlLib.Ini;

namespace SelsaVio
{
    public partial class SQLServerConnection : Form
    {
        /// <summary>
        /// Splits tree node text on ':'; everywhere in this class element [0] of the result is
        /// taken as the row ID and element [1] as the display name.
        /// </summary>
        private char[] delim12 = {':'};
        private char[] delimcomma = {','};
        private char[] delim14 = { '|' };

        private MSlLib.MSlLib.DatabaseCreator objDBCreate;

        /// <summary>
        /// Parent_ID of the device group whose rows myDeviceList last showed; btnDeleteClock_Click
        /// reloads the list with it after a delete.
        /// </summary>
        private int CurrentGroupID = 0;
        private int curent = 0;
        private string ConnStr = "";
        private bool IsDBCreated = false;

        /// <summary>
        /// Runs SqliteHelper.checkServerDBExist before InitializeComponent, then applies the shared
        /// theme and fills both group trees, so the trees are populated when the form first
        /// appears.
        /// </summary>
        public SQLServerConnection()
        {
            SqliteHelper.checkServerDBExist();
            InitializeComponent();
            CommonClass.SetFormThems(this);
            string currentPath = Path.GetDirectoryName(Assembly.GetEntryAssembly().Location) + "\\" + "PushGrndingDB.ini";
            MSlLib.MSlLib.Ini.IniFile ini = new MSlLib.MSlLib.Ini.IniFile(currentPath);
            RefreshGroupList("");
        }

        /// <summary>
        /// Reloads one or both group trees: an empty name reloads both, "tr_UserGroups" or
        /// "treeDeviceList" reloads just that tree, and any other name does nothing.
        /// </summary>
        private void RefreshGroupList(string listName)
        {
            if(listName == "") 
            {
                // Only DBList rows with ISGroup = -1 become nodes, with group_Id as the parent
                // link, so the inserts below must write ISGroup -1 for a new group to show up
                // here.
                SqliteHelper.FillTreeView("", ref tr_UserGroups, "ISGroup=-1", "DBID,Company ", "DBList", "group_Id", 0, "DBID", "Company", "Company", false, true);
                // Same pattern for devices: only Device rows with Is_Group = -1, linked through
                // Parent_ID.
                SqliteHelper.FillTreeView("", ref treeDeviceList, "Is_Group=-1", "ID,GroupName", "Device ", "Parent_ID", 0, "ID", "GroupName", "GroupName", false, true);
            }
            else if (listName == "tr_UserGroups")
            {
                SqliteHelper.FillTreeView("", ref tr_UserGroups, "ISGroup=-1", "DBID,Company ", "DBList", "group_Id", 0, "DBID", "Company", "Company", false, true);
            }
            else if (listName == "treeDeviceList")
            {
                SqliteHelper.FillTreeView("", ref treeDeviceList, "Is_Group=-1", "ID,GroupName", "Device ", "Parent_ID", 0, "ID", "GroupName", "GroupName", false, true);
            }
        }
        
        /// <summary>
        /// Adds a top-level database group: a DBList row with group_Id 0 and ISGroup -1; an empty
        /// answer to the prompt adds nothing.
        /// </summary>
        private void btnUserAddMain_Click(object sender, EventArgs e)
        {
            if (CommonClass.serverRec.ISKeyAccess) return;
            string GroupName = Prompt.ShowDialog("Enter Main Group Name", "Group1");
            if (GroupName != "")
            {
                // The new DBID comes from SqliteHelper.GetNextID on DBList.DBID rather than from
                // the database on insert, so the row is written with an explicit key.
                string newid = CommonClass.T11.AsstringF(SqliteHelper.GetNextID("", "DBList", "DBID", ""));
                string parentid = "0";
                string sqlcommand = "Insert Into [DBList]"+
                    "([DBID] , [group_Id] , [ISActive] , [IsStandAloneMode] , [ISWindowsAuthentication] , [Remark] , [SQL_DBNAme] , [SQL_Password] , [SQL_ServerName] , [SQL_UserID] ,  [Company] , [ISAccess],[DBName],[ISGroup]) "+
                    " Values ( " + newid + ",  " + parentid +
                    ", -1,  " + CommonClass.T11.IIf(true, "-1", "0") + ", 0,  '',  '',  '',  '',  '',  " +
                    CommonClass.T11.QuotedStr(GroupName) + ", 0, " + CommonClass.T11.QuotedStr("") + ", -1);";
                SqliteHelper.Excute_SQL("", sqlcommand);
                RefreshGroupList("tr_UserGroups");

            }

        }
        /// <summary>
        /// Adds a database group under the selected node; with no node selected, parentid stays "0"
        /// and the row becomes a top-level group, the same as btnUserAddMain_Click.
        /// </summary>
        private void btnUserAddGroup_Click(object sender, EventArgs e)
        {
            if (CommonClass.serverRec.ISKeyAccess) return;
            string GroupName = Prompt.ShowDialog("Enter Main Group Name", "Group1");
            if (GroupName != "")
            {
                string newid = CommonClass.T11.AsstringF(SqliteHelper.GetNextID("", "DBList", "DBID", ""));
                string parentid = "0";
                TreeNode CurrentNode = tr_UserGroups.SelectedNode;
                // A node whose text is "12:Sales" gives parentid "12", so the new row is written
                // with group_Id 12.
                if (CurrentNode != null) parentid = CurrentNode.Text.Split(delim12)[0];
                string sqlcommand = "Insert Into [DBList]" +
                    "([DBID] , [group_Id] , [ISActive] , [IsStandAloneMode] , [ISWindowsAuthentication] , [Remark] , [SQL_DBNAme] , [SQL_Password] , [SQL_ServerName] , [SQL_UserID] ,  [Company] , [ISAccess],[DBName],[ISGroup]) " +
                    " Values ( " + newid + ",  " + parentid +
                    ", -1,  " + CommonClass.T11.IIf(true, "-1", "0") + ", 0,  '',  '',  '',  '',  '',  " +
                     CommonClass.T11.QuotedStr(GroupName) + ", 0, " + CommonClass.T11.QuotedStr("") + ", -1);";
                SqliteHelper.Excute_SQL("", sqlcommand);

                RefreshGroupList("tr_UserGroups");

            }
        }
        /// <summary>
        /// Renames the selected database group, keeping its DBID; nothing happens with no selection
        /// or when the node's ID does not parse to a value above 0.
        /// </summary>
        private void btn_EditUSers_Click(object sender, EventArgs e)
        {
            if (CommonClass.serverRec.ISKeyAccess) return;
            string s1 = "0";
            TreeNode node1 = tr_UserGroups.SelectedNode;
            if (node1 != null) s1 = node1.Text.Split(delim12)[0];
            if (CommonClass.T11.AsIntegerF(s1) > 0)
            {
                // The part of the node text after the first ':' is offered as the current name in
                // the prompt.
                string GroupName = Prompt.ShowDialog("Enter New Group Name", node1.Text.Split(delim12)[1]);
                if (GroupName != "")
                {

                    string sqlcommand = "Update [DBList] set " +
                    "  [IsStandAloneMode] =" + CommonClass.T11.IIf(true, "-1", "0") + ", " +
                    ""+CommonClass.T11.BiStr("Company" , "Company")+"=" + CommonClass.T11.QuotedStr(GroupName) +
                    " where  DBID=" + s1;
                    SqliteHelper.Excute_SQL("", sqlcommand);
                    RefreshGroupList("tr_UserGroups");
                }
            }
        }
        /// <summary>
        /// Deletes the DBList row whose DBID is in the first column of the first selected list row.
        /// </summary>
        private void btnDeleteUser_Click(object sender, EventArgs e)
        {
            if (CommonClass.serverRec.ISKeyAccess) return;
            if (lv_UsersList.SelectedItems.Count > 0)
            {
                ListViewItem li = lv_UsersList.SelectedItems[0];
                if (li != null)
                {
                    SqliteHelper.Excute_SQL("", "delete From  DBList where DBID=" + li.SubItems[0].Text);
                    string s1 = "0";
                    TreeNode node1 = tr_UserGroups.SelectedNode;
                    // The list is reloaded only when a group node is still selected, showing that
                    // group's rows; with no node selected the deleted row stays on screen until
                    // the next refresh.
                    if (node1 != null)
                    {
                        s1 = node1.Text.Split(delim12)[0];
                        Refreshtr_UserGroups(" where (group_Id=" + s1 + ")");

                    }
                }
            }
        }
        /// <summary>
        /// Shows only DBList rows with group_Id 0, meaning those stored directly under the root.
        /// </summary>
        private void rbAllUsers_Click(object sender, EventArgs e)
        {
            string s1 = "0";
            Refreshtr_UserGroups(" where (group_Id=" + s1 + ")");


        }
        /// <summary>
        /// Opens User_Edit for a new entry (ID "0") inside the selected database group; with no
        /// node selected it only shows a message.
        /// </summary>
        private void btnEditUser_Click(object sender, EventArgs e)
        {
            if (CommonClass.serverRec.ISKeyAccess) return;

            // valitems is filled here but User_Edit receives only userid and the group ID s1.
            String[] valitems = new string[9];
            string s1 = "0";
            char[] MyChar = { ':' };
            TreeNode node1 = tr_UserGroups.SelectedNode;
            if (node1 != null)
            {
                s1 = node1.Text.Split(MyChar)[0];
                string userid = "0";
                valitems[0] = string.Format("{0, 3:##0} ", userid);
                valitems[1] = string.Format("{0, 10}", "");
                valitems[2] = "";
                valitems[3] = string.Format("{0, 5}", 2000);
                valitems[4] = string.Format("{0, 16}", "");
                valitems[5] = string.Format("{0}", 0);
                valitems[6] = string.Format("{0}", 1);
                valitems[7] = string.Format("{0}", 1);
                valitems[8] = s1;
                
                AccessControls.User_Edit au = new  AccessControls.User_Edit(userid, s1);
                au.ShowDialog(this);
               
            }
            else
            {
                MessageBox.Show("Please double click in main group to be selected or add new group");
            }

        }
        /// <summary>
        /// Fills lv_UsersList from "Select * From DBList" plus cri, so cri must start with a space
        /// and carry its own where clause, or be empty to load every row.
        /// </summary>
        private void Refreshtr_UserGroups(string cri)
        {
             char[] MyChar = { '\n' };
            
            lv_UsersList.Items.Clear();
            System.Data.DataTable ArrGRecord;
            ArrGRecord = SqliteHelper.OpenRecordSet("", "Select * From DBList " + cri);
            if (ArrGRecord.Rows.Count > 0)
            {
                
                foreach (DataRow row in ArrGRecord.Rows)
                {
                    // The nine values follow the order of lv_UsersList's column headers; other
                    // handlers read SubItems[0] as DBID, [2] as DBName and [8] as group_Id, so
                    // changing this order breaks them.
                    string[] ss = new string[9];
                    ss[0] = CommonClass.T11.AsstringF(row["DBID"]);
                    ss[1] = CommonClass.T11.AsstringF(row[CommonClass.T11.BiStr("Company", "Company")]);
                    ss[2] = CommonClass.T11.AsstringF(row["DBName"]);
                    ss[3] = CommonClass.T11.AsstringF(row["Access_DBPath"]);
                    ss[4] = CommonClass.T11.AsstringF(row["SQL_ServerName"]);
                    ss[5] = CommonClass.T11.AsstringF(row["SQL_DBNAme"]);
                    ss[6] = CommonClass.T11.AsstringF(row["IsStandAloneMode"]);
                    ss[7] = CommonClass.T11.AsstringF(row["ISActive"]);
                    ss[8] = CommonClass.T11.AsstringF(row["group_Id"]);
                    ListViewItem item1 = new ListViewItem(ss);
                    lv_UsersList.Items.Add(item1);
                    // Application.DoEvents handles pending window messages after each row, so the
                    // form keeps repainting while a long table loads.
                    Application.DoEvents();
                }

            }
        }
        /// <summary>
        /// Adds a top-level device group: a Device row with DBID 0, Is_Active -1, Is_Group -1 and
        /// Parent_ID 0.
        /// </summary>
        private void btnAddGroupName_Click(object sender, EventArgs e)
        {
            if (CommonClass.serverRec.ISKeyAccess) return;
            string GroupName = Prompt.ShowDialog("Enter Main Group Name", "Group1");
            if (GroupName != "")
            {
                string newid = CommonClass.T11.AsstringF(SqliteHelper.GetNextID("", "Device", "ID", ""));
                string parentid = "0";
                string leault = "";
                string dborder="0";
                
                    string sqlcommand = "Insert Into [Device](  [ID] ,[DBID], [GroupName] , [Is_Active] , [Is_Group] , [Parent_ID])  " +
                        "Values (" + newid + " , 0, " + CommonClass.T11.QuotedStr(GroupName) + " ,-1,-1," + parentid + ")";
                    SqliteHelper.Excute_SQL("", sqlcommand);
                RefreshGroupList("treeDeviceList");

                }
            }
            /// <summary>
            /// Adds a device group under the selected device tree node, or at the top level when
            /// none is selected.
            /// </summary>
            private void btnAddSubGroup_Click(object sender, EventArgs e)
            {
                if (CommonClass.serverRec.ISKeyAccess) return;
                string GroupName = Prompt.ShowDialog("Enter Group Name", "Group1");
                if (GroupName != "")
                {
                    string newid = CommonClass.T11.AsstringF(SqliteHelper.GetNextID("", "Device", "ID", ""));
                    string parentid = "0";
                    string leault = "";
                    TreeNode CurrentNode = treeDeviceList.SelectedNode;
                    // Node text "7:Floor1" yields Parent_ID 7 for the new row.
                    if (CurrentNode != null) parentid = CurrentNode.Text.Split(delim12)[0];
                    string dborder = "0";
                    string sqlcommand = "Insert Into [Device](  [ID] ,[DBID], [GroupName] , [Is_Active] , [Is_Group] , [Parent_ID])  " +
                        "Values (" + newid + " , 0, " + CommonClass.T11.QuotedStr(GroupName) + " ,-1,-1," + parentid + ")";
                    SqliteHelper.Excute_SQL("", sqlcommand);
                RefreshGroupList("treeDeviceList");

                }
            }
            /// <summary>
            /// Renames the selected device group by its ID; as with btn_EditUSers_Click, IDs that
            /// do not parse above 0 are ignored.
            /// </summary>
            private void btnEdiGroup_Click(object sender, EventArgs e)
            {

                if (CommonClass.serverRec.ISKeyAccess) return;
                string s1 = "0";
                TreeNode node1 = treeDeviceList.SelectedNode;
                if (node1 != null) s1 = node1.Text.Split(delim12)[0];
                if (CommonClass.T11.AsIntegerF(s1) > 0)
                {
                    string GroupName = Prompt.ShowDialog("Enter New Group Name", node1.Text.Split(delim12)[1]);
                    if (GroupName != "")
                    {

                        string sqlcommand = "Update [Device] set " +
                        "  [GroupName]=" + CommonClass.T11.QuotedStr(GroupName) +
                        " where  [Id]=" + s1;
                        SqliteHelper.Excute_SQL("", sqlcommand);

                    RefreshGroupList("treeDeviceList");

                }
                }
            }
            /// <summary>
            /// Opens a Device_Edit form on a blank device row under the selected device group,
            /// linked to the database row picked in lv_UsersList if exactly one is selected,
            /// otherwise to DBID "0".
            /// </summary>
            private void btn_NewDevice_Click(object sender, EventArgs e)
            {
                if (CommonClass.serverRec.ISKeyAccess) return;

                String[] valitems = new string[5];
                string s1 = "0";
                char[] MyChar = { ':' };
                TreeNode node1 = treeDeviceList.SelectedNode;
                if (node1 != null)
                {
                    s1 = node1.Text.Split(MyChar)[0];
                    string userid = "0";
                    string SlelectedUserID="0";

                    if (lv_UsersList.SelectedItems.Count == 1)
                    {
                        ListView.SelectedListViewItemCollection items1 = lv_UsersList.SelectedItems;
                        ListViewItem item1 = items1[0];
                        SlelectedUserID = item1.SubItems[0].Text;
                    }
                    // The five values follow myDeviceList's columns (ID, DBID, DevName, DevSN,
                    // Parent_ID); the format "{0, 3:##0} " turns "0" into "  0 ", three characters
                    // right-aligned plus a trailing space.
                    valitems[0] = string.Format("{0, 3:##0} ", userid);
                    valitems[1] = string.Format("{0, 3:##0} ", SlelectedUserID);
                    valitems[2] = "";
                    valitems[3] = string.Format("{0, 5}", 2000);
                    valitems[4] = s1;
                    ListViewItem newItem = new ListViewItem(valitems);
                    if (newItem != null)
                    {
                        AccessControls.Device_Edit object111 = new AccessControls.Device_Edit (newItem);
                        // Show is used here, unlike ShowDialog elsewhere, so this editor is
                        // modeless and the device list is not reloaded when it closes.
                        object111.Show();
                    }
                }
                else
                {
                    MessageBox.Show("Please double click in main group to be selected or add new group");
                }
            }
            /// <summary>
            /// Deletes the Device row whose ID is in the first column of the first selected row,
            /// then reloads the list for CurrentGroupID.
            /// </summary>
            private void btnDeleteClock_Click(object sender, EventArgs e)
            {
                if (CommonClass.serverRec.ISKeyAccess) return;
                if (myDeviceList.SelectedItems.Count > 0)
                {
                    ListViewItem li = myDeviceList.SelectedItems[0];
                    if (li != null)
                    {

                        SqliteHelper.Excute_SQL("", "delete From  Device where [ID]=" + li.SubItems[0].Text);
                        // After rbAlldevices_Click, CurrentGroupID is 0, so this reload lists only
                        // rows with Parent_ID 0 rather than every device.
                        RefreshmyDeviceList(" where(Parent_ID=" + CurrentGroupID.ToString() + ")");

                    }
                }
            }
            /// <summary>
            /// Loads every Device row with no filter and resets CurrentGroupID to 0.
            /// </summary>
            private void rbAlldevices_Click(object sender, EventArgs e)
            {
                string s1 = "0";
                CurrentGroupID = CommonClass.T11.AsIntegerF(s1);
                RefreshmyDeviceList("");
            }
            /// <summary>
            /// Fills myDeviceList from "Select * From [Device]" plus cri; cri must begin with a
            /// space or be empty, as in Refreshtr_UserGroups.
            /// </summary>
            private void RefreshmyDeviceList(string cri)
            {
                char[] MyChar = { '\n' };
                
                myDeviceList.Items.Clear();
                System.Data.DataTable ArrGRecord;
                ArrGRecord = SqliteHelper.OpenRecordSet("", "Select * From [Device] " + cri);
                if (ArrGRecord.Rows.Count > 0)
                {
                    foreach (DataRow row in ArrGRecord.Rows)
                    {
                        // Column order here is what Device_Edit receives from
                        // myDeviceList_MouseDoubleClick and matches the row built in
                        // btn_NewDevice_Click.
                        string[] ss = new string[5];
                        ss[0] = CommonClass.T11.AsstringF(row["ID"]);
                        ss[1] = CommonClass.T11.AsstringF(row["DBID"]);
                        ss[2] = CommonClass.T11.AsstringF(row["DevName"]);
                        ss[3] = CommonClass.T11.AsstringF(row["DevSN"]);
                        ss[4] = CommonClass.T11.AsstringF(row["Parent_ID"]);
                        ListViewItem item1 = new ListViewItem(ss);
                        myDeviceList.Items.Add(item1);
                        Application.DoEvents();
                    }

                }
            }
            /// <summary>
            /// Records the double-clicked group's ID in CurrentGroupID and shows the devices whose
            /// Parent_ID equals it.
            /// </summary>
            private void treeDeviceList_DoubleClick(object sender, EventArgs e)
            {
                string s1 = "0";
                char[] MyChar = { ':' };
                TreeNode node1 = treeDeviceList.SelectedNode;
                if (node1 != null)
                {
                    s1 = node1.Text.Split(MyChar)[0];
                    CurrentGroupID = CommonClass.T11.AsIntegerF(s1);
                    RefreshmyDeviceList(" where (Parent_ID=" + s1 + ")");

                }

            }
            /// <summary>
            /// Opens Device_Edit modally on the row that was double-clicked; nothing happens unless
            /// exactly one row is selected.
            /// </summary>
            private void myDeviceList_MouseDoubleClick(object sender, MouseEventArgs e)
            {
                if (CommonClass.serverRec.ISKeyAccess) return;
                if (myDeviceList.SelectedItems.Count == 1)
                {
                    ListView.SelectedListViewItemCollection items1 = myDeviceList.SelectedItems;
                    ListViewItem item1 = items1[0];
                    string e1 = item1.Text;
                    if (item1 != null)
                    {
                        AccessControls.Device_Edit object111 = new AccessControls.Device_Edit(item1);
                        object111.ShowDialog(this);
                    }

                }
            }

            /// <summary>
            /// When a device group is selected, first narrows myDeviceList to that group and this
            /// database row's DBID and passes the row's DBName and DBID to
            /// SqliteHelper.checkclockSerials; then opens User_Edit for the row with its DBID and
            /// group_Id.
            /// </summary>
            private void lv_UsersList_MouseDoubleClick(object sender, MouseEventArgs e)
            {
                if (lv_UsersList.SelectedItems.Count == 1)
                {
                    ListView.SelectedListViewItemCollection items1 = lv_UsersList.SelectedItems;
                    ListViewItem item1 = items1[0];
                    string s1 = "0";
                    char[] MyChar = { ':' };
                    TreeNode node1 = treeDeviceList.SelectedNode;
                    if (node1 != null)
                    {
                        s1 = node1.Text.Split(MyChar)[0];
                        CurrentGroupID = CommonClass.T11.AsIntegerF(s1);
                        // With node "3:Hall" and DBID 5 the filter is " where (Parent_ID=3)and
                        // (DBID=5)".
                        RefreshmyDeviceList(" where (Parent_ID=" + s1 + ")and (DBID=" + item1.SubItems[0].Text + ")");
                        SqliteHelper.checkclockSerials(item1.SubItems[2].Text ,item1.SubItems[0].Text);
                    }
                    string e1 = item1.Text;
                    if (item1 != null)
                    {
                        // The ISKeyAccess check comes after the device list refresh, so that
                        // refresh and the serial check run even when editing is blocked.
                        if (CommonClass.serverRec.ISKeyAccess) return;
                        AccessControls.User_Edit au = new AccessControls.User_Edit(item1.SubItems[0].Text, item1.SubItems[8].Text);
                        au.ShowDialog(this);


                    }

                }
            }

            /// <summary>
            /// Lists the DBList rows whose group_Id equals the double-clicked group's ID.
            /// </summary>
            private void tr_UserGroups_MouseDoubleClick(object sender, MouseEventArgs e)
            {
                string s1 = "0";
                char[] MyChar = { ':' };
                TreeNode node1 = tr_UserGroups.SelectedNode;
                if (node1 != null)
                {
                    s1 = node1.Text.Split(MyChar)[0];
                    Refreshtr_UserGroups(" where (group_Id=" + s1 + ")");
                }
            }
            private void button3_Click(object sender, EventArgs e)
            {
                Close();

            }
            /// <summary>
            /// Writes "0" to IsStanaloneServer in PushGrndingDBserverList.ini when the radio button
            /// is checked and "1" otherwise, then reads it back; serverRec.IsStanaloneServer
            /// becomes true only when the stored value is "0", which is also the default when the
            /// key is missing.
            /// </summary>
            private void rdbIsStanaloneServer_CheckedChanged(object sender, EventArgs e)
            {
                IniFileHelper.WriteValue("Server", "IsStanaloneServer", CommonClass.T11.IIf(((RadioButton)sender).Checked, "0", "1"),
                Path.GetDirectoryName(Assembly.GetEntryAssembly().Location) + "\\" + "PushGrndingDBserverList.ini");
                CommonClass.serverRec.IsStanaloneServer = IniFileHelper.ReadValue("Server", "IsStanaloneServer",
                    Path.GetDirectoryName(Assembly.GetEntryAssembly().Location) + "\\" + "PushGrndingDBserverList.ini", "0") == "0";

            }

            /// <summary>
            /// Mirror of rdbIsStanaloneServer_CheckedChanged: checking this button stores "1", so
            /// serverRec.IsStanaloneServer becomes false.
            /// </summary>
            private void rbdIsMultidbserver_CheckedChanged(object sender, EventArgs e)
            {
                IniFileHelper.WriteValue("Server", "IsStanaloneServer", CommonClass.T11.IIf(((RadioButton)sender).Checked, "1", "0"),
                Path.GetDirectoryName(Assembly.GetEntryAssembly().Location) + "\\" + "PushGrndingDBserverList.ini");
                CommonClass.serverRec.IsStanaloneServer = IniFileHelper.ReadValue("Server", "IsStanaloneServer",
                    Path.GetDirectoryName(Assembly.GetEntryAssembly().Location) + "\\" + "PushGrndingDBserverList.ini", "0") == "0";

            }
            /// <summary>
            /// Runs SqliteHelper.createserverDBOnlyADMSTables on the DBName column of the one
            /// selected database row; with no row or several selected it does nothing, and unlike
            /// the other write handlers it does not check ISKeyAccess.
            /// </summary>
            private void btnCreateDBTables_Click(object sender, EventArgs e)
            {
                if (lv_UsersList.SelectedItems.Count == 1)
                {
                    ListView.SelectedListViewItemCollection items1 = lv_UsersList.SelectedItems;
                    ListViewItem item1 = items1[0];

                    SqliteHelper.createserverDBOnlyADMSTables(item1.SubItems[2].Text);

                }

            }
    }
}
