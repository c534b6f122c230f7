namespace AlarmCallerEditor {
    /// <summary>
    /// The program's main window, set by Program.Main; dialogs reach its SIM card through it.
    /// </summary>
    static class Globals {
        public static frmMain gfrmMain;
    }
}
