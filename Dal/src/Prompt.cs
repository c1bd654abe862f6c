/*
 * Builds small modal Windows Forms dialogs in code and returns what the user entered as a string.
 * Each method creates a form, adds its controls, shows it with ShowDialog and reads the controls
 * afterwards. The two search dialogs differ only in how the checked list is filled: from parallel
 * arrays or through CommonClass.listDataFill. The top-level methods return an empty string unless
 * the dialog ends with OK, while the two nested classes return "text;choice" however the dialog
 * was closed.
 */
using System;
using System.Windows.Forms;
using System.Drawing;

namespace Dal
{
    public static class Prompt
    {

        public static string ShowDialog(string text, string caption)
        {
            // Controls use absolute pixel positions, so resizing this form needs matching changes
            // to their Left and Top values.
            Form prompt = new Form()
            {
                Width = 500,
                Height = 150,
                FormBorderStyle = FormBorderStyle.FixedDialog,
                Text = caption,
                StartPosition = FormStartPosition.CenterScreen
            };
            Label textLabel = new Label() { Left = 50, Top = 20, Text = text };
            TextBox textBox = new TextBox() { Left = 50, Top = 50, Width = 400 };
            // DialogResult = OK is what makes the check below succeed; the Click handler only
            // closes the form.
            Button confirmation = new Button() { Text = "Ok", Left = 350, Width = 100, Top = 70, DialogResult = DialogResult.OK };
            confirmation.Click += (sender, e) => { prompt.Close(); };
            prompt.Controls.Add(textBox);
            prompt.Controls.Add(confirmation);
            prompt.Controls.Add(textLabel);
            // AcceptButton lets Enter confirm the dialog.
            prompt.AcceptButton = confirmation;

            // Closing with the title-bar button gives Cancel, so the typed text is discarded and
            // an empty string is returned.
            return prompt.ShowDialog() == DialogResult.OK ? textBox.Text : "";
        }

        /// <summary>
        /// 通用查询自定义窗体
        /// </summary>
        /// <param name="indexs">查询项目数组</param>
        /// <param name="values">查询项的值数组</param>
        public static string GeneralSerachListDialog(string[] indexs,string[] values, string caption)
        {
            Form prompt = new Form()
            {
                Width = 331,
                Height = 416,
                FormBorderStyle = FormBorderStyle.FixedDialog,
                Text = caption,
                StartPosition = FormStartPosition.CenterScreen
            };
            
           CheckedListBox checkedListBox1 = new System.Windows.Forms.CheckedListBox() { Left = 12, Top = 56, Width = 294, Height = 289 ,Text=caption};
         
            checkedListBox1.Name = "checkedListBox1";
            checkedListBox1.TabIndex = 9;
            Label label22 = new Label() { Left = 23, Top = 19, Width = 111, Height = 17 };
            label22.AutoSize = true;
            label22.Font = new Font("Tahoma", 10F, System.Drawing.FontStyle.Bold);
            label22.Name = "label22";
            label22.TabIndex = 41;
            label22.Text = "General Search";
            Button confirmation = new Button() { Text = "Ok", Left = 17, Top = 351, Width = 75,  Height = 23,DialogResult = DialogResult.OK };
            // Both buttons carry a DialogResult. Clicking Cancel sets the result to Cancel, which
            // closes the modal form without any handler.
            Button cancel = new Button() { Text = "Cancel", Left = 222, Top = 351, Width = 75,  Height = 23, DialogResult = DialogResult.Cancel };
            confirmation.Click += (sender, e) => { prompt.Close(); };
            prompt.Controls.Add(checkedListBox1);
            prompt.Controls.Add(confirmation);
            prompt.Controls.Add(cancel);
            prompt.Controls.Add(label22);
            prompt.AcceptButton = confirmation;

            // values is read with the same i, so it must be at least as long as indexs or this
            // throws. Each entry reads index:value, for example "A:1".
            for (int i = 0; i < indexs.Length; i++)
                checkedListBox1.Items.Add(indexs[i] + ":" + values[i]);

            // The checked items are turned into one comma-separated string by
            // CommonClass.listDataTostr. Cancel gives an empty string.
            return prompt.ShowDialog() == DialogResult.OK ? CommonClass.listDataTostr(checkedListBox1, ",", true) : "";
        }
        /// <summary>
        /// Same dialog as GeneralSerachListDialog, except the list items come from running SQL
        /// through listDataFill with Key and Name_e.
        /// </summary>
        public static string GeneralSerachDialog(string SQL, string Key, string Name_e, string caption)
        {
            Form prompt = new Form()
            {
                Width = 331,
                Height = 416,
                FormBorderStyle = FormBorderStyle.FixedDialog,
                Text = caption,
                StartPosition = FormStartPosition.CenterScreen
            };

            CheckedListBox checkedListBox1 = new System.Windows.Forms.CheckedListBox() { Left = 12, Top = 56, Width = 294, Height = 289, Text = caption };
            
            checkedListBox1.Name = "checkedListBox1";
            checkedListBox1.TabIndex = 9;
            
            Label label22 = new Label() { Left = 23, Top = 19, Width = 111, Height = 17 };
            label22.AutoSize = true;
            label22.Font = new Font("Tahoma", 10F, System.Drawing.FontStyle.Bold);
            label22.Name = "label22";
            label22.TabIndex = 41;
            label22.Text = "General Search";

            Button confirmation = new Button() { Text = "Ok", Left = 17, Top = 351, Width = 75, Height = 23, DialogResult = DialogResult.OK };
            Button cancel = new Button() { Text = "Cancel", Left = 222, Top = 351, Width = 75, Height = 23, DialogResult = DialogResult.Cancel };
            confirmation.Click += (sender, e) => { prompt.Close(); };
            prompt.Controls.Add(checkedListBox1);
            prompt.Controls.Add(confirmation);
            prompt.Controls.Add(cancel);
            prompt.Controls.Add(label22);
            prompt.AcceptButton = confirmation;
            
            // The list is filled before ShowDialog, so the query completes before the user sees
            // the form.
            CommonClass.listDataFill("", ref checkedListBox1, SQL, Key, Name_e, Name_e,false);
         

            return prompt.ShowDialog() == DialogResult.OK ? CommonClass.listDataTostr(checkedListBox1, ",", true) : "";
        }

        public static class PromptForTextAndSelection
        {

            /// <summary>
            /// Returns the typed text and the chosen item joined by ';'.
            /// </summary>
            public static string ShowDialog(string caption, string text, string selStr)
            {
                Form prompt = new Form();
                prompt.Width = 280;
                prompt.Height = 160;
                prompt.Text = caption;

                Label textLabel = new Label() { Left = 16, Top = 20, Width = 240, Text = text };
                TextBox textBox = new TextBox() { Left = 16, Top = 40, Width = 240, TabIndex = 0, TabStop = true };

                Label selText = new Label() { Left = 16, Top = 66, Width = 88, Text = selStr };
                // The three options are fixed here; selStr only sets the label beside the box.
                ComboBox selComboBox = new ComboBox() { Left = 112, Top = 64, Width = 144 };
                selComboBox.Items.Add("Dark Grey");
                selComboBox.Items.Add("Orange");
                selComboBox.Items.Add("None");

                // This button sets no DialogResult and the ShowDialog result is ignored, so
                // closing the window by any means still returns the current text and selection.
                Button confirmation = new Button() { Text = "In Ordnung!", Left = 16, Width = 80, Top = 88, TabIndex = 1, TabStop = true };
                confirmation.Click += (sender, e) => { prompt.Close(); };
                prompt.Controls.Add(textLabel);
                prompt.Controls.Add(textBox);
                prompt.Controls.Add(selText);
                prompt.Controls.Add(selComboBox);
                prompt.Controls.Add(confirmation);
                prompt.AcceptButton = confirmation;
                prompt.StartPosition = FormStartPosition.CenterScreen;
                prompt.ShowDialog();

                // With no item chosen, Convert.ToString(null) gives an empty string, so the result
                // is for example "abc;". The text is not escaped, so a ';' typed into it makes the
                // split point ambiguous.
                return string.Format("{0};{1}", textBox.Text, Convert.ToString(selComboBox.SelectedItem));
            }
        }

        public static class PromptForTextAndBoolean
        {

            /// <summary>
            /// Works like PromptForTextAndSelection, except the second part is the check box state.
            /// </summary>
            public static string ShowDialog(string caption, string text, string boolStr)
            {
                Form prompt = new Form();
                prompt.Width = 280;
                prompt.Height = 160;
                prompt.Text = caption;

                Label textLabel = new Label() { Left = 16, Top = 20, Width = 240, Text = text };
                TextBox textBox = new TextBox() { Left = 16, Top = 40, Width = 240, TabIndex = 0, TabStop = true };

                CheckBox checkBox = new CheckBox() { Left = 16, Top = 60, Width = 240, Text = boolStr };

                Button confirmation = new Button() { Text = "Okay!", Left = 16, Width = 80, Top = 88, TabIndex = 1, TabStop = true };
                confirmation.Click += (sender, e) => { prompt.Close(); };
                prompt.Controls.Add(textLabel);
                prompt.Controls.Add(textBox);
                prompt.Controls.Add(checkBox);
                prompt.Controls.Add(confirmation);
                prompt.AcceptButton = confirmation;
                prompt.StartPosition = FormStartPosition.CenterScreen;
                prompt.ShowDialog();

                // bool.ToString gives "True" or "False", so the result looks like "abc;True". It
                // is returned however the dialog was closed.
                return string.Format("{0};{1}", textBox.Text, checkBox.Checked.ToString());
            }
        }
    }
}
