/*
 * Runs the program from a notification-area icon whose context menu opens the main window or
 * exits. One MainForm is created with the context and reused: double-clicking the icon or choosing
 * the first menu item focuses it if visible, otherwise shows it modally. Exit hides the icon
 * before ending the application.
 */
using System;
using System.Windows.Forms;

namespace SelsaVio
{
    public class TaskTrayApplicationContext : ApplicationContext
    {
        private NotifyIcon notifyIcon = new NotifyIcon();

        private MainForm configWindow = new MainForm();

        public TaskTrayApplicationContext()
        {
            MenuItem config = new MenuItem("MainForm الشاشة الرئيسية", new EventHandler(ShowConfig));
            MenuItem exit = new MenuItem("Exit خروج", new EventHandler(Exit));

            notifyIcon.Icon = Properties.Resources.ZKLogoIco;
            notifyIcon.DoubleClick += new EventHandler(ShowMessage);
            notifyIcon.ContextMenu = new ContextMenu(new MenuItem[] { config, exit });
            notifyIcon.Visible = true;
        }

        void ShowMessage(object sender, EventArgs e)
        {
            // ShowDialog blocks until the window closes and leaves the form undisposed, so the
            // same instance can be shown again.
            if (configWindow.Visible)
                configWindow.Focus();
            else
                configWindow.ShowDialog();
        }

        private void ShowConfig(object sender, EventArgs e)
        {
            if (configWindow.Visible)
                configWindow.Focus();
            else
                configWindow.ShowDialog();
        }

        private void Exit(object sender, EventArgs e)
        {
            // Hiding the icon first keeps it from remaining in the notification area after exit.
            notifyIcon.Visible = false;

            Application.Exit();
        }
    }
}
