/*
 * Start of the example and what its forms share: the channel of the drawing window, the saved
 * window bounds (uVars), the paths (gVars), the engine loader (FL_Start) and the main form.
 * Main restores the bounds Form1 saved on closing, finds and loads the engine through
 * StartGalriNex, opens the drawing window in pnlGalriNex and runs the form.
 */
using System;
using System.IO;
using System.Text;
using System.Windows.Forms;

namespace GalriNexCsharp
{
    static class Program
    {
        public struct UserVars
        {
            public int FormX, FormY, FormW, FormH;
            public bool FormMaximized;
        }

        public struct GlobalVars
        {
            public string DrawingPath, UserSettingsFolder, UserINI, IxriVio;
        }

        public static int gChannel;
        public static UserVars uVars;
        public static GlobalVars gVars;
        public static StartGalriNex FL_Start;
        public static Form1 MainFrm;
        public static bool FirstTimeForOpenDialog = true;
        public static int ExtractMode;
        public static string nl = Environment.NewLine;

        [STAThread]
        static void Main()
        {
            Application.EnableVisualStyles();
            if (StartUp())
            {
                Application.Run(MainFrm);
            }
        }

        /// <summary>
        /// Everything Main does before running the form; false when no drawing window could be
        /// opened (the reason has been shown through SendError).
        /// </summary>
        internal static bool StartUp()
        {
            gVars.UserSettingsFolder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Dordevel Software", "GalriNexCsharp") + Path.DirectorySeparatorChar;
            gVars.UserINI = "GalriNexCsharp.ini";
            gVars.DrawingPath = Environment.GetFolderPath(Environment.SpecialFolder.Personal);
            FirstTimeForOpenDialog = true;
            LoadUserSettings();

            MainFrm = new Form1();
            FL_Start = new StartGalriNex();
            FL_Start.GalriNexVersion = 15;
            FL_Start.GalriNexEvent += new StartGalriNex.GalriNexEventHandler(FL_Start_GalriNexEvent);
            FL_Start.SendError += new StartGalriNex.GalriNexError(FL_Start_SendError);

            gChannel = FL_Start.OpenGalriNexWindow(MainFrm.pnlGalriNex, 0, 0, MainFrm.pnlGalriNex.Width, MainFrm.pnlGalriNex.Height);
            if (gChannel <= 0)
            {
                return false;
            }
            gVars.IxriVio = FL_Start.IxriVio;
            CheckMenusAndButtons();
            return true;
        }

        /// <summary>
        /// Reads the bounds Form1's SaveUserSettings wrote ([Settings] FormX, FormY, FormW, FormH,
        /// FormMax); a missing file or key reads 0, which Form1_Activated turns into its defaults.
        /// </summary>
        static void LoadUserSettings()
        {
            string INIFile = gVars.UserSettingsFolder + gVars.UserINI;
            uVars.FormX = ReadSetting("FormX", INIFile);
            uVars.FormY = ReadSetting("FormY", INIFile);
            uVars.FormW = ReadSetting("FormW", INIFile);
            uVars.FormH = ReadSetting("FormH", INIFile);
            uVars.FormMaximized = (ReadSetting("FormMax", INIFile) == 1);
        }

        static int ReadSetting(string Key, string INIFile)
        {
            StringBuilder AnswerStr = new StringBuilder(256);
            W32.GetPrivateProfileString("Settings", Key, "0", AnswerStr, 256, INIFile);
            int Value;
            int.TryParse(AnswerStr.ToString(), out Value);
            return Value;
        }

        /// <summary>
        /// The redline and linking buttons and menu items show the engine's current state.
        /// </summary>
        public static void CheckMenusAndButtons()
        {
            bool RedlineOn = (FLAPI.GetFLStatusWithHelp(gChannel, FLAPI.fl_status.REDLINE_ON) == 1);
            bool LinkingOn = (FLAPI.GetFLStatusWithHelp(gChannel, FLAPI.fl_status.LINKING_ON) == 1);

            MainFrm.btnRedOn.Checked = RedlineOn;
            MainFrm.mRedlineOn.Checked = RedlineOn;
            MainFrm.btnLinkingOn.Checked = LinkingOn;
            MainFrm.mLinkingOn.Checked = LinkingOn;
        }

        /// <summary>
        /// Engine events, one at a time from StartGalriNex's queue: a change of the linking (21) or
        /// redline (22) state, or a newly loaded file (30), resyncs the menus and buttons; the link
        /// picked in find-link mode (57, Edit User Defined Link) is edited in MakeLinkForm.
        /// </summary>
        static void FL_Start_GalriNexEvent(StartGalriNex m, StartGalriNex.GalriNexEventArgs e)
        {
            switch (e.EventNumber)
            {
                case 21:
                case 22:
                case 30:
                    CheckMenusAndButtons();
                    break;
                case 57:
                    new MakeLinkForm { Tag = "EditLink" }.ShowDialog();
                    break;
            }
        }

        static void FL_Start_SendError(StartGalriNex m, StartGalriNex.GalriNexErrorArgs e)
        {
            MsgboxA(e.ErrorMessage);
        }

        public static void HandleError(bool ShowMessage, Exception ex, string ExtraInfo, string RoutineName)
        {
            string Msg = "Error in " + RoutineName + ": " + ex.Message;
            if (ExtraInfo != "")
            {
                Msg = Msg + nl + ExtraInfo;
            }
            System.Diagnostics.Debug.WriteLine(Msg);
            if (ShowMessage)
            {
                MsgboxA(Msg);
            }
        }

        public static void MsgboxA(string Message)
        {
            MessageBox.Show(Message, "GalriNex C# Example");
        }
    }
}
