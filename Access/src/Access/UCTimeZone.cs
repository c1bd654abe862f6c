/*
 * Edits named weekly time schedules stored through TimeZoneBll. A schedule has ten rows, seven
 * weekdays and three holiday types, and each row holds three start/end pairs as H:M strings in
 * dt_time, which the grid shows through its DataPropertyName bindings. Load builds dt_time's
 * columns and fills the name list. Refresh, or choosing a name, copies one stored record into
 * dt_time through RefreshTimeZone, and New resets every slot to 00:00. Each cell edit is checked
 * against its partner and bad pairs are tracked in invalidCells, which Save consults before
 * copying all sixty values into ModTime and updating or adding the record under the database
 * chosen in cmb_DBID.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;
using Model;
using BLL;
using Utils;
using ConfigManager;
using BaseControl;
using Dal;
using System.Text.RegularExpressions;
namespace Access
{
    public partial class UCTimeZone : UserControl
    {
        private TimeZoneBll _bll = new TimeZoneBll();
        /// <summary>
        /// Holds the table returned by GetDefault. Its first row carries the ID in column 0, the
        /// name in column 1 and the sixty time values after that.
        /// </summary>
        private DataTable _dt = new DataTable();
        /// <summary>
        /// Backing table for the grid, with seven string columns whose names match the grid
        /// columns' DataPropertyName values. It must keep exactly the ten rows that RefreshTimeZone
        /// or btn_New_Click build, because Save indexes rows 0 to 9 directly.
        /// </summary>
        private DataTable dt_time = new DataTable();
        /// <summary>
        /// Carries the current schedule's ID between loading, selecting and saving. Save fills
        /// every time field and Name just before writing.
        /// </summary>
        public TimeZoneModel ModTime = new TimeZoneModel();

        /// <summary>
        /// Row labels in the same order Save maps them: index 0 to 6 become day1 to day7, and 7 to
        /// 9 become holiday1 to holiday3.
        /// </summary>
        string[] _names = new String[] { "Monday", "Tuesday", "Wednesday", "Thursday", "Friday", "Saturday", "Sunday", "Holiday Type_1", "Holiday Type_2", "Holiday Type_3" };
        /// <summary>
        /// Keys are "row,column" strings. Each failing pair adds both its cells, so the list grows
        /// and shrinks in twos, and Save refuses to run while it is non-empty.
        /// </summary>
        private List<string> invalidCells = new List<string>();

        /// <summary>
        /// Set after dt_time's columns exist. Until then cb_Name_SelectedIndexChanged ignores
        /// selection changes, such as the one raised when InitCmbNameList first assigns the
        /// DataSource.
        /// </summary>
        private bool _isLoadDefaultData = false;
       public UCTimeZone()
       {
            InitializeComponent();      
            // Runs after InitializeComponent so the controls it localises already exist.
            LanguageHelper.LocaleForm(this, this.Name, false);
        }

        private void UCTimeZone_Load(object sender, EventArgs e)
        {
            // Fills the database picker before any BLL call, because every query reads its
            // selection through GetlistDatabaseName.
            CommonClass.listDataFillDatabase("", ref cmb_DBID, true);
            // This static switch turns off the cross-thread access check for every control in the
            // process, not just this one.
            Control.CheckForIllegalCrossThreadCalls = false;
    
            // Keeps the grid to the seven designer columns, each bound by DataPropertyName to
            // dt_time, instead of adding one column per table field.
            dgvTimeZone.AutoGenerateColumns = false; 
            LoadDefaultData();
        }

        /// <summary>
        /// Declared in this half of the partial class; InitializeComponent creates, places and
        /// wires these controls.
        /// </summary>
        Button btnRefresh;
        ComboBox cmb_DBID;
        Label label15;
        /// <summary>
        /// Loads the default schedule, shows its name and ID, and binds the grid to dt_time. Any
        /// failure, such as an empty result, is swallowed by the empty catch and leaves the grid
        /// unchanged.
        /// </summary>
        private void btnRefresh_Click(object sender, EventArgs e)
        {
            try
            {
                _dt = _bll.GetDefault(CommonClass.GetlistDatabaseName(cmb_DBID));
                cb_Name.Text = _dt.Rows[0][1].ToString();
                ModTime.ID = Convert.ToInt32(_dt.Rows[0][0]);

                RefreshTimeZone(_dt);
                // Marks the freshly copied rows as unchanged before the grid is bound to the
                // table.
                dt_time.AcceptChanges();
                dgvTimeZone.DataSource = dt_time;
                // Setting the name text can raise a selection change while this flag is still
                // false, so the selected record is not reloaded in the middle of the refresh.
                _isLoadDefaultData = true;
            }
            catch
            {
            }
 
        }
        /// <summary>
        /// Builds the name list first and then the seven columns. A second call would throw on the
        /// duplicate column names, and the empty catch would hide it.
        /// </summary>
        private void LoadDefaultData()
        {
            #region 异常处理
            try
            {
                // Runs while _isLoadDefaultData is still false, so the selection change caused by
                // binding the list loads nothing.
                InitCmbNameList();
 
                DataColumn dc1 = new DataColumn("name", Type.GetType("System.String"));
                dt_time.Columns.Add(dc1);
                dc1 = new DataColumn("times1", Type.GetType("System.String"));
                dt_time.Columns.Add(dc1);
                dc1 = new DataColumn("timee1", Type.GetType("System.String"));
                dt_time.Columns.Add(dc1);
                dc1 = new DataColumn("times2", Type.GetType("System.String"));
                dt_time.Columns.Add(dc1);
                dc1 = new DataColumn("timee2", Type.GetType("System.String"));
                dt_time.Columns.Add(dc1);
                dc1 = new DataColumn("times3", Type.GetType("System.String"));
                dt_time.Columns.Add(dc1);
                dc1 = new DataColumn("timee3", Type.GetType("System.String"));
                dt_time.Columns.Add(dc1);
                _isLoadDefaultData = true;
            }
            catch (Exception)
            {
            }
            #endregion 
        }

        /// <summary>
        /// Rebuilds dt_time's ten rows from the first row of dt. Row i takes source columns i*6+2
        /// through i*6+7. For example, row 0 (Monday) takes columns 2 to 7, and row 9 (Holiday
        /// Type_3) takes columns 56 to 61, so the source needs at least 62 columns and one row. The
        /// existing rows are cleared first.
        /// </summary>
        private void RefreshTimeZone(DataTable dt)
        {
            dt_time.Rows.Clear();
            for (int i = 0; i < 10; i++)
            {
                DataRow dr = dt_time.NewRow();

                dr[0] = _names[i];

                dr[1] = dt.Rows[0][i * 6 + 2];
                dr[2] = dt.Rows[0][i * 6 + 3];
                dr[3] = dt.Rows[0][i * 6 + 4];
                dr[4] = dt.Rows[0][i * 6 + 5];
                dr[5] = dt.Rows[0][i * 6 + 6];
                dr[6] = dt.Rows[0][i * 6 + 7];
                dt_time.Rows.Add(dr);
            }
        }

        /// <summary>
        /// Rebinds cb_Name to the stored names. The item value is the ID column and the shown text
        /// is the Name column, and selection handlers and Save read them that way.
        /// </summary>
        private void InitCmbNameList()
        {
            DataTable dt = _bll.GetNameList(CommonClass.GetlistDatabaseName(cmb_DBID));


            cb_Name.DataSource = dt;
            cb_Name.ValueMember = "ID";
            cb_Name.DisplayMember = "Name";


        }


        /// <summary>
        /// Saves the grid as the schedule named in cb_Name. The checks run in this order: pending
        /// invalid pairs, empty name, empty table, and a schedule that is entirely 00:00.
        /// </summary>
        private void btn_Apply_Click(object sender, EventArgs e)
        {
            // Every entry in invalidCells marks half of a start/end pair that failed compareValues. Saving
            // is refused until every one of them has been corrected.
            if (invalidCells.Count > 0)
            {
                MessageBox.Show(ShowMsgInfos.GetInfo("timezonedataerror", "Data error,Please check Data !"));
                return;
            }

            if (cb_Name.Text.Trim()=="")
            {
                MessageBox.Show(ShowMsgInfos.GetInfo("pleasefillinname", "Please fill in Name !"));
                return;
            }

            if (dt_time.Rows.Count == 0)
                return;

            // Compares the text exactly, so a cell holding "0:00" does not count as zero and lets
            // the save go ahead.
            if (dt_time.Rows[0][1].ToString() == "00:00" &&
                dt_time.Rows[0][2].ToString() == "00:00" &&
                dt_time.Rows[0][3].ToString() == "00:00" &&
                dt_time.Rows[0][4].ToString() == "00:00" &&
                dt_time.Rows[0][5].ToString() == "00:00" &&
                dt_time.Rows[0][6].ToString() == "00:00" &&
                
                dt_time.Rows[1][1].ToString() == "00:00" &&
                dt_time.Rows[1][2].ToString() == "00:00" &&
                dt_time.Rows[1][3].ToString() == "00:00" &&
                dt_time.Rows[1][4].ToString() == "00:00" &&
                dt_time.Rows[1][5].ToString() == "00:00" &&
                dt_time.Rows[1][6].ToString() == "00:00" &&
                
                dt_time.Rows[2][1].ToString() == "00:00" &&
                dt_time.Rows[2][2].ToString() == "00:00" &&
                dt_time.Rows[2][3].ToString() == "00:00" &&
                dt_time.Rows[2][4].ToString() == "00:00" &&
                dt_time.Rows[2][5].ToString() == "00:00" &&
                dt_time.Rows[2][6].ToString() == "00:00" &&

                dt_time.Rows[3][1].ToString() == "00:00" &&
                dt_time.Rows[3][2].ToString() == "00:00" &&
                dt_time.Rows[3][3].ToString() == "00:00" &&
                dt_time.Rows[3][4].ToString() == "00:00" &&
                dt_time.Rows[3][5].ToString() == "00:00" &&
                dt_time.Rows[3][6].ToString() == "00:00" &&

                dt_time.Rows[4][1].ToString() == "00:00" &&
                dt_time.Rows[4][2].ToString() == "00:00" &&
                dt_time.Rows[4][3].ToString() == "00:00" &&
                dt_time.Rows[4][4].ToString() == "00:00" &&
                dt_time.Rows[4][5].ToString() == "00:00" &&
                dt_time.Rows[4][6].ToString() == "00:00" &&

                dt_time.Rows[5][1].ToString() == "00:00" &&
                dt_time.Rows[5][2].ToString() == "00:00" &&
                dt_time.Rows[5][3].ToString() == "00:00" &&
                dt_time.Rows[5][4].ToString() == "00:00" &&
                dt_time.Rows[5][5].ToString() == "00:00" &&
                dt_time.Rows[5][6].ToString() == "00:00" &&
                
                dt_time.Rows[6][1].ToString() == "00:00" &&
                dt_time.Rows[6][2].ToString() == "00:00" &&
                dt_time.Rows[6][3].ToString() == "00:00" &&
                dt_time.Rows[6][4].ToString() == "00:00" &&
                dt_time.Rows[6][5].ToString() == "00:00" &&
                dt_time.Rows[6][6].ToString() == "00:00" &&
                
                dt_time.Rows[7][1].ToString() == "00:00" &&
                dt_time.Rows[7][2].ToString() == "00:00" &&
                dt_time.Rows[7][3].ToString() == "00:00" &&
                dt_time.Rows[7][4].ToString() == "00:00" &&
                dt_time.Rows[7][5].ToString() == "00:00" &&
                dt_time.Rows[7][6].ToString() == "00:00" &&
                
                dt_time.Rows[8][1].ToString() == "00:00" &&
                dt_time.Rows[8][2].ToString() == "00:00" &&
                dt_time.Rows[8][3].ToString() == "00:00" &&
                dt_time.Rows[8][4].ToString() == "00:00" &&
                dt_time.Rows[8][5].ToString() == "00:00" &&
                dt_time.Rows[8][6].ToString() == "00:00" &&
                
                dt_time.Rows[9][1].ToString() == "00:00" &&
                dt_time.Rows[9][2].ToString() == "00:00" &&
                dt_time.Rows[9][3].ToString() == "00:00" &&
                dt_time.Rows[9][4].ToString() == "00:00" &&
                dt_time.Rows[9][5].ToString() == "00:00" &&
                dt_time.Rows[9][6].ToString() == "00:00" 
                )

            {
                MessageBox.Show(ShowMsgInfos.GetInfo("DateError", "Date error,All are forbidden to be zero !"));
                return;
            }
            if (dt_time.Rows.Count > 0)
            {                 
                ModTime.day1s1 =  dt_time.Rows[0][1].ToString();
                ModTime.day1e1  = dt_time.Rows[0][2].ToString();
                ModTime.day1s2 = dt_time.Rows[0][3].ToString();
                ModTime.day1e2 = dt_time.Rows[0][4].ToString();
                ModTime.day1s3 = dt_time.Rows[0][5].ToString();
                ModTime.day1e3 = dt_time.Rows[0][6].ToString();

                ModTime.day2s1 = dt_time.Rows[1][1].ToString();
                ModTime.day2e1 = dt_time.Rows[1][2].ToString();
                ModTime.day2s2 = dt_time.Rows[1][3].ToString();
                ModTime.day2e2 = dt_time.Rows[1][4].ToString();
                ModTime.day2s3 = dt_time.Rows[1][5].ToString();
                ModTime.day2e3 = dt_time.Rows[1][6].ToString();

                ModTime.day3s1 = dt_time.Rows[2][1].ToString();
                ModTime.day3e1 = dt_time.Rows[2][2].ToString();
                ModTime.day3s2 = dt_time.Rows[2][3].ToString();
                ModTime.day3e2 = dt_time.Rows[2][4].ToString();
                ModTime.day3s3 = dt_time.Rows[2][5].ToString();
                ModTime.day3e3 = dt_time.Rows[2][6].ToString();

                ModTime.day4s1 = dt_time.Rows[3][1].ToString();
                ModTime.day4e1 = dt_time.Rows[3][2].ToString();
                ModTime.day4s2 = dt_time.Rows[3][3].ToString();
                ModTime.day4e2 = dt_time.Rows[3][4].ToString();
                ModTime.day4s3 = dt_time.Rows[3][5].ToString();
                ModTime.day4e3 = dt_time.Rows[3][6].ToString();

                ModTime.day5s1 = dt_time.Rows[4][1].ToString();
                ModTime.day5e1 = dt_time.Rows[4][2].ToString();
                ModTime.day5s2 = dt_time.Rows[4][3].ToString();
                ModTime.day5e2 = dt_time.Rows[4][4].ToString();
                ModTime.day5s3 = dt_time.Rows[4][5].ToString();
                ModTime.day5e3 = dt_time.Rows[4][6].ToString();

                ModTime.day6s1 = dt_time.Rows[5][1].ToString();
                ModTime.day6e1 = dt_time.Rows[5][2].ToString();
                ModTime.day6s2 = dt_time.Rows[5][3].ToString();
                ModTime.day6e2 = dt_time.Rows[5][4].ToString();
                ModTime.day6s3 = dt_time.Rows[5][5].ToString();
                ModTime.day6e3 = dt_time.Rows[5][6].ToString();

                ModTime.day7s1 = dt_time.Rows[6][1].ToString();
                ModTime.day7e1 = dt_time.Rows[6][2].ToString();
                ModTime.day7s2 = dt_time.Rows[6][3].ToString();
                ModTime.day7e2 = dt_time.Rows[6][4].ToString();
                ModTime.day7s3 = dt_time.Rows[6][5].ToString();
                ModTime.day7e3 = dt_time.Rows[6][6].ToString();

                ModTime.holiday1s1 = dt_time.Rows[7][1].ToString();
                ModTime.holiday1e1 = dt_time.Rows[7][2].ToString();
                ModTime.holiday1s2 = dt_time.Rows[7][3].ToString();
                ModTime.holiday1e2 = dt_time.Rows[7][4].ToString();
                ModTime.holiday1s3 = dt_time.Rows[7][5].ToString();
                ModTime.holiday1e3 = dt_time.Rows[7][6].ToString();

                ModTime.holiday2s1 = dt_time.Rows[8][1].ToString();
                ModTime.holiday2e1 = dt_time.Rows[8][2].ToString();
                ModTime.holiday2s2 = dt_time.Rows[8][3].ToString();
                ModTime.holiday2e2 = dt_time.Rows[8][4].ToString();
                ModTime.holiday2s3 = dt_time.Rows[8][5].ToString();
                ModTime.holiday2e3 = dt_time.Rows[8][6].ToString();

                ModTime.holiday3s1 = dt_time.Rows[9][1].ToString();
                ModTime.holiday3e1 = dt_time.Rows[9][2].ToString();
                ModTime.holiday3s2 = dt_time.Rows[9][3].ToString();
                ModTime.holiday3e2 = dt_time.Rows[9][4].ToString();
                ModTime.holiday3s3 = dt_time.Rows[9][5].ToString();
                ModTime.holiday3e3 = dt_time.Rows[9][6].ToString();
                ModTime.Name = cb_Name.Text.Trim();
                int i = 0;
                // The schedule name decides the action: an existing name is updated under that
                // name's ID from the name list, and a new name is inserted.
                if (_bll.GetByName(CommonClass.GetlistDatabaseName(cmb_DBID),cb_Name.Text.Trim())>0)
                {
                    // Finds the ID of the typed name in the bound name list, doubling single
                    // quotes so a name like O'Neil forms a valid Select filter. If no row matches,
                    // ModTime.ID keeps the ID from the last refresh or selection.
                    DataRow[] found = ((DataTable)cb_Name.DataSource).Select("Name = '" + ModTime.Name.Replace("'", "''") + "'");
                    if (found.Length > 0)
                        ModTime.ID = Convert.ToInt32(found[0]["ID"]);
                    i = _bll.Update(CommonClass.GetlistDatabaseName(cmb_DBID),ModTime);
                }
                else
                    i = _bll.Add(CommonClass.GetlistDatabaseName(cmb_DBID),ModTime);

                // Reloads the names so an added schedule appears, then restores the typed name
                // because rebinding can change the text.
                InitCmbNameList();
                cb_Name.Text = ModTime.Name;

                // The success message appears only when the BLL reports more than zero affected
                // rows; a zero result shows nothing.
                if (i>0 )
                    MessageBox.Show("Success!");
            }
        }

        /// <summary>
        /// Validates an edited cell, then checks it against the other half of its start/end pair
        /// and updates invalidCells to match.
        /// </summary>
        private void dgvTimeZone_CellValueChanged(object sender, DataGridViewCellEventArgs e)
        {
           
            // A negative row index means a header cell, which holds no time value.
            if (e.RowIndex < 0) return;
            string cellValue = dgvTimeZone.Rows[e.RowIndex].Cells[e.ColumnIndex].Value.ToString();
            string partnerValue = "";

            // Accepts one or two hour digits, a colon, and one or two minute digits. Example:
            // "8:05" and "23:59" match, while "8" and "123:00" do not.
            Regex reg = new Regex(@"^[0-9]{1,2}:[0-9]{1,2}$");
            if (!reg.IsMatch(cellValue))
            {
                MessageBox.Show(ShowMsgInfos.GetInfo("Inputtimeformaterror", "Input time format error, please re-enter"));
                // Writes into the bound table rather than the cell, resetting the slot to 00:00,
                // and returns before the pair check.
                dt_time.Rows[e.RowIndex][e.ColumnIndex] = "00:00";
                return;
            }

            // Start columns are bound to names beginning "times" and sit just left of their end
            // column, so the partner is at +1. Every other column is treated as an end with its
            // partner at -1.
            if (dgvTimeZone.Columns[e.ColumnIndex].DataPropertyName.Contains("times"))
            {
                partnerValue = dt_time.Rows[e.RowIndex][e.ColumnIndex + 1].ToString();
                if (compareValues(cellValue, partnerValue))
                {
                    // The old keys for this pair are removed only when this cell's key is present.
                    // Because pairs are always added together, both halves leave at once.
                    if (invalidCells.Contains(e.RowIndex + "," + e.ColumnIndex))
                    {
                        invalidCells.Remove(e.RowIndex + "," + e.ColumnIndex);
                        invalidCells.Remove(e.RowIndex + "," + (e.ColumnIndex + 1));

                    }
                }
                else
                {
                    // Clearing the old keys before adding stops a pair that fails twice from being
                    // listed twice. For example, row 2 with start 18:00 and end 08:00 leaves
                    // exactly "2,1" and "2,2".
                    if (invalidCells.Contains(e.RowIndex + "," + e.ColumnIndex))
                    {
                        invalidCells.Remove(e.RowIndex + "," + e.ColumnIndex);
                        invalidCells.Remove(e.RowIndex + "," + (e.ColumnIndex + 1));
                    }
                    invalidCells.Add(e.RowIndex + "," + e.ColumnIndex);
                    invalidCells.Add(e.RowIndex + "," + (e.ColumnIndex + 1));
                }

            }
            else
            {
                // This cell is the end, so the argument order is swapped, giving compareValues the
                // start first.
                partnerValue = dt_time.Rows[e.RowIndex][e.ColumnIndex - 1].ToString();

                if (compareValues(partnerValue, cellValue))
                {
                    if (invalidCells.Contains(e.RowIndex + "," + e.ColumnIndex))
                    {
                        invalidCells.Remove(e.RowIndex + "," + e.ColumnIndex);
                        invalidCells.Remove(e.RowIndex + "," + (e.ColumnIndex - 1));
                    }
 
                }
                else
                {
                    if (invalidCells.Contains(e.RowIndex + "," + e.ColumnIndex))
                    {
                        invalidCells.Remove(e.RowIndex + "," + e.ColumnIndex);
                        invalidCells.Remove(e.RowIndex + "," + (e.ColumnIndex - 1));
                    }

                    invalidCells.Add(e.RowIndex + "," + e.ColumnIndex);
                    invalidCells.Add(e.RowIndex + "," + (e.ColumnIndex - 1));
                }
            }
        }

        /// <summary>
        /// Checks one start/end pair and returns true only when both parse as H:M, times are at most 24:00,
        /// minutes are 0–59 and start is before end. Any out-of-range part shows its own message
        /// box before returning false. Example: "08:30","17:00" gives true; "17:00","08:30" gives
        /// false.
        /// </summary>
        private bool compareValues(string start, string end)
        {
            // Two parts are required. The regex in the caller already limits each part to one or
            // two digits, so the conversions below stay between 0 and 99.
            string[] startTmp = start.Split(':');
            string[] endTmp = end.Split(':');

            if (startTmp.Length != 2 || endTmp.Length != 2)
            {
                return false;
            }
            int startH = Convert.ToInt16(startTmp[0]);
            int startM = Convert.ToInt16(startTmp[1]);
            int endH = Convert.ToInt16(endTmp[0]);
            int endM = Convert.ToInt16(endTmp[1]);

            // Exactly 24:00 is accepted as a bound, while anything past it, such as 24:01 or
            // 25:00, is rejected.
            if (startH > 24 || startH == 24 && startM > 0)
            {
                MessageBox.Show(ShowMsgInfos.GetInfo("Hoursshouldnotexceed", "Hours should not exceed 24:00"));
                return false;
            }

            if (endH > 24 || endH == 24 && endM > 0)
            {
                MessageBox.Show(ShowMsgInfos.GetInfo("Hoursshouldnotexceed", "Hours should not exceed 24:00"));
                return false;
            }
            if (startM > 59)
            {
                MessageBox.Show(ShowMsgInfos.GetInfo("Minutesshouldnotexceed", "Minutes should not exceed 59"));
                return false;
            }

            if (endM > 59)
            {
                MessageBox.Show(ShowMsgInfos.GetInfo("Minutesshouldnotexceed", "Minutes should not exceed 59"));
                return false;
            }

            // Equal or reversed times fail, except for the empty slot: "00:00","00:00" returns
            // true. The exception compares the start text exactly, so "0:0","0:0" returns false.
            if (startH > endH)
                return false;
            else if (startH == endH & startM >= endM)
            {

                if (start != "00:00")
                {
                    return false;
                }
                else
                    return true;
            }
            return true;

        }

        /// <summary>
        /// Starts a blank schedule: clears the name and the invalid-cell list, then fills all ten
        /// rows with 00:00. A Save then adds a record once a new name is typed, unless the name
        /// already exists.
        /// </summary>
        private void btn_New_Click(object sender, EventArgs e)
        {
            dt_time.Rows.Clear();
            cb_Name.Text = "";
            invalidCells = new List<string>();
            for (int i = 0; i < 10; i++)
            {
                DataRow dr = dt_time.NewRow();

                dr[0] = _names[i];

                dr[1] = "00:00";
                dr[2] = "00:00";
                dr[3] = "00:00";
                dr[4] = "00:00";
                dr[5] = "00:00";
                dr[6] = "00:00";
                dt_time.Rows.Add(dr);
            }

            // Marks the blank rows as unchanged so they form the new starting state.
            dt_time.AcceptChanges();
        }

        /// <summary>
        /// Loads the record for the chosen ID into dt_time and makes it the current ID for Save.
        /// </summary>
        private void cb_Name_SelectedIndexChanged(object sender, EventArgs e)
        {
            int i = Utils.Tools.TryConvertToInt32(cb_Name.SelectedValue, 0);

            // A value of 0 from the conversion ends the handler without loading anything.
            if (i == 0)
                return;

            // Ignores the selection changes raised while the control is still being set up.
            if (!_isLoadDefaultData)
                return;
            DataTable dt = _bll.GetByID(CommonClass.GetlistDatabaseName(cmb_DBID),i);
            RefreshTimeZone(dt);

            ModTime.ID = i;
            // Errors recorded for the previous schedule do not apply to the newly loaded one, so
            // the list is cleared.
            invalidCells  = new List<string>();
        }

        /// <summary>
        /// Deletes the selected schedule after a Yes/No prompt. The schedule with ID 1 is refused
        /// as the default.
        /// </summary>
        private void btn_Delete_Click(object sender, EventArgs e)
        {

            if(Utils.Tools.TryConvertToInt32(cb_Name.SelectedValue, 0) == 1)
            {
                MessageBox.Show(ShowMsgInfos.GetInfo("cannotdeletetimezone.", "Default time zone can not delete."));
                return;
            }
            if (MessageBox.Show(ShowMsgInfos.GetInfo("deletethistimeslot?", "Do you want to delete this time slot?"), ShowMsgInfos.GetInfo("OKCancel", "OK Cancel"), MessageBoxButtons.YesNo, MessageBoxIcon.Hand)
                == DialogResult.Yes)
            {
                if (_bll.Delete(CommonClass.GetlistDatabaseName(cmb_DBID), Utils.Tools.TryConvertToInt32(cb_Name.SelectedValue, 0)) > 0)
                {
                    // Selection moves to the first item before the list is rebound without the
                    // deleted name.
                    cb_Name.SelectedIndex = 0;
                    InitCmbNameList();

                    MessageBox.Show(ShowMsgInfos.GetInfo("OperateSuccess", "Operate success!"));
                }
            }
        }
        /// <summary>
        /// Declared in this half of the partial class; InitializeComponent creates and lays out
        /// these controls.
        /// </summary>
        Label label1;
        LabelX label_Name;
        private ComboBoxX cb_Name;
        Button btn_Save;
        Button btn_Delete;
        Button btn_New;
        /// <summary>
        /// Fills the database picker again using the same call that Load makes.
        /// </summary>
        private void pB_Set_Click(object sender, EventArgs e)
        {
            CommonClass.listDataFillDatabase("", ref cmb_DBID, true);
        }
        /// <summary>
        /// Declared here and created by InitializeComponent.
        /// </summary>
        Label labMsgAtt;

        /// <summary>
        /// Wired to the database picker's selection change. Its body is empty, so choosing another
        /// database affects only the later calls that read cmb_DBID.
        /// </summary>
        private void cmb_DBID_SelectedIndexChanged(object sender, EventArgs e)
        {
        }
    }
}
