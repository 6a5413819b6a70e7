/* Stands in for Windows Notepad (notepad.exe): shows the text file named on its command line, read-only. */
using System;
using System.IO;
using System.Windows.Forms;

namespace Notepad
{
    static class NotepadForm
    {
        [STAThread]
        static void Main(string[] args)
        {
            Form f = new Form();
            TextBox t = new TextBox();
            t.Multiline = true;
            // Read-only, unlike Notepad, whose text can be edited.
            t.ReadOnly = true;
            t.ScrollBars = ScrollBars.Both;
            t.WordWrap = false;
            t.Dock = DockStyle.Fill;
            f.Controls.Add(t);
            f.Width = 640;
            f.Height = 480;
            f.Text = "Untitled - Notepad";
            if (args.Length > 0)
            {
                string file = string.Join(" ", args);
                f.Text = Path.GetFileName(file.Replace('\\', Path.DirectorySeparatorChar)) + " - Notepad";
                // Unlike Notepad, it makes no offer to create a missing file.
                if (File.Exists(file))
                    t.Text = File.ReadAllText(file);
                else
                    MessageBox.Show("Cannot find the " + file + " file.", "Notepad");
            }
            f.Shown += delegate { t.Select(0, 0); };
            Application.Run(f);
        }
    }
}
