using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;

/// <summary>
/// Closes every message box the program opens, keeping its text, with the given answer if any.
/// Shared by the tests of both WinForms programs (SelsaVio.Tests, Access.Tests).
/// </summary>
sealed class MessageBoxes : IDisposable
{
    public readonly List<string> Texts = new List<string>();
    readonly Timer timer = new Timer { Interval = 50 };

    public MessageBoxes(DialogResult answer = DialogResult.None)
    {
        timer.Tick += (s, e) =>
        {
            foreach (Form box in Application.OpenForms.Cast<Form>().Where(b => b.GetType().Name == "MessageBoxForm").ToList())
            {
                Texts.Add((string)box.GetType().GetField("msgbox_text", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(box));
                if (answer != DialogResult.None)
                    box.DialogResult = answer;
                else
                    box.Close();
            }
        };
        timer.Start();
    }

    public void Dispose()
    {
        timer.Dispose();
    }
}
