/*
 * Keeps one XML language file per culture, applies its translated texts to Windows Forms controls,
 * and writes the controls' current texts back into it. Load chooses the file from Lang, creating a
 * skeleton file when none exists, and fills the shared static doc and root. Every reader and
 * writer below then works on that one in-memory document until Save writes it to disk. LocaleForm
 * reads a form's name-to-text table through ReadResource, applies it through the Controls tree and
 * through reflected fields, then calls OutInfos, which records each supported control's name and
 * text under that form's Controls node and saves. Other helpers keep name/value "Add" entries,
 * combo-box option tables and table/field titles under further root children, and construct form
 * and user-control types with placeholder arguments.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.Reflection;
using System.Windows.Forms;
using System.Xml;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Data;

namespace ConfigManager
{
    public static class LanguageHelper
    {
        /// <summary>
        /// Written as the VerXml data value when Load has to create a new language file; nothing in
        /// this class reads it back.
        /// </summary>
        public static string CurrentVersion = "1.0.0.0";

        #region 私有变量
        /// <summary>
        /// Stays null until Lang is set to a non-blank culture name; through m_lang it decides
        /// which language_*.xml file Load reads and Save writes.
        /// </summary>
        private static CultureInfo curCulture = null;
        /// <summary>
        /// The one document every method reads and edits; Load replaces its content, and changes
        /// reach disk only when Save runs.
        /// </summary>
        private static XmlDocument doc = new XmlDocument();
        /// <summary>
        /// Document element of doc; null until Load has run, and the methods that check it return
        /// an empty table or null before then.
        /// </summary>
        private static XmlNode root;
        #endregion

        #region 属性
        /// <summary>
        /// When no culture has been chosen, returns a fresh en-US CultureInfo on each call without
        /// storing it, so Lang stays empty.
        /// </summary>
        public static CultureInfo CurCulture
        {
            get
            {
                if (curCulture == null)
                    return new CultureInfo("en-US");
                else
                    return curCulture;
            }
        }
        /// <summary>
        /// The getter yields the culture's TextInfo.CultureName, e.g. "zh-CN", or an empty string
        /// when none is set. The setter ignores null or blank input, and an unknown name makes
        /// GetCultureInfo throw CultureNotFoundException.
        /// </summary>
        private static string m_lang
        {
            get
            {
                if (curCulture == null)
                    return string.Empty;
                else
                    return curCulture.TextInfo.CultureName;
            }
            set
            {
                if (!string.IsNullOrWhiteSpace(value))
                    curCulture = CultureInfo.GetCultureInfo(value);
            }
        }
        /// <summary>
        /// Public wrapper over m_lang; setting it only changes which file the next Load or Save
        /// uses and does not reload doc.
        /// </summary>
        public static string Lang
        {
            get
            {
                return m_lang;
            }
            set
            {
                m_lang = value;
            }
        }
        #endregion

        #region 方法
        /// <summary>
        /// Uses whatever Lang holds; if it was never set the name is empty and the file resolves to
        /// "language_.xml".
        /// </summary>
        public static void Load()
        {
            Load(Lang);
        }
        /// <summary>
        /// Resolves the Languages folder under the application base directory, then either loads
        /// the culture's file or writes and loads a minimal skeleton, so doc and root are set
        /// afterwards in both cases.
        /// </summary>
        private static void Load(string lang)
        {
            DirectoryInfo languages = new DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory + "\\\\Languages");
            // Creating the folder first lets the StreamWriter below create the skeleton file
            // without a missing-directory error.
            if (!languages.Exists)
            {
                languages.Create();
            }
            // File name is language_<lang>.xml, e.g. lang "de-DE" gives language_de-DE.xml; Save
            // builds the same name from m_lang.
            FileInfo curLang = new FileInfo(languages.FullName + "\\language_" + lang + ".xml");
            if (curLang.Exists)
            {
                // doc.Load replaces the document's whole content, so nodes obtained before this
                // call no longer belong to the current tree; malformed XML throws out of Load.
                doc.Load(curLang.FullName);
                root = doc.DocumentElement;
            }
            else
            {
                // The skeleton has a Resource root whose LanType attribute is the en-US native
                // name, a VerXml/data element carrying CurrentVersion, and one Form named MainForm
                // with an empty Controls list.
                StreamWriter sw = new StreamWriter(curLang.FullName);
                sw.Write("<?xml version=\"1.0\" encoding=\"utf-8\"?><Resource LanType = '" + CultureInfo.GetCultureInfo("en-US").NativeName + "'><VerXml><data value = \"" + CurrentVersion + "\"/></VerXml><Form><Name>MainForm</Name><Controls></Controls></Form></Resource>");
                sw.Flush();
                sw.Close();
                sw = null;
                // The same markup is parsed in memory rather than read back from the file just
                // written, so disk and doc start out identical.
                doc.LoadXml("<?xml version=\"1.0\" encoding=\"utf-8\"?><Resource LanType = '" + CultureInfo.GetCultureInfo("en-US").NativeName + "'><VerXml><data value = \"" + CurrentVersion + "\"/></VerXml><Form><Name>MainForm</Name><Controls></Controls></Form></Resource>");
                root = doc.DocumentElement;
            }
        }
        /// <summary>
        /// Builds a Hashtable from lower-cased control name to translated text for one form; the
        /// result is never null and is empty when Load has not run or the form has no entries.
        /// </summary>
        public static Hashtable ReadResource(string frmName)
        {
            Hashtable langtable = new Hashtable();
            if (root != null)
            {
                try
                {
                    // Selects each Control under the Form whose Name child equals frmName exactly;
                    // the XPath match is case-sensitive, while the keys stored below are
                    // lower-cased.
                    XmlNodeList frmCtlNodes = root.SelectNodes("Form[Name='" + frmName + "']/Controls/Control");
                    if (frmCtlNodes != null && frmCtlNodes.Count > 0)
                    {
                        foreach (XmlNode frmCtrlNode in frmCtlNodes)
                        {
                            // Pumps pending window messages between entries so the UI keeps
                            // responding while a long list is read.
                            Application.DoEvents();
                            try
                            {
                                // Only Control elements with exactly two attributes, the first
                                // named "name" in any case, are used; e.g. <Control name="btnOK"
                                // text="OK"/> gives key "btnok" with value "OK".
                                if (frmCtrlNode.Attributes != null && frmCtrlNode.Attributes.Count == 2 && frmCtrlNode.Attributes[0].Name.ToLower() == "name")
                                {
                                    // A repeated name makes Hashtable.Add throw ArgumentException,
                                    // which the FormatException handler does not catch, so the
                                    // outer handler ends the scan and the entries read so far are
                                    // returned.
                                    langtable.Add(frmCtrlNode.Attributes[0].Value.ToLower(), frmCtrlNode.Attributes[1].Value);
                                }
                            }
                            catch (FormatException fe)
                            {
                                Console.WriteLine(fe.ToString());
                            }
                        }
                    }
                }
                catch
                {
                }
            }
            return langtable;
        }
        /// <summary>
        /// Accepts any object through dynamic; it must expose Controls, and only a Form also gets
        /// its caption set. Translation errors are traced, then OutInfos always runs to write the
        /// resulting texts back to the file and save it.
        /// </summary>
        public static void LocaleForm(dynamic form, string frmName, bool onlyText = false)
        {
            Hashtable langtable = null;
            if (form != null && !string.IsNullOrEmpty(frmName))
            {
                langtable = ReadResource(frmName);
                if (langtable == null)
                {
                    langtable = new Hashtable();
                }
                try
                {
                    Form frm = form as Form;
                    if (frm != null)
                    {
                        // The caption's entry is keyed by the form name itself, the same key
                        // OutInfos writes through SetControlNodeValue(formName, frm.Text, node).
                        if (langtable.Contains(frmName.ToLower()))
                        {
                            string value = (string)langtable[frmName.ToLower()];
                            if (!string.IsNullOrEmpty(value))
                            {
                                frm.Text = value;
                            }
                        }
                    }
                    // The Controls walk reaches only Control instances; tool strip items, grid
                    // columns and column headers are reached through the field scan in FillProps.
                    FillSubControls(form.Controls, langtable);
                    if (!onlyText)
                    {
                        // With onlyText set, field-based items such as grid columns, menu items
                        // and combo-box fonts are left unchanged.
                        FillProps(form, langtable);
                    }
                }
                catch (Exception ex)
                {
                    Trace.WriteLine(ex.Message);
                }
                OutInfos(form, frmName);
            }
        }
        /// <summary>
        /// Depth-first walk of the control tree: each control whose lower-cased Name is a key gets
        /// its Text replaced, and children are visited whether or not their parent matched.
        /// langtable must not be null.
        /// </summary>
        public static void FillSubControls(Control.ControlCollection controls, Hashtable langtable)
        {
            foreach (Control c in controls)
            {
                if (langtable.Contains(c.Name.ToLower()))
                {
                    SetControlTextByName(c, langtable);
                }
                if (c.Controls.Count > 0)
                {
                    FillSubControls(c.Controls, langtable);
                }
            }
        }
        /// <summary>
        /// Reflects the instance fields declared on the object's runtime type, public and
        /// non-public, and dispatches on the exact declared field type, so a field typed as a
        /// subclass, e.g. a custom Button subclass, matches no branch. Each field has its own try,
        /// so one failure is traced and the scan goes on.
        /// </summary>
        public static void FillProps(object form, Hashtable langtable)
        {
            FieldInfo[] fieldInfos = form.GetType().GetFields(BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic);
            for (int i = 0; i < fieldInfos.Length; i++)
            {
                try
                {
                    // Lets queued UI messages run between fields, since a designer form can
                    // declare many of them.
                    Application.DoEvents();
                    if (typeof(Label) == fieldInfos[i].FieldType)
                    {
                        SetLable(fieldInfos[i], form, langtable);
                    }
                    else if (typeof(Button) == fieldInfos[i].FieldType)
                    {
                        SetBotton(fieldInfos[i], form, langtable);
                    }
                    else if (typeof(DataGridViewTextBoxColumn) == fieldInfos[i].FieldType)
                    {
                        SetDataGridViewTextBoxColumn(fieldInfos[i], form, langtable);
                    }
                    else if (typeof(DataGridViewCheckBoxColumn) == fieldInfos[i].FieldType)
                    {
                        SetDataGridViewCheckBoxColumn(fieldInfos[i], form, langtable);
                    }
                    else if (typeof(CheckBox) == fieldInfos[i].FieldType)
                    {
                        // A null field value is passed on and ignored, because
                        // SetControlTextByName checks for null first.
                        CheckBox cb = (CheckBox)fieldInfos[i].GetValue(form);
                        SetControlTextByName(cb, langtable);
                    }
                    else if (typeof(RadioButton) == fieldInfos[i].FieldType)
                    {
                        RadioButton rb = (RadioButton)fieldInfos[i].GetValue(form);
                        SetControlTextByName(rb, langtable);
                    }
                    else if (typeof(ColumnHeader) == fieldInfos[i].FieldType)
                    {
                        ColumnHeader ch = (ColumnHeader)fieldInfos[i].GetValue(form);
                        SetControlTextByName(ch, langtable);
                    }
                    else if (typeof(LinkLabel) == fieldInfos[i].FieldType)
                    {
                        LinkLabel ll = (LinkLabel)fieldInfos[i].GetValue(form);
                        SetControlTextByName(ll, langtable);
                    }
                    else if (typeof(DataGridViewComboBoxColumn) == fieldInfos[i].FieldType)
                    {
                        SetDataGridViewComboBoxColumn(fieldInfos[i], form, langtable);
                    }
                    else if (typeof(TextBox) == fieldInfos[i].FieldType)
                    {
                        LocalizeWinFormTextBox(fieldInfos[i], form, langtable);
                    }
                    else if (typeof(ComboBox) == fieldInfos[i].FieldType)
                    {
                        // ComboBox fields get no translated text; only their font is set to the
                        // shared default font.
                        ComboBox cmb = (ComboBox)fieldInfos[i].GetValue(form);
                        if (cmb != null)
                        {
                            cmb.Font = GlobalVaribles.DefaultFont;
                        }
                    }
                    else if (typeof(ToolStripStatusLabel) == fieldInfos[i].FieldType)
                    {
                        ToolStripStatusLabel tssl = (ToolStripStatusLabel)fieldInfos[i].GetValue(form);
                        SetControlTextByName(tssl, langtable);
                    }
                    else if (typeof(ToolStripLabel) == fieldInfos[i].FieldType)
                    {
                        ToolStripLabel tsl = (ToolStripLabel)fieldInfos[i].GetValue(form);
                        SetControlTextByName(tsl, langtable);
                    }
                    else if (typeof(ToolStripDropDownButton) == fieldInfos[i].FieldType)
                    {
                        ToolStripDropDownButton tsb = (ToolStripDropDownButton)fieldInfos[i].GetValue(form);
                        SetControlTextByName(tsb, langtable);
                        // Only the direct drop-down items are translated; items nested in a
                        // sub-menu of an item are not visited.
                        if (tsb.HasDropDownItems)
                        {
                            for (int j = 0; j < tsb.DropDownItems.Count; j++)
                            {
                                // Held as dynamic so Name and Text resolve on whichever
                                // ToolStripItem subtype is stored.
                                dynamic control = tsb.DropDownItems[j];
                                if (control != null && !string.IsNullOrWhiteSpace(control.Name) && langtable.ContainsKey(control.Name.ToLower()))
                                {
                                    string value = (string)langtable[control.Name.ToLower()];
                                    if (!string.IsNullOrEmpty(value))
                                    {
                                        control.Text = value;
                                    }
                                }
                            }
                        }
                    }
                    else if (typeof(ToolStripButton) == fieldInfos[i].FieldType)
                    {
                        ToolStripButton tsb = (ToolStripButton)fieldInfos[i].GetValue(form);
                        SetControlTextByName(tsb, langtable);
                    }
                    else if (typeof(ToolStripMenuItem) == fieldInfos[i].FieldType)
                    {
                        ToolStripMenuItem tsb = (ToolStripMenuItem)fieldInfos[i].GetValue(form);
                        SetControlTextByName(tsb, langtable);
                    }
                    else if (typeof(ToolStripItem) == fieldInfos[i].FieldType)
                    {
                        ToolStripItem tsb = (ToolStripItem)fieldInfos[i].GetValue(form);
                        SetControlTextByName(tsb, langtable);
                    }
                    else if (typeof(GroupBox) == fieldInfos[i].FieldType)
                    {
                        GroupBox gb = (GroupBox)fieldInfos[i].GetValue(form);
                        SetControlTextByName(gb, langtable);
                    }
                    else if (typeof(TabPage) == fieldInfos[i].FieldType)
                    {
                        TabPage tp = (TabPage)fieldInfos[i].GetValue(form);
                        SetControlTextByName(tp, langtable);
                    }
                    else if (typeof(TreeView) == fieldInfos[i].FieldType)
                    {
                        // Tree nodes are not controls in form.Controls, so they are reached only
                        // through this field.
                        SetTreeView(fieldInfos[i], form, langtable);
                    }
                }
                catch (Exception ex)
                {
                    Trace.WriteLine(ex.ToString());
                }
            }
        }
        /// <summary>
        /// Applies the label's translation, then, when the customized font setting is on and the
        /// label does not auto-size, sets its height to the measured height of the new text while
        /// keeping the width. The float result is truncated, e.g. 17.6 becomes 17.
        /// </summary>
        private static void SetLable(FieldInfo field, object form, Hashtable langtable)
        {
            Label lbl = (Label)field.GetValue(form);
            if (lbl != null)
            {
                if (langtable.ContainsKey(lbl.Name.ToLower()))
                {
                    SetControlTextByName(lbl, langtable);
                }

                if (GlobalVaribles.UseCustomizedFont)
                {
                    if (!lbl.AutoSize)
                        lbl.Size = new Size(lbl.Size.Width, (int)lbl.CreateGraphics().MeasureString(lbl.Text, lbl.Font).Height);
                }
            }
        }
        /// <summary>
        /// Sets Button.Text when the button's lower-cased name is a key; a null field is skipped.
        /// </summary>
        private static void SetBotton(FieldInfo field, object form, Hashtable langtable)
        {
            Button btn = (Button)field.GetValue(form);
            if (btn != null && langtable.ContainsKey(btn.Name.ToLower()))
            {
                SetControlTextByName(btn, langtable);
            }
        }
        /// <summary>
        /// Grid columns carry their caption in HeaderText rather than Text, so they are set
        /// directly instead of through SetControlTextByName.
        /// </summary>
        private static void SetDataGridViewTextBoxColumn(FieldInfo field, object form, Hashtable langtable)
        {
            DataGridViewTextBoxColumn tbc = (DataGridViewTextBoxColumn)field.GetValue(form);
            if (tbc != null && langtable.ContainsKey(tbc.Name.ToLower()))
            {
                string value = (string)langtable[tbc.Name.ToLower()];
                if (!string.IsNullOrEmpty(value))
                {
                    tbc.HeaderText = value;
                }
            }
        }
        /// <summary>
        /// Same lookup as the text-box column, for check-box columns.
        /// </summary>
        private static void SetDataGridViewCheckBoxColumn(FieldInfo field, object form, Hashtable langtable)
        {
            DataGridViewCheckBoxColumn cbc = (DataGridViewCheckBoxColumn)field.GetValue(form);
            if (cbc != null && langtable.ContainsKey(cbc.Name.ToLower()))
            {
                string value = (string)langtable[cbc.Name.ToLower()];
                if (!string.IsNullOrEmpty(value))
                {
                    cbc.HeaderText = value;
                }
            }
        }
        /// <summary>
        /// Translates the root nodes and their direct children only; deeper nodes keep their text.
        /// Reading a missing key from a Hashtable returns null, so the IsNullOrEmpty check also
        /// covers names without an entry.
        /// </summary>
        private static void SetTreeView(FieldInfo fieldInfo, object form, Hashtable langtable)
        {
            TreeView tv = (TreeView)fieldInfo.GetValue(form);
            if (tv != null)
            {
                foreach (TreeNode rn in tv.Nodes)
                {
                    string value = (string)langtable[rn.Name.ToLower()];
                    if (!string.IsNullOrEmpty(value))
                    {
                        rn.Text = (string)langtable[rn.Name.ToLower()];
                    }
                    foreach (TreeNode cn in rn.Nodes)
                    {
                        value = (string)langtable[cn.Name.ToLower()];
                        if (!string.IsNullOrEmpty(value))
                        {
                            cn.Text = value;
                        }
                    }
                }
            }
        }
        /// <summary>
        /// Same lookup as the text-box column, for combo-box columns.
        /// </summary>
        private static void SetDataGridViewComboBoxColumn(FieldInfo fieldInfo, object form, Hashtable langtable)
        {
            DataGridViewComboBoxColumn tbc = (DataGridViewComboBoxColumn)fieldInfo.GetValue(form);
            if (tbc != null && langtable.ContainsKey(tbc.Name.ToLower()))
            {
                string value = (string)langtable[tbc.Name.ToLower()];
                if (!string.IsNullOrEmpty(value))
                {
                    tbc.HeaderText = value;
                }
            }
        }
        private static void LocalizeWinFormTextBox(FieldInfo fieldInfo, object form, Hashtable langtable)
        {
            TextBox win_textBox = fieldInfo.GetValue(form) as TextBox;
        }
        /// <summary>
        /// Resolves Name and Text at run time, so it serves both Controls and ToolStripItems; an
        /// object lacking either property throws a binder exception, which the callers catch. A
        /// blank name or an empty translation leaves the text as it is.
        /// </summary>
        private static void SetControlTextByName(dynamic control, Hashtable langtable)
        {
            if (control != null && !string.IsNullOrWhiteSpace(control.Name) && langtable.ContainsKey(control.Name.ToLower()))
            {
                string value = (string)langtable[control.Name.ToLower()];
                if (!string.IsNullOrEmpty(value))
                {
                    control.Text = value;
                }
            }
        }
        /// <summary>
        /// Same lookup as SetControlTextByName, but writes a Caption property resolved at run time.
        /// </summary>
        private static void SetControlCaptionByName(dynamic control, Hashtable langtable)
        {
            if (control != null && !string.IsNullOrWhiteSpace(control.Name) && langtable.ContainsKey(control.Name.ToLower()))
            {
                string value = (string)langtable[control.Name.ToLower()];
                if (!string.IsNullOrEmpty(value))
                {
                    control.Caption = value;
                }
            }
        }
        /// <summary>
        /// Writes the texts the object shows now into the form's Controls node: the form caption,
        /// context-menu items, child controls, then the value of every instance field, and finally
        /// saves. Controls reached both as a child and as a field simply overwrite their own entry.
        /// Nested containers recurse with the same node and each level calls Save again.
        /// </summary>
        public static void OutInfos(dynamic cont, string formName, XmlNode node = null)
        {
            if (!string.IsNullOrEmpty(formName))
            {
                // Callers recursing from OutControls pass the node on, so every nested control is
                // recorded under the top form's entry.
                if (node == null)
                    node = GetFromControlsNode(formName);
                if (node != null)
                {
                    try
                    {
                        if (cont is Form)
                        {
                            Form frm = cont as Form;
                            if (frm != null)
                            {
                                SetControlNodeValue(formName, frm.Text, node);
                            }
                            Application.DoEvents();
                        }

                        // cont is dynamic here, so it must expose ContextMenuStrip and Controls;
                        // OutInfos is only called for forms, group boxes, panels and similar
                        // controls.
                        if (cont.ContextMenuStrip != null)
                        {
                            foreach (dynamic item in cont.ContextMenuStrip.Items)
                            {
                                OutControls(item, formName, node);
                            }
                            Application.DoEvents();
                        }

                        if (cont.Controls.Count > 0)
                        {
                            Control.ControlCollection subControls = cont.Controls;
                            for (int i = 0; i < subControls.Count; i++)
                            {
                                OutControls(subControls[i], formName, node);
                            }
                            Application.DoEvents();
                        }

                        // Fields cover controls the Controls walk misses, such as tab-page
                        // contents, columns and tool strip items; non-UI fields fall through to
                        // the final branch of OutControls.
                        FieldInfo[] fieldInfos = cont.GetType().GetFields(BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic);
                        for (int i = 0; i < fieldInfos.GetLength(0); i++)
                        {
                            OutControls(fieldInfos[i].GetValue(cont), formName, node);
                        }

                        Application.DoEvents();
                        // Writes the whole document on every call, including each recursive call
                        // for a nested container.
                        Save();
                    }
                    catch (Exception ex)
                    {
                        Console.WriteLine(ex.ToString());
                    }
                }
            }
        }
        /// <summary>
        /// Dispatches with "is", which also matches derived types, so order matters:
        /// ToolStripStatusLabel derives from ToolStripLabel and is tested first, and
        /// TableLayoutPanel is tested before Panel. Grid columns record HeaderText, while the other
        /// item types record Text.
        /// </summary>
        private static void OutControls(object cont, string formName, XmlNode node)
        {
            if (cont != null)
            {
                if (cont is Label)
                {
                    Label lbl = (Label)cont;
                    OutControlNameText(lbl, node);
                }
                else if (cont is Button)
                {
                    Button btn = (Button)cont;
                    OutControlNameText(btn, node);
                }
                else if (cont is DataGridViewTextBoxColumn)
                {
                    DataGridViewTextBoxColumn tbc = (DataGridViewTextBoxColumn)cont;
                    OutControlNameHeaderHext(tbc, node);
                }
                else if (cont is DataGridViewCheckBoxColumn)
                {
                    DataGridViewCheckBoxColumn tbc = (DataGridViewCheckBoxColumn)cont;
                    OutControlNameHeaderHext(tbc, node);
                }
                else if (cont is CheckBox)
                {
                    CheckBox cb = (CheckBox)cont;
                    OutControlNameText(cb, node);
                }
                else if (cont is RadioButton)
                {
                    RadioButton rb = (RadioButton)cont;
                    OutControlNameText(rb, node);
                }
                else if (cont is ColumnHeader)
                {
                    ColumnHeader ch = (ColumnHeader)cont;
                    OutControlNameText(ch, node);
                }
                else if (cont is LinkLabel)
                {
                    LinkLabel ll = (LinkLabel)cont;
                    OutControlNameText(ll, node);
                }
                else if (cont is DataGridViewComboBoxColumn)
                {
                    DataGridViewComboBoxColumn tbc = (DataGridViewComboBoxColumn)cont;
                    OutControlNameHeaderHext(tbc, node);
                }
                else if (cont is ToolStripStatusLabel)
                {
                    ToolStripStatusLabel tssl = (ToolStripStatusLabel)cont;
                    OutControlNameText(tssl, node);
                }
                else if (cont is ToolStripLabel)
                {
                    ToolStripLabel tsl = (ToolStripLabel)cont;
                    OutControlNameText(tsl, node);
                }
                else if (cont is ToolStripDropDownButton)
                {
                    ToolStripDropDownButton tsb = (ToolStripDropDownButton)cont;
                    OutControlNameText(tsb, node);
                    // Drop-down children are handled recursively, so nested menus are recorded
                    // too, unlike FillProps, which stops at one level.
                    if (tsb.HasDropDownItems)
                    {
                        foreach (ToolStripItem tsbin in tsb.DropDownItems)
                        {
                            OutControls(tsbin, formName, node);
                        }
                    }
                }
                else if (cont is ToolStripButton)
                {
                    ToolStripButton tsb = (ToolStripButton)cont;
                    OutControlNameText(tsb, node);
                }
                else if (cont is ToolStripMenuItem)
                {
                    ToolStripMenuItem tsb = (ToolStripMenuItem)cont;
                    OutControlNameText(tsb, node);
                }
                else if (cont is ToolStripItem)
                {
                    ToolStripItem tsb = (ToolStripItem)cont;
                    OutControlNameText(tsb, node);
                }
                else if (cont is GroupBox)
                {
                    GroupBox gb = (GroupBox)cont;
                    OutControlNameText(gb, node);
                    // Records the group box caption, then its contents under the same form node.
                    OutInfos(gb, formName, node);
                }
                else if (cont is TabPage)
                {
                    TabPage tp = (TabPage)cont;
                    OutControlNameText(tp, node);
                }
                else if (cont is TreeView)
                {
                    TreeView tv = (TreeView)cont;
                    OutTreeView(cont, node);
                }
                else if (cont is ToolStrip)
                {
                    ToolStrip ts = (ToolStrip)cont;
                    foreach (ToolStripItem tsitem in ts.Items)
                    {
                        OutControls(tsitem, formName, node);
                    }
                }
                else if (cont is ContextMenuStrip)
                {
                    ContextMenuStrip cms = (ContextMenuStrip)cont;
                    foreach (ToolStripItem tsitem in cms.Items)
                    {
                        OutControls(tsitem, formName, node);
                    }
                }
                else if (cont is TableLayoutPanel)
                {
                    TableLayoutPanel tlp = (TableLayoutPanel)cont;
                    OutInfos(tlp, formName, node);
                }
                else if (cont is Panel)
                {
                    Panel p = (Panel)cont;
                    OutInfos(p, formName, node);
                }
                else
                {
                    // Unlisted containers that have children are skipped without a message; their
                    // children declared as form fields are still recorded through the field scan.
                    if (cont is Control && (cont as Control).Controls.Count > 0)
                    {
                    }
                    else
                        Trace.WriteLine("Not Support " + cont.GetType().ToString());
                }
            }
        }
        /// <summary>
        /// Finds the Controls node of the form whose first child is Name with InnerText equal to
        /// frmName, compared case-sensitively, and returns that form's second child. When none
        /// matches, it appends a new Form/Name/Controls group and returns the new Controls. It
        /// returns null before Load, so OutInfos then writes nothing.
        /// </summary>
        private static XmlNode GetFromControlsNode(string frmName)
        {
            if (root != null)
            {
                // Get Form
                XmlNodeList frmNodes = root.ChildNodes;
                if (frmNodes != null && frmNodes.Count != 0)
                {
                    for (int i = 0; i < frmNodes.Count; i++)
                    {
                        if (frmNodes[i].Name.ToLower() == "form")
                        {
                            XmlNodeList frmChildNodes = frmNodes[i].ChildNodes;
                            // A form element needs at least two children, Name then Controls, to
                            // be considered.
                            if (frmChildNodes != null && frmChildNodes.Count > 1)
                            {
                                if (frmChildNodes[0].Name.ToLower() == "name" && frmChildNodes[0].InnerText == frmName)
                                {
                                    return frmChildNodes[1];
                                }
                            }
                        }
                    }
                }
                // New Form
                XmlNode frmNode = doc.CreateNode(XmlNodeType.Element, "Form", "");
                root.AppendChild(frmNode);
                XmlNode fNameNode = doc.CreateNode(XmlNodeType.Element, "Name", "");
                // Set through InnerXml, so the form name is parsed as XML content rather than
                // stored as escaped text.
                fNameNode.InnerXml = frmName;
                frmNode.AppendChild(fNameNode);
                XmlNode frmCtlNode = doc.CreateNode(XmlNodeType.Element, "Controls", "");
                frmNode.AppendChild(frmCtlNode);
                return frmCtlNode;
            }
            return null;
        }
        /// <summary>
        /// Create-or-update of one Control entry: the first child with exactly two attributes whose
        /// first attribute value equals nodeName, ignoring case, gets its second attribute
        /// replaced. For example, an entry name="BtnOk" text="OK" becomes text="Cancel" for
        /// ("btnok", "Cancel"). With no match, a new &lt;Control name text&gt; is appended.
        /// </summary>
        private static void SetControlNodeValue(string nodeName, string nodeValue, XmlNode node)
        {
            if (node != null)
            {
                XmlNodeList nodes = node.ChildNodes;
                Boolean flag = false;
                if (nodes != null && nodes.Count != 0)
                {
                    for (int i = 0; i < nodes.Count; i++)
                    {
                        if (nodes[i].Attributes != null && nodes[i].Attributes.Count == 2 && nodes[i].Attributes[0].Value.ToLower() == nodeName.ToLower())
                        {
                            nodes[i].Attributes[1].Value = nodeValue;
                            flag = true;
                            break;
                        }
                    }
                }
                if (!flag)
                {
                    //New Control
                    XmlNode ctrlNode = doc.CreateNode(XmlNodeType.Element, "Control", "");
                    XmlAttribute nameAttr = doc.CreateAttribute("name");
                    nameAttr.Value = nodeName;
                    ctrlNode.Attributes.Append(nameAttr);
                    nameAttr = doc.CreateAttribute("text");
                    nameAttr.Value = nodeValue;
                    ctrlNode.Attributes.Append(nameAttr);
                    node.AppendChild(ctrlNode);
                }
            }
        }
        /// <summary>
        /// Records the control's run-time Name and Text; used for every Text-bearing item in
        /// OutControls.
        /// </summary>
        public static void OutControlNameText(dynamic control, XmlNode node)
        {
            if (control != null)
            {
                SetControlNodeValue(control.Name, control.Text, node);
            }
        }
        /// <summary>
        /// Records Name with HeaderText, for DataGridView columns.
        /// </summary>
        public static void OutControlNameHeaderHext(dynamic control, XmlNode node)
        {
            if (control != null)
            {
                SetControlNodeValue(control.Name, control.HeaderText, node);
            }
        }
        /// <summary>
        /// Records Name with a Caption property resolved at run time.
        /// </summary>
        public static void OutControlNameCaption(dynamic control, XmlNode node)
        {
            if (control != null)
            {
                SetControlNodeValue(control.Name, control.Caption, node);
            }
        }
        /// <summary>
        /// Records every tree node at any depth, then the tree's own Name and Text, all into the
        /// same form node. SetTreeView reads back only the first two levels.
        /// </summary>
        private static void OutTreeView(dynamic control, XmlNode node)
        {
            TreeView tv = (TreeView)control;
            OutTreeNode(tv.Nodes, node);
            if (control != null)
            {
                SetControlNodeValue(control.Name, control.Text, node);
            }
        }
        /// <summary>
        /// Depth-first over all nodes; every name goes into one flat Controls list, so a node
        /// sharing its name with another control shares one entry.
        /// </summary>
        private static void OutTreeNode(TreeNodeCollection treeNodeCollection, XmlNode node)
        {
            if (treeNodeCollection == null || treeNodeCollection.Count == 0)
                return;
            foreach (TreeNode tn in treeNodeCollection)
            {
                if (tn != null)
                {
                    SetControlNodeValue(tn.Name, tn.Text, node);
                    OutTreeNode(tn.Nodes, node);
                }
            }
        }
        /// <summary>
        /// 通过反射获取注册的窗体，然后生成在窗体中对相应的控件、菜单、提示信息等
        /// </summary>
        public static void GenerateLanguageFile(Type[] classes, string SolutionPath, out Dictionary<string, ConstructorInfo> dicFailedType)
        {
            // Stays null if a Reload call throws before GenerateControlLang assigns it; any
            // exception is caught and discarded here.
            dicFailedType = null;

            try
            {
                // Both reloads run before any form type is constructed below.
                ShowMsgInfos.Reload();
                MessageManagement.Reload();
                GenerateControlLang(classes, out dicFailedType);
            }
            catch (Exception ex)
            {
            }
        }
        /// <summary>
        /// For each type deriving from Form or UserControl, invokes every public constructor once
        /// with arguments taken from GetTypeDefaultValue, and discards the instance right away. A
        /// constructor with a parameter type not in that table is recorded as "FullName:index",
        /// e.g. "Ns.EditForm:1", and skipped. Construction errors are ignored.
        /// </summary>
        private static void GenerateControlLang(Type[] classes, out Dictionary<string, ConstructorInfo> dicFailedType)
        {
            bool bFlag;
            ConstructorInfo[] constructorInfos;
            ParameterInfo[] parameterInfos;
            object resultObject;
            object[] activeParas = null;
            Dictionary<Type, object> dicTypeDefaultValue = GetTypeDefaultValue();

            dicFailedType = new Dictionary<string, ConstructorInfo>();

            if (classes == null)
            {
                return;
            }

            foreach (Type type in classes)
            {
                // IsSubclassOf is true for indirect subclasses and false for Form or UserControl
                // themselves.
                if (type.IsSubclassOf(typeof(Form)) || type.IsSubclassOf(typeof(UserControl)))
                {
                    constructorInfos = type.GetConstructors();
                    for (int i = 0; i < constructorInfos.Length; i++)
                    {
                        bFlag = true;
                        activeParas = null;

                        parameterInfos = constructorInfos[i].GetParameters();
                        if (parameterInfos != null && parameterInfos.Length != 0)
                        {
                            activeParas = new object[parameterInfos.Length];
                            foreach (ParameterInfo pi in parameterInfos)
                            {
                                if (!dicTypeDefaultValue.ContainsKey(pi.ParameterType))
                                {
                                    bFlag = false;
                                    // The key is unique per type and constructor index; listing a
                                    // type twice in classes makes Add throw, which ends the whole
                                    // run in the caller's catch.
                                    dicFailedType.Add(type.FullName + ":" + i, constructorInfos[i]);
                                    break;
                                }

                                // Placed by Position so the argument order matches the constructor
                                // signature whatever order the parameters are enumerated in.
                                activeParas[pi.Position] = dicTypeDefaultValue[pi.ParameterType];
                            }

                            if (bFlag)
                            {
                                try
                                {
                                    resultObject = Activator.CreateInstance(type, activeParas);
                                    resultObject = null;
                                }
                                catch (Exception ex)
                                {
                                }
                            }
                        }
                        else
                        {
                            // Parameterless constructors are always attempted.
                            try
                            {
                                resultObject = Activator.CreateInstance(type);
                                resultObject = null;
                            }
                            catch (Exception ex)
                            {
                            }
                        }
                    }
                }
            }
        }
        /// <summary>
        /// Recursively scans .cs files for ShowMsgInfos.GetInfo("id", "msg") calls and registers
        /// each id and message pair through ShowMsgInfos.GetInfo. Spaces and CRLFs are stripped
        /// first, so "Not found" is registered as "Notfound". Read or parse errors close the
        /// streams and skip the rest of that file.
        /// </summary>
        private static void GenerateMsgLang(DirectoryInfo dirInfo)
        {
            if (dirInfo == null)
                return;

            FileInfo[] fileInfos = dirInfo.GetFiles();
            if (fileInfos != null && fileInfos.Length != 0)
            {
                FileStream fs = null;
                StreamReader sr = null;
                string contents;
                int nIndex;
                int nIndexT;

                string searchStr1 = "ShowMsgInfos.GetInfo(\"";
                string searchStr2 = "\"";
                string searchStr3 = "\"";

                string msgId;
                string msg;
                for (int i = 0; i < fileInfos.Length; i++)
                {
                    if (!fileInfos[i].Name.EndsWith(".cs"))
                        continue;

                    try
                    {
                        fs = System.IO.File.Open(fileInfos[i].FullName, FileMode.Open);
                        sr = new StreamReader(fs);
                        // Removing spaces turns ("E01", "Msg") into ("E01","Msg"), so the fixed
                        // offsets below line up whatever spacing the source used.
                        contents = sr.ReadToEnd().Replace(" ", "").Replace("\r\n", "");
                        nIndex = contents.IndexOf(searchStr1);

                        while (nIndex > 0)
                        {
                            msgId = msg = string.Empty;
                            nIndexT = contents.IndexOf(searchStr2, nIndex + searchStr1.Length + 1);

                            if (nIndexT > 0)
                            {
                                msgId = contents.Substring(nIndex + searchStr1.Length, nIndexT - nIndex - searchStr1.Length);
                                // Skips the closing quote, the comma and the opening quote (three
                                // characters) to land on the message's first character.
                                nIndex = nIndexT + 3;
                                nIndexT = contents.IndexOf(searchStr3, nIndex);
                                if (nIndex > 0 && nIndexT > 0)
                                {
                                    msg = contents.Substring(nIndex, nIndexT - nIndex);
                                }

                                if (!string.IsNullOrEmpty(msgId))
                                {
                                    ShowMsgInfos.GetInfo(msgId, msg);
                                }
                            }

                            // Continues after the message's closing quote; a match at index 0
                            // stops the loop because it tests for a position above zero.
                            nIndex = contents.IndexOf(searchStr1, nIndexT);
                        }

                        sr.Close();
                        fs.Close();
                        sr = null;
                        fs = null;
                    }
                    catch (Exception ex)
                    {
                        if (sr != null)
                        {
                            sr.Close();
                            sr = null;
                        }

                        if (fs != null)
                        {
                            fs.Close();
                            fs = null;
                        }
                    }
                }
            }

            // Subfolders are walked after the current folder's files, depth-first.
            DirectoryInfo[] subDirs = dirInfo.GetDirectories();
            if (subDirs != null && subDirs.Length != 0)
            {
                foreach (DirectoryInfo info in subDirs)
                {
                    GenerateMsgLang(info);
                }
            }
        }
        /// <summary>
        /// 获取不同类型量的缺省值
        /// </summary>
        public static Dictionary<Type, object> GetTypeDefaultValue()
        {
            // Supplies one placeholder argument per supported parameter type for
            // GenerateControlLang; constructors needing other types are reported as failed. The
            // values are boxed literals as written: numeric entries hold 0, string holds "", and
            // List<int> holds a one-element list containing 1.
            Dictionary<Type, object> dicTypeDefaultValue = new Dictionary<Type, object>();
            dicTypeDefaultValue.Add(typeof(Boolean), false);
            dicTypeDefaultValue.Add(typeof(Byte), 0);
            dicTypeDefaultValue.Add(typeof(SByte), 0);
            dicTypeDefaultValue.Add(typeof(Char), '\0');
            dicTypeDefaultValue.Add(typeof(Decimal), 0);
            dicTypeDefaultValue.Add(typeof(Double), 0);
            dicTypeDefaultValue.Add(typeof(Single), 0);
            dicTypeDefaultValue.Add(typeof(Int16), 0);
            dicTypeDefaultValue.Add(typeof(UInt16), 0);
            dicTypeDefaultValue.Add(typeof(Int32), 0);
            dicTypeDefaultValue.Add(typeof(UInt32), 0);
            dicTypeDefaultValue.Add(typeof(Int64), 0);
            dicTypeDefaultValue.Add(typeof(UInt64), 0);
            dicTypeDefaultValue.Add(typeof(String), "");
            List<int> ll = new List<int>();
            ll.Add(1);
            dicTypeDefaultValue.Add(typeof(List<int>), ll);
            return dicTypeDefaultValue;
        }
        public static void Save()
        {
            // The file name uses m_lang at save time, so changing Lang after Load saves the
            // current document under the new culture's name.
            doc.Save(Path.GetDirectoryName(Application.ExecutablePath) + "\\Languages\\language_" + m_lang + ".xml");
        }
        /// <summary>
        /// Returns the first match of nodeName as an XPath relative to root, appending an empty
        /// element with that name when none exists. The new element is in memory only until Save,
        /// and the method returns null before Load.
        /// </summary>
        public static XmlNode GetRootNode(string nodeName)
        {
            if (root != null)
            {
                // Get Form
                XmlNode msgNode = root.SelectSingleNode(nodeName);
                if (msgNode == null)
                {
                    msgNode = doc.CreateNode(XmlNodeType.Element, nodeName, "");
                    root.AppendChild(msgNode);
                }
                return msgNode;
            }
            return null;
        }
        public static void SetAddNodeValue(string nodeName, string nodeValue, XmlNode node, bool CaseSensitive = false)
        {
            if (node != null)
            {
                XmlNodeList nodes = node.ChildNodes;
                Boolean flag = false;
                if (nodes != null && nodes.Count != 0)
                {
                    XmlNode xnode = null;
                    if (CaseSensitive)
                        xnode = node.SelectSingleNode("Add[@name='" + nodeName + "']");
                    else
                        xnode = node.SelectSingleNode("Add[translate(@name, 'abcdefghijklmnopqrstuvwxyz', 'ABCDEFGHIJKLMNOPQRSTUVWXYZ') = '" + nodeName.ToUpper() + "']");
                    if (xnode != null)
                    {
                        flag = true;
                        xnode.Attributes["value"].Value = nodeValue;
                    }
                }
                if (!flag)
                {
                    //New Control
                    XmlNode ctrlNode = doc.CreateNode(XmlNodeType.Element, "Add", "");
                    XmlAttribute nameAttr = doc.CreateAttribute("name");
                    nameAttr.Value = nodeName;
                    ctrlNode.Attributes.Append(nameAttr);
                    nameAttr = doc.CreateAttribute("value");
                    nameAttr.Value = nodeValue;
                    ctrlNode.Attributes.Append(nameAttr);
                    node.AppendChild(ctrlNode);
                }
            }
        }
        /// <summary>
        /// Looks up an Add child the same way as SetAddNodeValue and returns its value attribute. A
        /// null node, no children or no match all give an empty string, the same as an entry whose
        /// value is empty.
        /// </summary>
        public static string GetAddNodeValueByName(string nodeName, XmlNode node, bool CaseSensitive = false)
        {
            string nodeValue = string.Empty;
            if (node != null)
            {
                XmlNodeList nodes = node.ChildNodes;
                if (nodes != null && nodes.Count != 0)
                {
                    XmlNode xnode = null;
                    if (CaseSensitive)
                        xnode = node.SelectSingleNode("Add[@name='" + nodeName + "']");
                    else
                        xnode = node.SelectSingleNode("Add[translate(@name, 'abcdefghijklmnopqrstuvwxyz', 'ABCDEFGHIJKLMNOPQRSTUVWXYZ') = '" + nodeName.ToUpper() + "']");
                    if (xnode != null)
                    {
                        nodeValue = xnode.Attributes["value"].Value;
                    }
                }
            }
            return nodeValue;
        }
        /// <summary>
        /// Appends a new element with one attribute every time, without checking for an existing
        /// one; any null node or blank name or value returns null and adds nothing.
        /// </summary>
        public static XmlNode CreateNode(XmlNode node, string nodeName, string attributeName, string attributeValue)
        {
            if (node == null || string.IsNullOrWhiteSpace(nodeName) || string.IsNullOrWhiteSpace(attributeName) || string.IsNullOrWhiteSpace(attributeValue))
                return null;

            XmlNode xnode = doc.CreateNode(XmlNodeType.Element, nodeName, "");
            XmlAttribute attr = doc.CreateAttribute(attributeName);
            attr.Value = attributeValue;
            xnode.Attributes.Append(attr);
            node.AppendChild(xnode);
            return xnode;
        }
        /// <summary>
        /// Fills a bitmap of the form's client size with the colour and uses it as the background
        /// image; the Graphics is disposed, while the bitmap stays referenced by the form.
        /// </summary>
        private static void SetFormBackImg(Form frm, Color bgColor)
        {
            Bitmap myBmp;
            Graphics myGraphics;
            SolidBrush myBrush = new System.Drawing.SolidBrush(bgColor);
            myBmp = new Bitmap(frm.ClientSize.Width, frm.ClientSize.Height);
            //创建作图区域  
            myGraphics = Graphics.FromImage(myBmp);
            //填充图片区域  
            myGraphics.FillRectangle(myBrush, new Rectangle(new Point(0, 0), frm.ClientSize));
            //设置窗体背景图片  
            frm.BackgroundImage = myBmp;
            myGraphics.Dispose();
            myGraphics = null;
        }
        /// <summary>
        /// Sets DropDownWidth to the larger of the combo's width and its widest item text measured
        /// in the combo's font. The extra 16 pixels apply when the list scrolls, i.e. has more
        /// items than MaxDropDownItems. Example: items 80.4 and 120.9 wide with padding give 96,
        /// then 136, so a 100-pixel combo gets a 136-pixel drop-down.
        /// </summary>
        public static void ComboBoxAutoSize(ComboBox cmb, UserControl form)
        {
            int pianzhi = 0;
            int padding = 0;
            if (cmb.Items.Count > cmb.MaxDropDownItems)
            {
                padding = 16;
            }
            //获取ComboBox中的集合内容项中最长的字符串所要占用的长度  
            Graphics g = form.CreateGraphics();
            for (int i = 0; i < cmb.Items.Count; i++)
            {

                SizeF sizef = g.MeasureString(cmb.Items[i].ToString(), cmb.Font);
                //sizef.Width表示当前对应于Font样式时，内容项所占据的最大宽度  
                if (pianzhi < (int)sizef.Width)
                {
                    pianzhi = (int)(sizef.Width + padding);
                }


            }
            cmb.DropDownWidth = cmb.Width;
            if (cmb.DropDownWidth < pianzhi)
            {
                cmb.DropDownWidth = pianzhi;
            }
        }
        /// <summary>
        /// Same measurement as the UserControl overload, taking the Graphics from a Form.
        /// </summary>
        public static void ComboBoxAutoSize(ComboBox cmb, Form form)
        {
            int pianzhi = 0;
            int padding = 0;
            if (cmb.Items.Count > cmb.MaxDropDownItems)
            {
                padding = 16;
            }
            //获取ComboBox中的集合内容项中最长的字符串所要占用的长度  
            Graphics g = form.CreateGraphics();
            for (int i = 0; i < cmb.Items.Count; i++)
            {

                SizeF sizef = g.MeasureString(cmb.Items[i].ToString(), cmb.Font);
                //sizef.Width表示当前对应于Font样式时，内容项所占据的最大宽度  
                if (pianzhi < (int)sizef.Width)
                {
                    pianzhi = (int)(sizef.Width + padding);
                }


            }
            cmb.DropDownWidth = cmb.Width;
            if (cmb.DropDownWidth < pianzhi)
            {
                cmb.DropDownWidth = pianzhi;
            }
        }
        /// <summary>
        /// Returns the ComboBox child whose first attribute value equals nodeName ignoring case, or
        /// appends &lt;ComboBox name="nodeName"/&gt; and returns it; node must not be null.
        /// </summary>
        public static XmlNode GetComboxNode(XmlNode node, string nodeName)
        {
            XmlNodeList nodes = node.ChildNodes;
            if (nodes != null && nodes.Count != 0)
            {
                for (int i = 0; i < nodes.Count; i++)
                {
                    if (nodes[i].Name.ToLower() == "combobox")
                    {
                        if (nodes[i].Attributes != null && nodes[i].Attributes.Count > 0 && nodes[i].Attributes[0].Value.ToLower() == nodeName.ToLower())
                        {
                            return nodes[i];
                        }
                    }
                }
            }
            XmlNode cmbNode = doc.CreateNode(XmlNodeType.Element, "ComboBox", "");
            node.AppendChild(cmbNode);
            XmlAttribute attr = doc.CreateAttribute("name");
            attr.Value = nodeName;
            cmbNode.Attributes.Append(attr);
            return cmbNode;
        }
        /// <summary>
        /// Same find-or-create as GetComboxNode, for Type children inside one ComboBox node.
        /// </summary>
        public static XmlNode GetComboxTypeNode(XmlNode node, string nodeName)
        {
            XmlNodeList nodes = node.ChildNodes;
            if (nodes != null && nodes.Count != 0)
            {
                for (int i = 0; i < nodes.Count; i++)
                {
                    if (nodes[i].Name.ToLower() == "type")
                    {
                        if (nodes[i].Attributes != null && nodes[i].Attributes.Count > 0 && nodes[i].Attributes[0].Value.ToLower() == nodeName.ToLower())
                        {
                            return nodes[i];
                        }
                    }
                }
            }
            XmlNode cmbNode = doc.CreateNode(XmlNodeType.Element, "Type", "");
            node.AppendChild(cmbNode);
            XmlAttribute attr = doc.CreateAttribute("name");
            attr.Value = nodeName;
            cmbNode.Attributes.Append(attr);
            return cmbNode;
        }
        /// <summary>
        /// Reads ComboBoxs/ComboBox[name]/Type[name] into type name to option key to text, lowering
        /// both keys. For example &lt;Type name="Status"&gt;&lt;Add name="Open"
        /// value="Opened"/&gt;&lt;/Type&gt; gives {"status": {"open": "Opened"}}. The first
        /// duplicate wins, and missing ComboBoxs or ComboBox nodes are created in memory as a side
        /// effect.
        /// </summary>
        public static Dictionary<string, Dictionary<string, string>> GetComboxInfo(string nodeName)
        {
            Dictionary<string, Dictionary<string, string>> mDic = new Dictionary<string, Dictionary<string, string>>();
            XmlNode node = GetRootNode("ComboBoxs");
            if (node != null)
            {
                XmlNode cmbNode = GetComboxNode(node, nodeName);
                if (cmbNode != null)
                {
                    XmlNodeList nodes = cmbNode.ChildNodes;
                    if (nodes != null && nodes.Count != 0)
                    {
                        for (int i = 0; i < nodes.Count; i++)
                        {
                            if (nodes[i].Name.ToLower() == "type")
                            {
                                if (nodes[i].Attributes != null && nodes[i].Attributes.Count > 0)
                                {
                                    if (!mDic.ContainsKey(nodes[i].Attributes[0].Value.ToLower()))
                                    {
                                        Dictionary<string, string> tmpDic = new Dictionary<string, string>();
                                        mDic.Add(nodes[i].Attributes[0].Value.ToLower(), tmpDic);
                                        XmlNodeList cnodes = nodes[i].ChildNodes;
                                        if (cnodes != null && cnodes.Count > 0)
                                        {
                                            for (int j = 0; j < cnodes.Count; j++)
                                            {
                                                // Options are read by attribute position, first as
                                                // key and second as text, so the element and
                                                // attribute names inside a Type do not matter.
                                                if (cnodes[j].Attributes != null && cnodes[j].Attributes.Count >= 2)
                                                {
                                                    if (!tmpDic.ContainsKey(cnodes[j].Attributes[0].Value.ToLower()))
                                                        tmpDic.Add(cnodes[j].Attributes[0].Value.ToLower(), cnodes[j].Attributes[1].Value);
                                                }
                                            }
                                        }

                                    }
                                }
                            }
                        }
                    }
                }

            }
            return mDic;
        }
        /// <summary>
        /// Writes the nested table back as Add entries under matching Type nodes, creating missing
        /// ComboBox and Type nodes. Matching ignores case, so lower-cased keys from GetComboxInfo
        /// update the existing entries. Nothing reaches disk until Save.
        /// </summary>
        public static void SetComboxInfo(string nodeName, Dictionary<string, Dictionary<string, string>> mlist)
        {
            XmlNode node = GetRootNode("ComboBoxs");
            if (node != null && mlist != null)
            {
                XmlNode cmbNode = GetComboxNode(node, nodeName);
                if (cmbNode != null)
                {
                    foreach (KeyValuePair<string, Dictionary<string, string>> kv in mlist)
                    {
                        XmlNode nodeType = GetComboxTypeNode(cmbNode, kv.Key);
                        if (nodeType != null)
                        {
                            foreach (KeyValuePair<string, string> kkv in kv.Value)
                            {
                                SetAddNodeValue(kkv.Key, kkv.Value, nodeType, false);
                            }
                        }
                    }
                }
            }
        }
        /// <summary>
        /// Titles live under FieldTitle: each table is an Add whose value is the table title, with
        /// one Add child per field. A field missing from a known table is added with its own name
        /// as title and the name is returned. For an unknown table, tableNode is null, nothing is
        /// recorded, and FieldName is returned.
        /// </summary>
        public static string GetFieldTitle(string TableName, string FieldName)
        {
            XmlNode mainNode = GetRootNode("FieldTitle");
            GetAddNodeValueByName(TableName, mainNode);
            // Same case-insensitive XPath as SetAddNodeValue, so the table name's case need not
            // match the stored one.
            XmlNode tableNode = mainNode.SelectSingleNode("Add[translate(@name, 'abcdefghijklmnopqrstuvwxyz', 'ABCDEFGHIJKLMNOPQRSTUVWXYZ') = '" + TableName.ToUpper() + "']");
            string FieldTitle = GetAddNodeValueByName(FieldName, tableNode);
            if (!string.IsNullOrEmpty(FieldTitle))
                return FieldTitle;
            else
            {
                SetAddNodeValue(FieldName, FieldName, tableNode);
                return FieldName;
            }
        }
        /// <summary>
        /// Returns the stored table title, or adds a self-titled entry such as &lt;Add
        /// name="Orders" value="Orders"/&gt; and returns the name; an empty stored title is treated
        /// as missing. Call this before GetFieldTitle for a new table, or its fields are not
        /// recorded.
        /// </summary>
        public static string GetTableTitle(string TableName)
        {
            XmlNode mainNode = GetRootNode("FieldTitle");
            string TableTitle = GetAddNodeValueByName(TableName, mainNode);
            if (!string.IsNullOrEmpty(TableTitle))
                return TableTitle;
            else
            {
                SetAddNodeValue(TableName, TableName, mainNode);
                return TableName;
            }
        }
        /// <summary>
        /// Flattens FieldTitle into one row per field, repeating the table name and title on each
        /// row; tables without field children or with a blank name produce no rows.
        /// </summary>
        public static DataTable GetAllFields()
        {
            DataTable dt = new DataTable();
            dt.Columns.Add("TableName", typeof(string));
            dt.Columns.Add("TableTitle", typeof(string));
            dt.Columns.Add("FieldName", typeof(string));
            dt.Columns.Add("FieldTitle", typeof(string));
            XmlNode mainNode = GetRootNode("FieldTitle");
            // GetRootNode creates an empty FieldTitle node if needed, so on a fresh document this
            // returns the empty table with its four columns.
            if (mainNode == null || mainNode.ChildNodes.Count <= 0)
                return dt;

            string tableName;
            string tableTitle;
            string fieldName;
            string fieldTitle;
            DataRow dr;
            foreach (XmlNode tableNode in mainNode.ChildNodes)
            {
                if (tableNode == null || tableNode.ChildNodes.Count <= 0)
                    continue;

                if (tableNode.Attributes["name"] == null || tableNode.Attributes["name"].Value == null || "" == tableNode.Attributes["name"].Value.Trim())
                    continue;

                tableName = tableNode.Attributes["name"].Value;
                tableTitle = tableNode.Attributes["value"].Value;

                foreach (XmlNode fieldNode in tableNode.ChildNodes)
                {
                    // Field entries without a non-blank name attribute, including text or comment
                    // nodes, are skipped.
                    if (fieldNode.Attributes == null || fieldNode.Attributes["name"] == null || fieldNode.Attributes["name"].Value == null || "" == fieldNode.Attributes["name"].Value.Trim())
                        continue;

                    fieldName = fieldNode.Attributes["name"].Value;
                    fieldTitle = fieldNode.Attributes["value"].Value;
                    dr = dt.NewRow();
                    dr["TableName"] = tableName;
                    dr["TableTitle"] = tableTitle;
                    dr["FieldName"] = fieldName;
                    dr["FieldTitle"] = fieldTitle;
                    dt.Rows.Add(dr);
                }
            }
            return dt;
        }
        #endregion
    }
}
