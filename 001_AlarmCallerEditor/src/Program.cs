/*
 * Starts the editor: sets up Windows Forms rendering and switches the UI culture from a settings
 * file named after the executable with a .Set extension. It then creates the main form, stores it
 * in Globals, loads it and shows it modally.
 */
using System;
using System.Windows.Forms;

namespace AlarmCallerEditor {
    static class Program {
        /// <summary>
        /// The main entry point for the application.
        /// </summary>
        [STAThread]
        static void Main() {
            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);
            HiCommonLib.MLResourceUtil.MLSwitchCultureInfoBySetFile(System.IO.Path.GetFileNameWithoutExtension(Application.ExecutablePath) + ".Set");
            Globals.gfrmMain = new  frmMain();
            Globals.gfrmMain.LoadFormObj();
            Globals.gfrmMain.ShowDialog();
        }
    }
}
