/*
 * Localizes WinForms forms from per-language XML files kept in a Languages folder beside the
 * executable, and writes the forms' current texts back into those files. The language code is read
 * lazily from the Language setting of AppSite.Instance; the first read of Lang, or any reader that
 * finds root null, loads or creates the matching XML into the shared doc and root. LocaleForm gets
 * a form's name-to-text table from ReadResource, applies it to the form's fields by reflection in
 * FillProps, then calls OutInfos to merge every supported field's current text into the document
 * and save it. A ComboBoxs section of the same document holds per-ComboBox value dictionaries that
 * the GetCombox and SetCombox methods read and edit in memory until Save runs.
 * GenerateLanguageFile builds the files without a user by constructing each Form and UserControl
 * type with placeholder arguments and by scanning source files for ShowMsgInfos.GetInfo calls.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using System.Xml;

namespace ConfigManager
{
    /// <summary>
    /// 國際化語言切換
    /// </summary>
    public static class InitLang
    {
        /// <summary>
        /// Cached language code. An empty string means no language has been resolved yet, so the
        /// next read of Lang consults AppSite.Instance and loads the file. Save builds its file
        /// path from this field directly.
        /// </summary>
        static string m_lang = string.Empty;
        /// <summary>
        /// 當前語言
        /// </summary>
        public static string Lang
        {
            get
            {
                // Resolves and loads only once: after the first read m_lang is non-empty, and
                // later reads return it without touching AppSite or the disk.
                if (String.IsNullOrEmpty(m_lang))
                {
                    m_lang = AppSite.Instance.GetNodeValueByName("Language");
                    // No stored setting: fall back to zh-CHS and persist it at once, so later runs
                    // read the same value back.
                    if (string.IsNullOrEmpty(m_lang))
                    {
                        m_lang = "zh-CHS";
                        AppSite.Instance.SetNodeValue("Language", m_lang);
                        AppSite.Instance.Save();
                    }
                    // Loading happens inside the getter. Because of this, ReadResource,
                    // GetRootNode and GetFromControlsNode read Lang only for this side effect when
                    // root is still null.
                    Load(m_lang);
                }
                return m_lang;
                
            }
            set 
            { 
                // Switching language replaces the contents of doc and root with the new file at
                // once. Unlike the getter's default path, the setter does not call Save on
                // AppSite.Instance. Forms that are already localized keep their texts until
                // LocaleForm runs on them again.
                m_lang = value;
                AppSite.Instance.SetNodeValue("Language", m_lang);
                Load(m_lang);
            }
        }

        /// <summary>
        /// Single document shared by all readers and writers in this class. Every node the helpers
        /// below create comes from this document. Load replaces its contents in place, so XmlNode
        /// references taken before a language switch no longer belong to the loaded tree.
        /// </summary>
        static XmlDocument doc = new XmlDocument();
        /// <summary>
        /// Document element of doc. It is null until Load has run, and the public readers use that
        /// null to trigger loading through Lang.
        /// </summary>
        static XmlNode root = null;
        /// <summary>
        /// 讀取語言配置文件
        /// </summary>
        /// <param name="lang"></param>
        private static void Load(string lang)
        {
            // Language files live in a Languages folder next to the executable and are named after
            // the language code; for example, zh-CHS gives Languages\zh-CHS.xml. The folder is
            // created when it is missing.
            var dir = new DirectoryInfo(Path.GetDirectoryName(Application.ExecutablePath) + @"\Languages");
            if (!dir.Exists)
            {
                dir.Create();
            }
            var file = new FileInfo(dir.FullName + @"\" + lang + ".xml");
            if (file.Exists)
            {
                // An existing file is parsed as it is. A malformed file makes XmlDocument.Load
                // throw out of Load, and so out of the Lang getter or setter.
                doc.Load(file.FullName);
                root = doc.DocumentElement;
            }
            else 
            {
                #region 創建模板
                // Missing file: write a minimal template holding one empty Form entry, then load
                // the same text into doc. The file on disk and the tree in memory start out
                // identical, and OutInfos can fill them in later.
                var writer = new StreamWriter(file.FullName);
                writer.Write(@"<?xml version=""1.0"" encoding=""utf-8""?><Resource><Form><Name>MainForm</Name><Controls></Controls></Form></Resource>");
                writer.Flush();
                writer.Close();
                writer = null;
                doc.LoadXml(@"<?xml version=""1.0"" encoding=""utf-8""?><Resource><Form><Name>MainForm</Name><Controls></Controls></Form></Resource>");

                root = doc.DocumentElement;
                #endregion
            }
        }
        /// <summary>
        /// 讀取多語言信息集合
        /// </summary>
        /// <param name="frmName"></param>
        /// <returns></returns>
        public static Hashtable ReadResource(string frmName)
        {
            // Keys are lower-cased control names and values are the texts. An empty table is
            // returned when no language is loaded, nothing matches, or the XPath query throws.
            Hashtable langtable = new Hashtable();

            // 當語言設置改變時，讀取新的語言檔
            if (root == null)
            {
                // Reading Lang loads the current language file as a side effect; the local
                // variable itself is not used.
                string language = Lang;
            }

            //找到對應窗體的資源
            if (root != null)
            {
                try
                {
                    // Selects every Control element under the Form whose Name child equals frmName
                    // exactly. For example, MainForm matches a Form whose Name element holds
                    // MainForm. This comparison is case-sensitive, even though the resulting keys
                    // are lower-cased.
                    var nodeList = root.SelectNodes(@"Form[Name='" + frmName + "']/Controls/Control");
                    if (nodeList != null && nodeList.Count > 0)
                    {
                        for (int i = 0; i < nodeList.Count; i++)
                        {
                            // Pumps the message loop between entries so the UI keeps repainting
                            // while a large form's resources are read.
                            Application.DoEvents();
                            XmlNode e = nodeList[i];

                            try
                            {
                                // Only entries with exactly two attributes, the first named name
                                // in any case, are used. The second attribute's value is taken as
                                // the text whatever its name. For example, name="btnOK" text="OK"
                                // gives btnok -> OK.
                                if (e.Attributes != null && e.Attributes.Count == 2 && e.Attributes[0].Name.ToLower() == "name")
                                {
                                    // A repeated name, even one that differs only in case,
                                    // overwrites the earlier entry, so the last occurrence in the
                                    // file wins.
                                    if (langtable.ContainsKey(e.Attributes[0].Value.ToLower()))
                                    {
                                        langtable[e.Attributes[0].Value.ToLower()] = e.Attributes[1].Value;
                                    }
                                    else
                                    {
                                        langtable.Add(e.Attributes[0].Value.ToLower(), e.Attributes[1].Value);
                                    }
                                }
                            }
                            catch (FormatException fe)
                            {
                                Console.WriteLine(fe.ToString());
                            }
                        } // for i
                    }
                }
                catch { }
            }
            return langtable;
        }

        /// <summary>
        /// 窗口國際化,frmName為窗體名稱，建議與窗體類名同名
        /// </summary>
        /// <param name="form">窗體對象</param>
        /// <param name="frmName">窗體名稱</param>
        public static void LocaleForm(Object form, string frmName)
        {
            Hashtable langtable = null;
            if (form != null && !String.IsNullOrEmpty(frmName))
            {
                // Translations for this form, keyed by lower-cased control name. The form's own
                // title is stored under the lower-cased frmName, because OutInfos exports the
                // caption under the form name.
                langtable = ReadResource(frmName);
                if (langtable == null)
                {
                    langtable = new Hashtable();
                }
                try
                {
                    //得到窗體的資源
                    var tmpForm = form as Form;
                    if (tmpForm != null)
                    {
                        if (langtable.Contains(frmName.ToLower()))
                        {
                            //設置窗體的語言的標題
                            var strval = (string)langtable[frmName.ToLower()];
                            if (!String.IsNullOrEmpty(strval))
                            {
                                // The title is replaced only when the translation is non-empty and
                                // the form already has a non-empty caption. A captionless form
                                // therefore stays blank.
                                if (!String.IsNullOrEmpty(tmpForm.Text))
                                {
                                    tmpForm.Text = strval;
                                }
                            }
                        }
                    }
                    // Applies the translations to the form's fields by declared type. Any
                    // exception that escapes here is swallowed so that OutInfos still runs.
                    FillProps(form, langtable);
                }
                catch (Exception)
                {
                    //出現錯誤那就不處理了
                }

                // Runs after localization, so the texts written back are the ones now shown:
                // translated texts for known names and designer texts for fields the file did not
                // list yet. On a first run with an empty file nothing is translated, and every
                // supported field's current text is exported, which gives a template to translate.
                OutInfos(form, frmName);
            }

        }

        /// <summary>
        /// 填充子控件語言顯示
        /// </summary>
        /// <param name="controls">子控件集合</param>
        /// <param name="langtable">當前語言集合</param>
        public static void FillSubControls(Control.ControlCollection controls, Hashtable langtable)
        {
            // Walks the runtime Controls tree recursively and matches by Control.Name rather than
            // by field, so it also reaches controls created at run time or nested in containers.
            // It does not reach ToolStrip items, grid columns or list column headers, because
            // those are not Controls.
            foreach (Control c in controls)
            {
                if (langtable.Contains(c.Name.ToLower()))
                {
                    BaseControl(c, langtable);
                }
                if (c.Controls.Count > 0)
                {
                    FillSubControls(c.Controls, langtable);
                }
            }
        }

        /// <summary>
        /// 基本控件本地化
        /// </summary>
        /// <param name="control">控件</param>
        /// <param name="langtable">當前語言集</param>
        private static void BaseControl(Control control, Hashtable langtable)
        {

            // Skips missing or empty translations, so an empty text attribute in the file leaves
            // the designer text in place.
            if (control != null && langtable.ContainsKey(control.Name.ToLower()))
            {
                String text = (string)langtable[control.Name.ToLower()];
                if (!String.IsNullOrEmpty(text))
                {
                    control.Text = text;
                }
            }
        }
        //下面的那些與基本控件也差不多，就不注釋了
        private static void SetLable(FieldInfo field, Object form, Hashtable langtable)
        {
            // FillProps calls this only when the field's declared type is exactly Label, so the
            // cast matches. A null field, for example one the form has not created yet, is
            // skipped.
            Label label = (Label)field.GetValue(form);
            if (label != null && langtable.ContainsKey(label.Name.ToLower()))
            {
                BaseControl(label, langtable);
            }
        }
        private static void SetBotton(FieldInfo field, Object form, Hashtable langtable)
        {
            // Same pattern as SetLable. BaseControl repeats the key lookup and applies the
            // empty-string rule.
            Button btn = (Button)field.GetValue(form);
            if (btn != null && langtable.ContainsKey(btn.Name.ToLower()))
            {
                BaseControl(btn, langtable);
            }
        }
        private static void SetToolStripItem(FieldInfo field, Object form, Hashtable langtable)
        {
            // ToolStripItem is a Component, not a Control, so the text is set directly instead of
            // through BaseControl. The same lower-cased lookup and empty-string rule apply.
            ToolStripItem tsp = (ToolStripItem)field.GetValue(form);
            if (tsp != null && langtable.ContainsKey(tsp.Name.ToLower()))
            {
                string str = (string)langtable[tsp.Name.ToLower()];
                if (!string.IsNullOrEmpty(str))
                {
                    tsp.Text = str;
                }
            }
        }
        private static void SetToolStripLable(FieldInfo field, Object form, Hashtable langtable)
        {
            // Reached only for fields declared exactly as ToolStripLabel. FillProps uses exact
            // type equality, so the ToolStripItem branch does not catch these first.
            ToolStripLabel tsp = (ToolStripLabel)field.GetValue(form);
            if (tsp != null && langtable.ContainsKey(tsp.Name.ToLower()))
            {
                string str = (string)langtable[tsp.Name.ToLower()];
                if (!string.IsNullOrEmpty(str))
                {
                    tsp.Text = str;
                }
            }
        }
        private static void SetToolStripMenuItem(FieldInfo field, Object form, Hashtable langtable)
        {
            // Menu items are handled field by field. Items that exist only inside a menu's Items
            // collection, without a field of their own, are not reached.
            ToolStripMenuItem tsp = (ToolStripMenuItem)field.GetValue(form);
            if (tsp != null && langtable.ContainsKey(tsp.Name.ToLower()))
            {
                string str = (string)langtable[tsp.Name.ToLower()];
                if (!string.IsNullOrEmpty(str))
                {
                    tsp.Text = str;
                }
            }
        }
        private static void SetDataGridViewTextBoxColumn(FieldInfo field, Object form, Hashtable langtable)
        {

            // Grid columns are translated through HeaderText, the caption shown in the column
            // header, because a column has no Text property.
            DataGridViewTextBoxColumn tsp = (DataGridViewTextBoxColumn)field.GetValue(form);
            if (tsp != null && langtable.ContainsKey(tsp.Name.ToLower()))
            {
                string str = (string)langtable[tsp.Name.ToLower()];
                if (!string.IsNullOrEmpty(str))
                {
                    tsp.HeaderText = str;
                }
            }
        }

        private static void SetDataGridViewCheckBoxColumn(FieldInfo field, Object form, Hashtable langtable)
        {
            // Same HeaderText rule as SetDataGridViewTextBoxColumn, applied to check box columns.
            DataGridViewCheckBoxColumn tsp = (DataGridViewCheckBoxColumn)field.GetValue(form);
            if (tsp != null && langtable.ContainsKey(tsp.Name.ToLower()))
            {
                string str = (string)langtable[tsp.Name.ToLower()];
                if (!string.IsNullOrEmpty(str))
                {
                    tsp.HeaderText = str;
                }
            }
        }


        /// <summary>
        /// 填充具有text屬性的控件語言顯示
        /// </summary>
        /// <param name="form">窗體</param>
        /// <param name="langtable">語言集合</param>
        public static void FillProps(Object form, Hashtable langtable)
        {

            FieldInfo[] fieldInfos;
            // Reflects over the runtime type's public and non-public instance fields, which is
            // where the designer stores controls. GetFields does not return private fields
            // declared in base classes, so controls kept in private fields of a base form are not
            // handled here.
            fieldInfos = form.GetType().GetFields(BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.Public);
            try
            {
                for (int i = 0; i < fieldInfos.Length; i++)
                {
                    // Keeps the UI responsive while a form with many fields is processed.
                    Application.DoEvents();
                    // Dispatch uses exact type equality. A field declared as a subclass, such as a
                    // custom Button type, matches no branch, and the order of the branches does
                    // not change the result.
                    var fieldType = fieldInfos[i].FieldType;

                    if (typeof(Label) == fieldType)
                    {
                        SetLable(fieldInfos[i], form, langtable);
                    }
                    else if (typeof(Button) == fieldType)
                    {
                        SetBotton(fieldInfos[i], form, langtable);
                    }
                    //窗體右鍵菜單
                    else if (typeof(ToolStripItem) == fieldType)
                    {
                        SetToolStripItem(fieldInfos[i], form, langtable);
                    }
                    else if (typeof(ToolStripLabel) == fieldType)
                    {
                        SetToolStripLable(fieldInfos[i], form, langtable);
                    }
                    else if (typeof(ToolStripMenuItem) == fieldType)
                    {
                        SetToolStripMenuItem(fieldInfos[i], form, langtable);
                    }
                    else if (typeof(DataGridViewTextBoxColumn) == fieldType)
                    {
                        SetDataGridViewTextBoxColumn(fieldInfos[i], form, langtable);
                    }
                    else if (typeof(DataGridViewCheckBoxColumn) == fieldType)
                    {
                        SetDataGridViewCheckBoxColumn(fieldInfos[i], form, langtable);
                    }
                    else if (typeof(ToolStripButton) == fieldType)
                    {
                        SetToolStripButton(fieldInfos[i], form, langtable);
                    }
                    else if (typeof(ToolStripDropDownButton) == fieldType)
                    {
                        SetToolStripDropDownButton(fieldInfos[i], form, langtable);
                    }
                    else if (typeof(CheckBox) == fieldType)
                    {
                        SetCheckBox(fieldInfos[i], form, langtable);
                    }
                    else if (typeof(RadioButton) == fieldType)
                    {
                        SetRadioButton(fieldInfos[i], form, langtable);
                    }
                    else if (typeof(ColumnHeader) == fieldType)
                    {
                        SetColumnHeader(fieldInfos[i], form, langtable);
                    }
                    else if (typeof(GroupBox) == fieldType)
                    {
                        SetGroupBox(fieldInfos[i], form, langtable);
                    }
                    else if (typeof(TabPage) == fieldType)
                    {
                        SetTabPage(fieldInfos[i], form, langtable);
                    }
                    else if (typeof(TreeView) == fieldType)
                    {
                        SetTreeView(fieldInfos[i], form, langtable);
                    }
                    else if (typeof(LinkLabel) == fieldType)
                    {
                        SetLinkLabel(fieldInfos[i], form, langtable);
                    }
                    else if (typeof(ToolStripStatusLabel) == fieldType)
                    {
                        SetToolStripStatusLabel(fieldInfos[i], form, langtable);
                    }
                    else if (typeof(ComboBox) == fieldType)
                    {
                    }
                    else if (typeof(DataGridViewComboBoxColumn) == fieldType)
                    {
                        // ComboBox and TextBox fields fall into empty branches and are left
                        // unchanged. Combo box columns in grids get their HeaderText translated
                        // like the other column types.
                        SetDataGridViewComboBoxColumn(fieldInfos[i], form, langtable);
                    }
                    else if (typeof(TextBox) == fieldType)
                    {
                    }
                }
            }
            catch (Exception ex)
            {
                // Any failure ends the loop, so fields after the failing one stay untranslated.
                // The exception is only written to the console.
                Console.WriteLine(ex.ToString());
            }

        }

        private static void LocalizeWinFormTextBox(FieldInfo fieldInfo, object form, Hashtable langtable)
        {
            // Uses as rather than a cast, so a value that is not a TextBox becomes null and the
            // method returns without change. Otherwise it assigns GlobalVaribles.DefaultFont to
            // the text box.
            TextBox tb = fieldInfo.GetValue(form) as TextBox;
            if (form == null || langtable == null || tb == null) return;
            tb.Font = GlobalVaribles.DefaultFont;
        }

        private static void SetDataGridViewComboBoxColumn(FieldInfo fieldInfo, object form, Hashtable langtable)
        {
            // Same HeaderText rule as the other grid column helpers.
            DataGridViewComboBoxColumn tsp = (DataGridViewComboBoxColumn)fieldInfo.GetValue(form);
            if (tsp != null && langtable.ContainsKey(tsp.Name.ToLower()))
            {
                string str = (string)langtable[tsp.Name.ToLower()];
                if (!string.IsNullOrEmpty(str))
                {
                    tsp.HeaderText = str;
                }
            }
        }
        private static void SetToolStripStatusLabel(FieldInfo fieldInfo, object form, Hashtable langtable)
        {
            // Status strip labels take their text directly, like the other ToolStrip items.
            ToolStripStatusLabel tsp = (ToolStripStatusLabel)fieldInfo.GetValue(form);
            if (tsp != null && langtable.ContainsKey(tsp.Name.ToLower()))
            {
                string str = (string)langtable[tsp.Name.ToLower()];
                if (!string.IsNullOrEmpty(str))
                {
                    tsp.Text = str;
                }
            }
        }
        private static void SetLinkLabel(FieldInfo fieldInfo, object form, Hashtable langtable)
        {
            // Only Text is changed; the link areas of the LinkLabel are left as they are.
            LinkLabel tsp = (LinkLabel)fieldInfo.GetValue(form);
            if (tsp != null && langtable.ContainsKey(tsp.Name.ToLower()))
            {
                string str = (string)langtable[tsp.Name.ToLower()];
                if (!string.IsNullOrEmpty(str))
                {
                    tsp.Text = str;
                }
            }
        }

        private static void SetGroupBox(FieldInfo fieldInfo, object form, Hashtable langtable)
        {
            // The group box caption is its Text. The controls inside it are separate fields with
            // their own branches.
            GroupBox tsp = (GroupBox)fieldInfo.GetValue(form);
            if (tsp != null && langtable.ContainsKey(tsp.Name.ToLower()))
            {
                string str = (string)langtable[tsp.Name.ToLower()];
                if (!string.IsNullOrEmpty(str))
                {
                    tsp.Text = str;
                }
            }
        }
        private static void SetTabPage(FieldInfo fieldInfo, object form, Hashtable langtable)
        {
            // Translates the tab caption through Text; the tab's child controls are handled
            // through their own fields.
            TabPage tsp = (TabPage)fieldInfo.GetValue(form);
            if (tsp != null && langtable.ContainsKey(tsp.Name.ToLower()))
            {
                string str = (string)langtable[tsp.Name.ToLower()];
                if (!string.IsNullOrEmpty(str))
                {
                    tsp.Text = str;
                }
            }
        }
        private static void SetTreeView(FieldInfo fieldInfo, object form, Hashtable langtable)
        {
            // Translates only the top two levels of the tree, keyed by TreeNode.Name: the root
            // nodes and their direct children. Deeper nodes keep their text.
            TreeView treeView = (TreeView)fieldInfo.GetValue(form);
            if (treeView == null) return;
            foreach (TreeNode item in treeView.Nodes)
            {
                // The Hashtable indexer returns null for a missing key, so nodes without a
                // translation are skipped without a ContainsKey check.
                var str = (string)langtable[item.Name.ToLower()];
                if (!string.IsNullOrEmpty(str))
                {
                    item.Text = (string)langtable[item.Name.ToLower()];
                }

                foreach (TreeNode item1 in item.Nodes)
                {
                    str = (string)langtable[item1.Name.ToLower()];
                    if (string.IsNullOrEmpty(str)) continue;
                    item1.Text = str;
                }
            }
        }

        private static void SetColumnHeader(FieldInfo fieldInfo, object form, Hashtable langtable)
        {
            // ColumnHeader belongs to a ListView and is a Component, not a Control. Its Name is
            // matched like a control name.
            ColumnHeader tsp = (ColumnHeader)fieldInfo.GetValue(form);
            if (tsp != null && langtable.ContainsKey(tsp.Name.ToLower()))
            {
                string str = (string)langtable[tsp.Name.ToLower()];
                if (!string.IsNullOrEmpty(str))
                {
                    tsp.Text = str;
                }
            }
        }
        private static void SetRadioButton(FieldInfo field, Object form, Hashtable langtable)
        {
            // Same lookup and empty-string rule as the other Set helpers.
            RadioButton rt = (RadioButton)field.GetValue(form);
            if (rt != null && langtable.ContainsKey(rt.Name.ToLower()))
            {
                string str = (string)langtable[rt.Name.ToLower()];
                if (!string.IsNullOrEmpty(str))
                {
                    rt.Text = str;
                }
            }
        }
        private static void SetCheckBox(FieldInfo field, Object form, Hashtable langtable)
        {

            // Check box captions follow the same rule; the checked state is not touched.
            CheckBox rt = (CheckBox)field.GetValue(form);
            if (rt != null && langtable.ContainsKey(rt.Name.ToLower()))
            {
                string str = (string)langtable[rt.Name.ToLower()];
                if (!string.IsNullOrEmpty(str))
                {
                    rt.Text = str;
                }
            }
        }

        private static void SetToolStripDropDownButton(FieldInfo field, object form, Hashtable langtable)
        {
            // Only the button's own Text is set; its drop-down items are reached only through
            // their own fields.
            ToolStripDropDownButton tsp = (ToolStripDropDownButton)field.GetValue(form);
            if (tsp != null && langtable.ContainsKey(tsp.Name.ToLower()))
            {
                string str = (string)langtable[tsp.Name.ToLower()];
                if (!string.IsNullOrEmpty(str))
                {
                    tsp.Text = str;
                }
            }
        }

        private static void SetToolStripButton(FieldInfo field, object form, Hashtable langtable)
        {
            // Same direct Text assignment as the other ToolStrip helpers.
            ToolStripButton tsp = (ToolStripButton)field.GetValue(form);
            if (tsp != null && langtable.ContainsKey(tsp.Name.ToLower()))
            {
                string str = (string)langtable[tsp.Name.ToLower()];
                if (!string.IsNullOrEmpty(str))
                {
                    tsp.Text = str;
                }
            }
        }

        /// <summary>
        /// 獲取根節點
        /// </summary>
        /// <param name="nodeName"></param>
        /// <returns></returns>

        public static XmlNode GetRootNode(string nodeName)
        {
            // 當語言設置改變時，讀取新的語言檔
            if (root == null)
            {
                // Reading Lang loads the language file when root is still null; the local variable
                // is not used.
                string language = Lang;
            }
            if (root != null)
            {
                // nodeName is used as an XPath relative to the document element, so a plain name
                // such as ComboBoxs finds the first direct child with that name.
                var node = root.SelectSingleNode(nodeName);
                if (node == null)
                {
                    // A missing section is created in memory only, and it reaches disk with the
                    // next Save.
                    node = doc.CreateNode(XmlNodeType.Element, nodeName, "");
                    root.AppendChild(node);
                }
                return node;
            }
            // Returned only when no language document is loaded even after reading Lang.
            return null;
        }

        /// <summary>
        /// 獲取節點
        /// </summary>
        /// <param name="node"></param>
        /// <param name="nodeName"></param>
        /// <returns></returns>
        public static XmlNode GetComboxNode(XmlNode node, string nodeName)
        {
            // node must be non-null. Child elements named combobox, in any case, are matched on
            // their first attribute's value, ignoring case. For example, a ComboBox element with
            // name="Color" matches nodeName color.
            var list = node.ChildNodes;
            if (list != null && list.Count != 0)
            {
                for (int i = 0; i < list.Count; i++)
                {
                    if (list[i].Name.ToLower() == "combobox")
                    {
                        if (list[i].Attributes != null && list[i].Attributes.Count > 0 && list[i].Attributes[0].Value.ToLower() == nodeName.ToLower())
                        {
                            return list[i];
                        }
                    }
                }
            }
            // Never returns null. A missing entry is appended with a name attribute, so a reader
            // that asks for an unknown combo box adds an empty element to doc.
            var newNode = doc.CreateNode(XmlNodeType.Element, "ComboBox", "");
            node.AppendChild(newNode);
            var attr = doc.CreateAttribute("name");
            attr.Value = nodeName;
            newNode.Attributes.Append(attr);

            return newNode;
        }
        /// <summary>
        /// 獲取節點
        /// </summary>
        /// <param name="node"></param>
        /// <param name="nodeName"></param>
        /// <returns></returns>
        public static XmlNode GetComboxTypeNode(XmlNode node, string nodeName)
        {
            // Same lookup as GetComboxNode one level lower: it finds a Type child by its first
            // attribute's value, ignoring case, or appends a new Type element named nodeName.
            var list = node.ChildNodes;
            if (list != null && list.Count != 0)
            {
                for (int i = 0; i < list.Count; i++)
                {
                    if (list[i].Name.ToLower() == "type")
                    {
                        if (list[i].Attributes != null && list[i].Attributes.Count > 0 && list[i].Attributes[0].Value.ToLower() == nodeName.ToLower())
                        {
                            return list[i];
                        }
                    }
                }
            }
            var newNode = doc.CreateNode(XmlNodeType.Element, "Type", "");
            node.AppendChild(newNode);
            var attr = doc.CreateAttribute("name");
            attr.Value = nodeName;
            newNode.Attributes.Append(attr);

            return newNode;
        }

        /// <summary>
        /// 獲取ComboBox中的值，返回字典。
        /// 格式如下：
        /// ComboBox中選中的值與對應的字典（中英等）
        /// </summary>
        /// <param name="nodeName"></param>
        /// <returns></returns>
        public static Dictionary<string, Dictionary<string, string>> GetComboxInfo(string nodeName)
        {
            // Builds type name -> (item name -> value) from
            // ComboBoxs/ComboBox[name]/Type[name]/items. Both key levels are lower-cased, and
            // values are kept as written. For example, a Type named EN holding an item with
            // name="Red" value="Red" yields en -> {red -> Red}.
            var dicRet = new Dictionary<string, Dictionary<string, string>>();
            var node = GetRootNode("ComboBoxs");
            if (node == null) return dicRet;
            var comboxnode = GetComboxNode(node, nodeName);
            if (comboxnode == null) return dicRet;
            var nodeList = comboxnode.ChildNodes;
            if (nodeList == null || !(nodeList.Count > 0)) return dicRet;
            for (int i = 0; i < nodeList.Count; i++)
            {
                if (nodeList[i].Name.ToLower() != "type")
                {
                    continue;
                }
                if (nodeList[i].Attributes == null || !(nodeList[i].Attributes.Count > 0))
                {
                    continue;
                }
                // A Type repeated under the same combo box is ignored after its first occurrence,
                // and so are repeated item names within a Type.
                if (dicRet.ContainsKey(nodeList[i].Attributes[0].Value.ToLower()))
                {
                    continue;
                }
                var dic = new Dictionary<string, string>();
                dicRet.Add(nodeList[i].Attributes[0].Value.ToLower(), dic);
                var allNodes = nodeList[i].ChildNodes;
                if (allNodes == null || !(allNodes.Count > 0))
                {
                    continue;
                }
                for (int k = 0; k < allNodes.Count; k++)
                {
                    // An item needs at least two attributes. The first is taken as the key and the
                    // second as the value whatever their names, so the attribute order in the file
                    // matters.
                    if (allNodes[k].Attributes == null || (allNodes[k].Attributes.Count < 2))
                    {
                        continue;
                    }
                    if (dic.ContainsKey(allNodes[k].Attributes[0].Value.ToLower()))
                    {
                        continue;
                    }
                    dic.Add(allNodes[k].Attributes[0].Value.ToLower(), allNodes[k].Attributes[1].Value);
                }
            }
            return dicRet;
        }
        public static Dictionary<string, Dictionary<string, string>> GetComboxInfoEx(string nodeName, Dictionary<string, Dictionary<string, string>> mlist)
        {
            // Merges into the caller's dictionary in place and returns the same instance, or a new
            // one when mlist is null. Keys are looked up lower-cased, so existing entries must
            // already use lower-case keys to be merged instead of duplicated.
            mlist = mlist ?? new Dictionary<string, Dictionary<string, string>>();
            var node = GetRootNode("ComboBoxs");
            if (node != null)
            {
                var comboxnode = GetComboxNode(node, nodeName);
                if (comboxnode != null)
                {
                    var nodeList = comboxnode.ChildNodes;
                    if (nodeList != null && nodeList.Count != 0)
                    {
                        for (int i = 0; i < nodeList.Count; i++)
                        {
                            if (nodeList[i].Name.ToLower() == "type")
                            {
                                if (nodeList[i].Attributes != null && nodeList[i].Attributes.Count > 0)
                                {
                                    // New type: within this Type element the first occurrence of
                                    // each item wins, as in GetComboxInfo.
                                    if (!mlist.ContainsKey(nodeList[i].Attributes[0].Value.ToLower()))
                                    {
                                        var dic = new Dictionary<string, string>();
                                        mlist.Add(nodeList[i].Attributes[0].Value.ToLower(), dic);
                                        var allNodes = nodeList[i].ChildNodes;
                                        if (allNodes != null && allNodes.Count > 0)
                                        {
                                            for (int k = 0; k < allNodes.Count; k++)
                                            {
                                                if (allNodes[k].Attributes != null && (allNodes[k].Attributes.Count >= 2))
                                                {
                                                    if (!dic.ContainsKey(allNodes[k].Attributes[0].Value.ToLower()))
                                                    {
                                                        dic.Add(allNodes[k].Attributes[0].Value.ToLower(), allNodes[k].Attributes[1].Value);
                                                    }
                                                }
                                            }
                                        }

                                    }
                                    else
                                    {
                                        // Known type: values from the file overwrite the
                                        // dictionary's values for the same item, and new items are
                                        // added. For example, {red -> Rot} plus a file item
                                        // red=Red becomes {red -> Red}. This also means a Type
                                        // repeated in the file lets its later occurrence override
                                        // the earlier one.
                                        var dic = mlist[nodeList[i].Attributes[0].Value.ToLower()];
                                        var allNodes = nodeList[i].ChildNodes;
                                        if (allNodes != null && allNodes.Count > 0)
                                        {
                                            for (int k = 0; k < allNodes.Count; k++)
                                            {
                                                if (allNodes[k].Attributes != null && (allNodes[k].Attributes.Count >= 2))
                                                {
                                                    if (!dic.ContainsKey(allNodes[k].Attributes[0].Value.ToLower()))
                                                    {
                                                        dic.Add(allNodes[k].Attributes[0].Value.ToLower(), allNodes[k].Attributes[1].Value);
                                                    }
                                                    else
                                                    {
                                                        dic[allNodes[k].Attributes[0].Value.ToLower()] = allNodes[k].Attributes[1].Value;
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
            }
            return mlist;
        }
        /// <summary>
        /// 設置ComboBox選中的中文
        /// </summary>
        /// <param name="nodeName"></param>
        /// <param name="mlist"></param>
        public static void SetComboxInfo(string nodeName, Dictionary<string, Dictionary<string, string>> mlist)
        {
            // Writes mlist back as ComboBoxs/ComboBox[name=nodeName]/Type[name]/Add[name,value]
            // and creates any missing level. The changes stay in doc until Save is called.
            var node = GetRootNode("ComboBoxs");
            if (node != null && mlist != null)
            {
                var comboxnode = GetComboxNode(node, nodeName);
                if (comboxnode != null)
                {
                    foreach (var item in mlist)
                    {
                        var childNode = GetComboxTypeNode(comboxnode, item.Key);
                        if (childNode != null)
                        {
                            foreach (var val in item.Value)
                            {
                                // Uses the default case-insensitive match of SetAddNodeValue, so
                                // an existing Add named Red is updated by the key red instead of
                                // duplicated.
                                SetAddNodeValue(val.Key, val.Value, childNode);
                            }
                        }
                    }
                }
            }
        }

        public static void SetAddNodeValue(string nodeName, string nodeValue, XmlNode node, bool CaseSensitive = false)
        {
            if (node != null)
            {
                var nodeList = node.ChildNodes;
                bool changeFlag = false;
                // Searches only when node has children; an empty node always gets a new Add
                // element.
                if (nodeList != null && nodeList.Count != 0)
                {
                    XmlNode findNode;
                    if (CaseSensitive)
                    {
                        findNode = node.SelectSingleNode("Add[@name='" + nodeName + "']");
                    }
                    else
                    {
                        // XPath 1.0 has no upper-case function, so translate maps a-z to A-Z on
                        // the stored name, which is then compared with nodeName.ToUpper(). Letters
                        // outside a-z are compared as they are.
                        findNode = node.SelectSingleNode("Add[translate(@name, 'abcdefghijklmnopqrstuvwxyz', 'ABCDEFGHIJKLMNOPQRSTUVWXYZ') = '" + nodeName.ToUpper() + "']");
                    }
                    if (findNode != null)
                    {
                        changeFlag = true;
                        // Existing entry: only its value attribute changes, and the name keeps its
                        // stored spelling.
                        findNode.Attributes["value"].Value = nodeValue;
                    }
                }
                if (!changeFlag)
                {
                    // New entries are appended after the existing children as an Add element with
                    // name and value attributes, in that order.
                    var newNode = doc.CreateNode(XmlNodeType.Element, "Add", "");
                    var attr = doc.CreateAttribute("name");
                    attr.Value = nodeName;
                    newNode.Attributes.Append(attr);
                    attr = doc.CreateAttribute("value");
                    attr.Value = nodeValue;
                    newNode.Attributes.Append(attr);
                    node.AppendChild(newNode);
                }
            }
        }
        /// <summary>
        ///獲取對應節點的值
        /// </summary>
        /// <param name="nodeName"></param>
        /// <returns></returns>
        public static string GetAddNodeValueByName(string nodeName, XmlNode node, bool CaseSensitive = true)
        {
            // Returns an empty string when node is null, when it has no children, or when no Add
            // element matches. Callers cannot tell a missing entry from an empty value.
            var val = string.Empty;
            if (node != null)
            {
                var nodeList = node.ChildNodes;
                if (nodeList != null && nodeList.Count != 0)
                {
                    XmlNode findNode;
                    // Unlike SetAddNodeValue, the default here is case-sensitive. A value written
                    // under Red is therefore not found by red unless CaseSensitive is false.
                    if (CaseSensitive)
                    {
                        findNode = node.SelectSingleNode("Add[@name='" + nodeName + "']");
                    }
                    else
                    {
                        findNode = node.SelectSingleNode("Add[translate(@name, 'abcdefghijklmnopqrstuvwxyz', 'ABCDEFGHIJKLMNOPQRSTUVWXYZ') = '" + nodeName.ToUpper() + "']");
                    }
                    if (findNode != null)
                    {
                        val = findNode.Attributes["value"].Value;
                    }
                }
            }
            return val;
        }

        /// <summary>
        /// 保存配置文件
        /// </summary>
        public static void Save()
        {
            // Writes the whole shared document, including ComboBoxs edits and exported form
            // entries, to the file of m_lang. m_lang is read directly, so the Lang getter or
            // setter must have resolved a language first for the path to name that language's
            // file.
            doc.Save(Path.GetDirectoryName(Application.ExecutablePath) + @"\Languages\" + m_lang + ".xml");
        }
        /// <summary>
        /// 獲取當前窗體可翻譯字段並輸出到配置文件
        /// </summary>
        /// <param name="form"></param>
        /// <param name="formName"></param>
        public static void OutInfos(Object form, string formName)
        {

            // Exports the current texts of a form's supported fields into the Controls node for
            // formName, then saves the file. It handles the same field types as FillProps except
            // TabPage and TreeView, and it also leaves ComboBox and TextBox out.
            if (!string.IsNullOrEmpty(formName))
            {
                var node = GetFromControlsNode(formName);
                if (node != null)
                {
                    // form must be non-null. GetType is called before the try block, so a null
                    // form throws to the caller.
                    FieldInfo[] fieldInfos = form.GetType().GetFields(BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.Public);
                    try
                    {
                        //得到窗體的資源
                        var tmpForm = form as Form;
                        // The form caption is stored under formName itself. LocaleForm later looks
                        // up this key, lower-cased, for the title.
                        if (tmpForm != null)
                        {
                            //設置窗體的語言的標題
                            SetControlNodeValue(formName, tmpForm.Text, node);
                        }
                        for (int i = 0; i < fieldInfos.Length; i++)
                        {
                            // Same message pumping as in FillProps, once per field.
                            Application.DoEvents();
                            if (typeof(Label) == fieldInfos[i].FieldType)
                            {
                                OutLable(fieldInfos[i], form, node);
                            }
                            else if (typeof(Button) == fieldInfos[i].FieldType)
                            {
                                OutBotton(fieldInfos[i], form, node);
                            }
                            else if (typeof(ToolStripItem) == fieldInfos[i].FieldType)
                            {
                                OutToolStripItem(fieldInfos[i], form, node);
                            }
                            else if (typeof(ToolStripMenuItem) == fieldInfos[i].FieldType)
                            {
                                OutToolStripMenuItem(fieldInfos[i], form, node);
                            }
                            else if (typeof(ToolStripLabel) == fieldInfos[i].FieldType)
                            {
                                OutToolStripLabel(fieldInfos[i], form, node);
                            }
                            else if (typeof(DataGridViewTextBoxColumn) == fieldInfos[i].FieldType)
                            {
                                OutDataGridViewTextBoxColumn(fieldInfos[i], form, node);
                            }
                            else if (typeof(DataGridViewCheckBoxColumn) == fieldInfos[i].FieldType)
                            {
                                OutDataGridViewCheckBoxColumn(fieldInfos[i], form, node);
                            }
                            else if (typeof(ToolStripButton) == fieldInfos[i].FieldType)
                            {
                                OutToolStripButton(fieldInfos[i], form, node);
                            }
                            else if (typeof(ToolStripDropDownButton) == fieldInfos[i].FieldType)
                            {
                                OutToolStripDropDownButton(fieldInfos[i], form, node);
                            }
                            else if (typeof(CheckBox) == fieldInfos[i].FieldType)
                            {
                                OutCheckBox(fieldInfos[i], form, node);
                            }
                            else if (typeof(RadioButton) == fieldInfos[i].FieldType)
                            {
                                OutRadioButton(fieldInfos[i], form, node);
                            }
                            else if (typeof(ColumnHeader) == fieldInfos[i].FieldType)
                            {
                                OutColumnHeader(fieldInfos[i], form, node);
                            }
                            else if (typeof(GroupBox) == fieldInfos[i].FieldType)
                            {
                                OutGroupBox(fieldInfos[i], form, node);
                            }
                            else if (typeof(LinkLabel) == fieldInfos[i].FieldType)
                            {
                                OutLinkLabel(fieldInfos[i], form, node);
                            }
                            else if (typeof(ToolStripStatusLabel) == fieldInfos[i].FieldType)
                            {
                                OutToolStripStatusLabel(fieldInfos[i], form, node);
                            }
                            else if (typeof(DataGridViewComboBoxColumn) == fieldInfos[i].FieldType)
                            {
                                OutDataGridViewComboBoxColumn(fieldInfos[i], form, node);
                            }
                        }
                        // Saved once after all fields. A failure part-way through skips Save, and
                        // the changes made so far stay only in memory until the next Save.
                        Save();
                    }
                    catch (Exception ex)
                    {
                        Console.WriteLine(ex.ToString());
                    }
                }
            }
        }
        private static void OutDataGridViewComboBoxColumn(FieldInfo fieldInfo, object form, XmlNode node)
        {
            // Grid columns export HeaderText, the same property the Set helpers translate.
            DataGridViewComboBoxColumn tsp = (DataGridViewComboBoxColumn)fieldInfo.GetValue(form);
            if (tsp != null)
            {
                SetControlNodeValue(tsp.Name, tsp.HeaderText, node);
            }
        }
        private static void OutToolStripStatusLabel(FieldInfo fieldInfo, object form, XmlNode node)
        {
            // Exports Text under the item's designer Name, with no null or empty check on the
            // text.
            ToolStripStatusLabel tsp = (ToolStripStatusLabel)fieldInfo.GetValue(form);
            if (tsp != null)
            {
                SetControlNodeValue(tsp.Name, tsp.Text, node);
            }
        }
        private static void OutLinkLabel(FieldInfo fieldInfo, object form, XmlNode node)
        {
            // Same export as the other helpers: Name becomes the key and Text the stored text.
            LinkLabel tsp = (LinkLabel)fieldInfo.GetValue(form);
            if (tsp != null)
            {
                SetControlNodeValue(tsp.Name, tsp.Text, node);
            }
        }
        private static void OutGroupBox(FieldInfo fieldInfo, object form, XmlNode node)
        {
            // The caption of the group box only; its children are exported through their own
            // fields.
            GroupBox tsp = (GroupBox)fieldInfo.GetValue(form);
            if (tsp != null)
            {
                SetControlNodeValue(tsp.Name, tsp.Text, node);
            }
        }
        private static void OutColumnHeader(FieldInfo fieldInfo, object form, XmlNode node)
        {
            // Column headers export their Text under their Name, which must be set for
            // ReadResource to find it again.
            ColumnHeader tsp = (ColumnHeader)fieldInfo.GetValue(form);
            if (tsp != null)
            {
                SetControlNodeValue(tsp.Name, tsp.Text, node);
            }
        }
        private static void OutRadioButton(FieldInfo fieldInfo, object form, XmlNode node)
        {
            // Each Out helper casts to the type that OutInfos matched exactly, so the cast does
            // not fail on a non-null value.
            RadioButton rt = (RadioButton)fieldInfo.GetValue(form);
            if (rt != null)
            {
                SetControlNodeValue(rt.Name, rt.Text, node);
            }
        }
        private static void OutCheckBox(FieldInfo fieldInfo, object form, XmlNode node)
        {
            // Same export rule as the other Out helpers.
            CheckBox rt = (CheckBox)fieldInfo.GetValue(form);
            if (rt != null)
            {
                SetControlNodeValue(rt.Name, rt.Text, node);
            }
        }
        private static void OutToolStripDropDownButton(FieldInfo field, object form, XmlNode node)
        {
            // Only the button's own text is exported.
            ToolStripDropDownButton tsp = (ToolStripDropDownButton)field.GetValue(form);
            if (tsp != null)
            {
                SetControlNodeValue(tsp.Name, tsp.Text, node);
            }
        }
        private static void OutToolStripButton(FieldInfo field, object form, XmlNode node)
        {
            // Same export rule as the other ToolStrip helpers.
            ToolStripButton tsp = (ToolStripButton)field.GetValue(form);
            if (tsp != null)
            {
                SetControlNodeValue(tsp.Name, tsp.Text, node);
            }
        }
        /// <summary>
        /// 根據窗體名稱獲取節點
        /// </summary>
        /// <param name="frmName"></param>
        /// <returns></returns>
        private static XmlNode GetFromControlsNode(string frmName)
        {
            // 當語言設置改變時，讀取新的語言檔
            if (root == null)
            {
                string language = Lang;
            }

            //找到對應窗體的資源
            if (root != null)
            {
                // Scans the Form children of root in order. A Form is recognized only if it has a
                // second child and its first child is Name, in any case, with text equal to
                // frmName exactly. That second child is returned as the Controls node whatever its
                // name.
                var nodeList = root.ChildNodes;
                if (nodeList != null && nodeList.Count != 0)
                {
                    for (int i = 0; i < nodeList.Count; i++)
                    {
                        if (nodeList[i].Name.ToLower() == "form")
                        {
                            var nl = nodeList[i].ChildNodes;
                            if (nl != null && nl.Count > 1)
                            {
                                if (nl[0].Name.ToLower() == "name" && nl[0].InnerText == frmName)
                                {
                                    return nl[1];
                                }
                            }
                        }
                    }
                }

                // No match: append a Form holding Name then Controls, in that child order, which
                // is the shape both this scan and the XPath in ReadResource expect. The new
                // Controls element is returned.
                var fromNode = doc.CreateNode(XmlNodeType.Element, "Form", "");
                root.AppendChild(fromNode);
                var node = doc.CreateNode(XmlNodeType.Element, "Name", "");
                node.InnerXml = frmName;
                fromNode.AppendChild(node);
                node = doc.CreateNode(XmlNodeType.Element, "Controls", "");
                fromNode.AppendChild(node);
                return node;
            }
            return null;
        }
        /// <summary>
        /// 更新配置文件節點的值，不存在則創建並賦值。
        /// </summary>
        /// <param name="nodeName"></param>
        /// <param name="nodeValue"></param>
        /// <param name="node"></param>
        private static void SetControlNodeValue(string nodeName, string nodeValue, XmlNode node)
        {
            if (node != null)
            {
                var nodeList = node.ChildNodes;
                bool changeFlag = false;
                if (nodeList != null && nodeList.Count != 0)
                {
                    for (int i = 0; i < nodeList.Count; i++)
                    {
                        // Matches any child with exactly two attributes whose first value equals
                        // nodeName ignoring case, and overwrites the second. For example,
                        // name="btnOK" text="OK" with nodeName BtnOk and value Confirm becomes
                        // text Confirm, while the stored name keeps its spelling.
                        if (nodeList[i].Attributes != null && nodeList[i].Attributes.Count == 2 && nodeList[i].Attributes[0].Value.ToLower() == nodeName.ToLower())
                        {
                            nodeList[i].Attributes[1].Value = nodeValue;
                            changeFlag = true;
                            // Only the first match is updated; later duplicates keep their old
                            // text.
                            break;
                        }
                    }
                }
                if (!changeFlag)
                {
                    // New entries use the name-then-text attribute order that ReadResource relies
                    // on when it reads Attributes[0] and Attributes[1].
                    var newNode = doc.CreateNode(XmlNodeType.Element, "Control", "");
                    var attr = doc.CreateAttribute("name");
                    attr.Value = nodeName;
                    newNode.Attributes.Append(attr);
                    attr = doc.CreateAttribute("text");
                    attr.Value = nodeValue;
                    newNode.Attributes.Append(attr);
                    node.AppendChild(newNode);
                }
            }
        }
        private static void OutLable(FieldInfo field, Object form, XmlNode node)
        {
            // Stores the designer name unchanged. ReadResource lower-cases names when reading, so
            // case in the file does not affect the lookup.
            Label label = (Label)field.GetValue(form);
            if (label != null)
            {
                SetControlNodeValue(label.Name, label.Text, node);
            }
        }
        private static void OutBotton(FieldInfo field, Object form, XmlNode node)
        {
            // Same export pattern as OutLable.
            Button btn = (Button)field.GetValue(form);
            if (btn != null)
            {
                SetControlNodeValue(btn.Name, btn.Text, node);
            }
        }
        private static void OutToolStripItem(FieldInfo field, object form, XmlNode node)
        {
            // Reached only for fields declared exactly as ToolStripItem.
            ToolStripItem tsp = (ToolStripItem)field.GetValue(form);
            if (tsp != null)
            {
                SetControlNodeValue(tsp.Name, tsp.Text, node);
            }
        }
        private static void OutToolStripLabel(FieldInfo field, object form, XmlNode node)
        {
            // Same export pattern as the other ToolStrip helpers.
            ToolStripLabel tsp = (ToolStripLabel)field.GetValue(form);
            if (tsp != null)
            {
                SetControlNodeValue(tsp.Name, tsp.Text, node);
            }
        }
        private static void OutToolStripMenuItem(FieldInfo field, object form, XmlNode node)
        {
            // Exports the menu item's own text; its sub-items need fields of their own.
            ToolStripMenuItem tsp = (ToolStripMenuItem)field.GetValue(form);
            if (tsp != null)
            {
                SetControlNodeValue(tsp.Name, tsp.Text, node);
            }
        }
        private static void OutDataGridViewTextBoxColumn(FieldInfo field, object form, XmlNode node)
        {

            // HeaderText is exported so that it pairs with SetDataGridViewTextBoxColumn.
            DataGridViewTextBoxColumn tsp = (DataGridViewTextBoxColumn)field.GetValue(form);
            if (tsp != null)
            {
                SetControlNodeValue(tsp.Name, tsp.HeaderText, node);
            }
        }

        private static void OutDataGridViewCheckBoxColumn(FieldInfo field, object form, XmlNode node)
        {
            // HeaderText is exported so that it pairs with SetDataGridViewCheckBoxColumn.
            DataGridViewCheckBoxColumn tsp = (DataGridViewCheckBoxColumn)field.GetValue(form);
            if (tsp != null)
            {
                SetControlNodeValue(tsp.Name, tsp.HeaderText, node);
            }
        }

        /// <summary>
        /// 調整ComboBox下拉框大小
        /// </summary>
        /// <param name="cmb"></param>
        /// <param name="form"></param>
        public static void ComboBoxAutoSize(ComboBox cmb, Form form)
        {
            // Sets DropDownWidth to the wider of the combo box's own width and its widest item
            // measured in cmb.Font, so long items are not cut off in the open list.
            int maxWidth = 0;
            int bw = 0;
            // With more items than MaxDropDownItems the open list scrolls and shows a vertical
            // scroll bar; in that case 16 pixels are added to the measured width.
            if (cmb.Items.Count > cmb.MaxDropDownItems)
            {
                bw = 16;
            }
            var g = form.CreateGraphics();
            for (int i = 0; i < cmb.Items.Count; i++)
            {
                var size = g.MeasureString(cmb.Items[i].ToString(), cmb.Font);
                // maxWidth already includes bw while size.Width does not. With bw 16 and items 100
                // and 110 pixels wide, the first item sets maxWidth to 116, and the second (110 <
                // 116) leaves it there.
                if (maxWidth < (int)size.Width)
                {
                    maxWidth = ((int)size.Width) + bw;
                }
            }
            // Starting from the control's own width means the drop-down is never narrower than the
            // box itself.
            cmb.DropDownWidth = cmb.Width;
            if (cmb.DropDownWidth < maxWidth)
            {
                cmb.DropDownWidth = maxWidth;
            }
        }
        /// <summary> 
        /// 調整ComboBox下拉框大小(UserControl)
        /// </summary>
        /// <param name="cmb"></param>
        /// <param name="form"></param>
        public static void ComboBoxAutoSize(ComboBox cmb, UserControl form)
        {
            // Same sizing as the Form overload, but it measures with a Graphics created from the
            // UserControl.
            int maxWidth = 0;
            int bw = 0;
            if (cmb.Items.Count > cmb.MaxDropDownItems)
            {
                bw = 16;
            }
            var g = form.CreateGraphics();
            for (int i = 0; i < cmb.Items.Count; i++)
            {
                var size = g.MeasureString(cmb.Items[i].ToString(), cmb.Font);
                if (maxWidth < (int)size.Width)
                {
                    maxWidth = ((int)size.Width) + bw;
                }
            }
            cmb.DropDownWidth = cmb.Width;
            if (cmb.DropDownWidth < maxWidth)
            {
                cmb.DropDownWidth = maxWidth;
            }
        }

        /// <summary>
        /// 獲取對應類型的默認值
        /// </summary>
        /// <returns></returns>
        public static Dictionary<Type, Object> GetTypeDefaultValue()
        {
            // Placeholder constructor arguments keyed by exact parameter type, used by
            // GenerateControlLang. Numbers are 1, char is '1', string is "1", List<int> is a
            // one-element list and bool is false. A new dictionary and list are built on every
            // call.
            var dic = new Dictionary<Type, Object>();
            dic.Add(typeof(bool), false);
            dic.Add(typeof(byte), (byte)1);
            dic.Add(typeof(sbyte), (sbyte)1);
            dic.Add(typeof(char), '1');
            dic.Add(typeof(decimal), 1m);
            dic.Add(typeof(double), 1.0d);
            dic.Add(typeof(float), 1.0f);
            dic.Add(typeof(short), (short)1);
            dic.Add(typeof(ushort), (ushort)1);
            dic.Add(typeof(int), (int)1);
            dic.Add(typeof(uint), (uint)1);
            dic.Add(typeof(long), (long)1);
            dic.Add(typeof(ulong), (ulong)1);
            dic.Add(typeof(string), "1");
            List<int> lst = new List<int>();
            lst.Add(1);
            dic.Add(typeof(List<int>), lst);
            return dic;
        }

        /// <summary>
        /// 根據類型生成語言文件
        /// </summary>
        /// <param name="classes"></param>
        /// <param name="SolutionPath"></param>
        /// <param name="dicFailedType"></param>
        public static void GenerateLanguageFile(Type[] classes, String SolutionPath, out Dictionary<string, ConstructorInfo> dicFailedType)
        {
            // The out parameter must be assigned on every path. It stays null only if
            // GenerateControlLang throws before it creates its dictionary.
            dicFailedType = null;
            try
            {
                // Any exception from either step is swallowed by the empty catch below, which ends
                // generation silently. For instance, a classes array that holds the same type
                // twice makes dicFailedType.Add throw on the repeated key, and the message scan is
                // then skipped.
                GenerateControlLang(classes, out dicFailedType);
                // Message keys are collected from .cs files under the folder that contains
                // SolutionPath, searched recursively.
                var msgPath = Path.GetDirectoryName(SolutionPath);
                DirectoryInfo dirInfo = new DirectoryInfo(msgPath);
                if (dirInfo != null)
                {
                    GenerateMsgLang(dirInfo);
                }
            }
            catch
            {
            }
        }
        /// <summary>
        /// 生成控件語言
        /// </summary>
        /// <param name="classes"></param>
        /// <param name="dicFailedType"></param>
        private static void GenerateControlLang(Type[] classes, out Dictionary<string, ConstructorInfo> dicFailedType)
        {
            bool ThereIsTypeNotSupport;
            ConstructorInfo[] constructorInfo;
            ParameterInfo[] serviceAttributes;
            object[] args = null;
            object obj = null;
            var dicType = GetTypeDefaultValue();
            dicFailedType = new Dictionary<string, ConstructorInfo>();
            if (classes != null)
            {
                foreach (var item in classes)
                {
                    // Only Form and UserControl subclasses are constructed. Every public
                    // constructor of each type is tried, so a type with two usable constructors is
                    // instantiated twice.
                    if (item.IsSubclassOf(typeof(Form)) || item.IsSubclassOf(typeof(UserControl)))
                    {
                        constructorInfo = item.GetConstructors();
                        for (int i = 0; i < constructorInfo.Length; i++)
                        {
                            // ThereIsTypeNotSupport stays true only when every parameter type has
                            // a placeholder in dicType. It is set false on the first unsupported
                            // type.
                            ThereIsTypeNotSupport = true;
                            args = null;
                            serviceAttributes = constructorInfo[i].GetParameters();
                            if (serviceAttributes != null && serviceAttributes.Length > 0)
                            {
                                args = new object[serviceAttributes.Length];
                                foreach (var attr in serviceAttributes)
                                {
                                    if (!dicType.ContainsKey(attr.ParameterType))
                                    {
                                        ThereIsTypeNotSupport = false;
                                        // Unsupported constructors are reported under the type's
                                        // full name and the constructor's index in
                                        // GetConstructors, for example Ns.EditForm:1.
                                        dicFailedType.Add(item.FullName + ":" + i, constructorInfo[i]);
                                        break;
                                    }
                                    // Arguments are placed by ParameterInfo.Position, so args
                                    // follows the declared order. The lookup is by exact type, so
                                    // nullable, enum and other reference parameters count as
                                    // unsupported.
                                    args[attr.Position] = dicType[attr.ParameterType];
                                }
                                if (!ThereIsTypeNotSupport)
                                {
                                    continue;
                                }
                                try
                                {
                                    // The instance is dropped at once; whatever the run
                                    // contributes comes from the constructor's own work.
                                    // Exceptions from construction are swallowed, so a failing
                                    // constructor is neither reported nor retried.
                                    obj = Activator.CreateInstance(item, args);
                                    obj = null;
                                }
                                catch
                                {
                                }
                            }
                            else
                            {
                                try
                                {
                                    // Parameterless constructors are called directly, with the
                                    // same silent handling of failures.
                                    obj = Activator.CreateInstance(item);
                                    obj = null;
                                }
                                catch
                                {
                                }
                            }

                        }
                    }
                }
            }
        }
        /// <summary>
        /// 生成語言信息
        /// </summary>
        /// <param name="dirInfo"></param>
        private static void GenerateMsgLang(DirectoryInfo dirInfo)
        {
            if (dirInfo == null)
                return;

            DirectoryInfo[] di_Sub;
            // The .cs files in this folder are processed first, and then each subfolder in turn. A
            // folder without any files returns at once, and its subfolders are not visited.
            FileInfo[] fi_Files = dirInfo.GetFiles();
            if (fi_Files == null || fi_Files.Length == 0)
                return;

            FileStream file = null;
            StreamReader sr = null;
            // Calls are recognized in the text after all spaces and CRLF pairs are removed, so
            // ShowMsgInfos.GetInfo( "E01" , "Saved" ) is matched as
            // ShowMsgInfos.GetInfo("E01","Saved"). Spaces inside the quoted texts are removed as
            // well.
            string leftStr = "ShowMsgInfos.GetInfo(\"";
            string rightStr1 = "\"";
            string rightStr2 = "\"";
            for (int i = 0; i < fi_Files.Length; i++)
            {
                // EndsWith is case-sensitive, so only names ending exactly in .cs are scanned.
                if (!fi_Files[i].Name.EndsWith(".cs"))
                {
                    continue;
                }
                try
                {
                    // A file that cannot be opened or read is skipped. The catch below closes
                    // whatever was opened.
                    file = File.Open(fi_Files[i].FullName, FileMode.Open);
                    sr = new StreamReader(file);

                    string original = sr.ReadToEnd().Replace(" ", "").Replace("\r\n", "");
                    int idxBegin = original.IndexOf(leftStr);
                    // The loop runs only while idxBegin is positive, so a match at position 0 of
                    // the compacted text would not be processed.
                    while (idxBegin > 0)
                    {
                        string str1 = string.Empty;
                        string str2 = string.Empty;
                        // The search for the closing quote starts one character past the key's
                        // first character.
                        int idxEnd = original.IndexOf(rightStr1, idxBegin + leftStr.Length + 1);
                        if (idxEnd > 0)
                        {
                            // str1 is the key between the quotes. Adding 3 to the closing quote
                            // steps over the quote, the comma and the second opening quote to the
                            // first character of the second argument. With the example above, str1
                            // is E01 and str2 is Saved.
                            str1 = original.Substring(idxBegin + leftStr.Length, idxEnd - idxBegin - leftStr.Length);
                            idxBegin = idxEnd + 3;
                            idxEnd = original.IndexOf(rightStr2, idxBegin);
                            if (idxBegin > 0 && idxEnd > 0)
                            {
                                str2 = original.Substring(idxBegin, idxEnd - idxBegin);
                            }

                            if (!string.IsNullOrEmpty(str1))
                            {
                                // Each key found is passed to ShowMsgInfos.GetInfo with its text.
                                // str2 stays empty when the second argument has no closing quote.
                                ShowMsgInfos.GetInfo(str1, str2);
                            }
                        }
                        // The next search starts at idxEnd, which is after the second argument's
                        // closing quote when one was found.
                        idxBegin = original.IndexOf(leftStr, idxEnd);
                    }
                    sr.Close();
                    file.Close();

                    sr = null;
                    file = null;
                }
                catch
                {
                    if (sr != null)
                    {
                        sr.Close();
                        sr = null;
                    }
                    if (file != null)
                    {
                        file.Close();
                        file = null;
                    }
                }

            }

            // Recursion into subfolders happens only after every file in this folder has been
            // handled.
            di_Sub = dirInfo.GetDirectories();
            if (di_Sub == null || di_Sub.Length == 0)
                return;

            foreach (DirectoryInfo item in di_Sub)
            {
                GenerateMsgLang(item);
            }
        }
    }
}
