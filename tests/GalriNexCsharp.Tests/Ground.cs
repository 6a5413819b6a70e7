using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Text;
using System.Threading;
using System.Windows.Forms;

namespace GalriNexCsharp.Tests
{
    /// <summary>
    /// A viewer folder the program finds as StartGalriNex looks for it (FLUSER.INI's fllaunch, under the
    /// tests' own HOME from test.runsettings), holding the engine stand-in and two programs that log
    /// their start into ran.log: fl15.exe (the viewer) and notepad.exe (first on PATH). It is also the
    /// program's own folder: Application.ExecutablePath under Mono is argv[0], pointed here.
    /// </summary>
    sealed class Ground : IDisposable
    {
        public readonly string Dir = Path.Combine(Path.GetTempPath(), "GalriNexTest" + Guid.NewGuid().ToString("N"));
        public readonly List<int> Events = new List<int>();
        public readonly Dialogs Dialogs = new Dialogs();
        static readonly string AppData = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData);
        public static readonly string FLUserIni = Path.Combine(AppData, "Dordevel Software", "GalriNex V15", "FLUSER.INI");
        public static readonly string SettingsIni = Path.Combine(AppData, "Dordevel Software", "GalriNexCsharp", "GalriNexCsharp.ini");
        readonly string[] OldArgs = Environment.GetCommandLineArgs();
        readonly string OldPath = Environment.GetEnvironmentVariable("PATH");

        public Ground(bool viewerInIni = true)
        {
            MakeViewerFolder(Dir);
            AddProgram("notepad.exe");
            Environment.SetEnvironmentVariable("PATH", Dir + ":" + OldPath);
            ExePath.Set(Path.Combine(Dir, "GalriNexCsharp.exe"));
            if (viewerInIni)
            {
                Directory.CreateDirectory(Path.GetDirectoryName(FLUserIni));
                File.WriteAllText(FLUserIni, "[GALRINEX15]\nfllaunch=" + Path.Combine(Dir, "fl15.exe") + "\n");
            }
        }

        public void MakeViewerFolder(string dir)
        {
            Directory.CreateDirectory(dir);
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "fleng32.dll"), Path.Combine(dir, "fleng32.dll"));
            AddProgram("fl15.exe");
        }

        /// <summary>Places a program that logs "path it was started by|arguments" into ran.log.</summary>
        void AddProgram(string name)
        {
            string p = Path.Combine(Dir, name);
            File.WriteAllText(p, "#!/bin/sh\nprintf '%s\\n' \"$0|$*\" >> '" + Path.Combine(Dir, "ran.log") + "'\n");
            Process.Start("chmod", "+x '" + p + "'").WaitForExit();
        }

        public string Ran()
        {
            string p = Path.Combine(Dir, "ran.log");
            Pump(() => File.Exists(p));
            return File.Exists(p) ? File.ReadAllText(p).TrimEnd('\n') : "";
        }

        /// <summary>The saved window place, as Form1 writes it on closing.</summary>
        public static void SaveSettings(string lines)
        {
            Directory.CreateDirectory(Path.GetDirectoryName(SettingsIni));
            File.WriteAllText(SettingsIni, "[Settings]\n" + lines + "\n");
        }

        /// <summary>A DXF of these ENTITIES group-code pairs ("0", "TEXT", "8", "NOTES", ...).</summary>
        public string Dxf(string name, params string[] entities)
        {
            string p = Path.Combine(Dir, name);
            File.WriteAllText(p, "0\nSECTION\n2\nENTITIES\n" + string.Join("\n", entities) + "\n0\nENDSEC\n0\nEOF\n");
            return p;
        }

        /// <summary>Starts as Main does, then shows the form (its first activation restores its place).</summary>
        public bool Start()
        {
            Events.Clear();
            if (!Program.StartUp()) return false;
            Program.FL_Start.GalriNexEvent += (m, e) => Events.Add(e.EventNumber);
            Program.MainFrm.Show();
            Activate(Program.MainFrm);
            return true;
        }

        /// <summary>
        /// Activates a shown form as a window manager does; Xvfb has none, so Mono raises no Activated.
        /// </summary>
        public static void Activate(Form f)
        {
            typeof(Form).GetMethod("OnActivated", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(f, new object[] { EventArgs.Empty });
        }

        /// <summary>Draws a drawing as the open dialog's OK does, and waits for its load-complete event.</summary>
        public void Open(string file)
        {
            FLAPI.DrawDwgFile(Program.gChannel, file);
            Pump(() => Events.Contains(30));
            Events.Clear();
        }

        public static int Status(FLAPI.fl_status s) { return FLAPI.GetFLStatusWithHelp(Program.gChannel, s); }

        /// <summary>The last command the engine stand-in received (its status 0).</summary>
        public static int LastCommand() { return FLAPI.GetFLStatus(Program.gChannel, 0); }

        public static string DwgName()
        {
            StringBuilder sb = new StringBuilder(1024);
            FLAPI.GetDwgName(Program.gChannel, sb);
            return sb.ToString();
        }

        public static bool Pump(Func<bool> until, int ms = 3000)
        {
            Stopwatch sw = Stopwatch.StartNew();
            while (!until())
            {
                if (sw.ElapsedMilliseconds > ms) return false;
                Application.DoEvents();
                Thread.Sleep(10);
            }
            return true;
        }

        public void Dispose()
        {
            if (Program.MainFrm != null && !Program.MainFrm.IsDisposed) Program.MainFrm.Close();
            Program.MainFrm = null;
            FLAPI.FLFreeResources();
            Environment.SetEnvironmentVariable("PATH", OldPath);
            ExePath.Restore(OldArgs);
            if (File.Exists(FLUserIni)) File.Delete(FLUserIni);
            if (File.Exists(SettingsIni)) File.Delete(SettingsIni);
            Directory.Delete(Dir, true);
            Dialogs.Dispose();
        }
    }

    /// <summary>Points argv[0] (Application.ExecutablePath under Mono) at another program and back.</summary>
    static class ExePath
    {
        [DllImport("__Internal")]
        static extern int mono_runtime_set_main_args(int argc, string[] argv);

        public static void Set(string exe) { mono_runtime_set_main_args(1, new[] { exe }); }
        public static void Restore(string[] args) { mono_runtime_set_main_args(args.Length, args); }
    }

    /// <summary>
    /// Answers the modal dialogs as they open, in order, from a WinForms timer on the test's thread:
    /// each answer acts on the open dialog. Message boxes are answered OK and their texts kept in Shown;
    /// another dialog with no answer left is cancelled.
    /// </summary>
    sealed class Dialogs : IDisposable
    {
        const BindingFlags Any = BindingFlags.NonPublic | BindingFlags.Public | BindingFlags.Instance;
        readonly Queue<Action<Form>> Answers = new Queue<Action<Form>>();
        readonly System.Windows.Forms.Timer Tick = new System.Windows.Forms.Timer { Interval = 50 };
        public readonly List<string> Shown = new List<string>();

        public Dialogs()
        {
            Tick.Tick += OnTick;
            Tick.Start();
        }

        public void Answer(params Action<Form>[] answers)
        {
            foreach (Action<Form> a in answers) Answers.Enqueue(a);
        }

        void OnTick(object sender, EventArgs e)
        {
            foreach (Form f in Application.OpenForms)
            {
                if (!f.Visible || !f.Modal) continue;
                if (f.GetType().Name == "MessageBoxForm")
                {
                    Shown.Add((string)f.GetType().GetField("msgbox_text", Any).GetValue(f));
                    f.DialogResult = DialogResult.OK;
                }
                else if (Answers.Count > 0) Answers.Dequeue()(f);
                else f.DialogResult = DialogResult.Cancel;
                return;
            }
        }

        /// <summary>Types a file name into the open-file dialog and presses its Open button.</summary>
        public static Action<Form> OpenFile(string path)
        {
            return f =>
            {
                object dlg = f.GetType().GetField("owner", Any).GetValue(f);
                ((ComboBox)typeof(FileDialog).GetField("fileNameComboBox", Any).GetValue(dlg)).Text = path;
                ((Button)typeof(FileDialog).GetField("openSaveButton", Any).GetValue(dlg)).PerformClick();
            };
        }

        public void Dispose() { Tick.Dispose(); }
    }
}
