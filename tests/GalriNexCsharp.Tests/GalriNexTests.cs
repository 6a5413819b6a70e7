using System;
using System.Drawing;
using System.IO;
using System.Reflection;
using System.Text;
using System.Windows.Forms;
using Microsoft.Win32;
using Xunit;

namespace GalriNexCsharp.Tests
{
    /// <summary>The program's jobs over the engine stand-in, one test each, then the rules they rest on.</summary>
    public class GalriNexTests
    {
        /// <summary>
        /// ENTITIES as DXF group-code pairs: a TEXT on layer NOTES, an INSERT of TITLE whose 66=1
        /// says attributes follow (DWGNO = A-101 and REV with an empty value, ended by SEQEND), an
        /// INSERT of DOOR with no attributes, and a TEXT on layer DIMS. The block list expects only
        /// DWGNO, and the text count is 2.
        /// </summary>
        static readonly string[] Drawing = {
            "0", "TEXT", "8", "NOTES", "10", "1", "20", "2", "1", "Pump room",
            "0", "INSERT", "8", "0", "2", "TITLE", "10", "0", "20", "0", "66", "1",
            "0", "ATTRIB", "2", "DWGNO", "1", "A-101",
            "0", "ATTRIB", "2", "REV", "1", "",
            "0", "SEQEND",
            "0", "INSERT", "8", "0", "2", "DOOR", "10", "5", "20", "5",
            "0", "TEXT", "8", "DIMS", "10", "3", "20", "4", "1", "12 ft" };

        // 1. Start
        [Fact]
        public void Start_FindsViewerFolder_OpensWindow_RestoresPlace()
        {
            using (Ground g = new Ground())
            {
                // Written before Start, so StartUp's LoadUserSettings reads these values; the
                // bounds are then applied on the form's first activation.
                Ground.SaveSettings("FormX=120\nFormY=80\nFormW=700\nFormH=500\nFormMax=0");
                Assert.True(g.Start());
                // The folder comes from the fllaunch entry Ground wrote into FLUSER.INI, which
                // points at Dir\fl15.exe, and it is kept with a trailing backslash.
                Assert.Equal(g.Dir + "\\", Program.FL_Start.GalriNexDir);
                Assert.Equal(1, FLAPI.GetFLStatus(Program.gChannel, 100));
                Assert.Equal(new Rectangle(120, 80, 700, 500), Program.MainFrm.Bounds);
                // At that width the menus stay in view, above the toolbar.
                ToolStrip menu = Program.MainFrm.MainMenuStrip, tools = Program.MainFrm.btnOpen.Owner;
                Assert.Equal(new[] { 0, menu.Height }, new[] { menu.Top, tools.Top });
                // The container that holds the menu and toolbar ends where the toolbar ends, so no
                // empty band sits below them.
                Assert.Equal(tools.Bottom, menu.Parent.Height);
            }
        }

        [Fact]
        public void Start_PrefersRegistryPathOfVersion15()
        {
            using (Ground g = new Ground())
            {
                string other = Path.Combine(g.Dir, "other");
                g.MakeViewerFolder(other);
                // CurVer matches the GalriNexVersion 15 set in StartUp, so Path here wins over the
                // FLUSER.INI entry that Ground also wrote.
                RegistryKey k = Registry.CurrentUser.CreateSubKey("SOFTWARE\\Dordevel Software\\GalriNex\\32bit");
                try
                {
                    k.SetValue("CurVer", "15");
                    k.SetValue("Path", other);
                    Assert.True(g.Start());
                    Assert.Equal(other + "\\", Program.FL_Start.GalriNexDir);
                }
                finally
                {
                    k.Close();
                    // The whole tree is removed so that later tests fall back to FLUSER.INI.
                    Registry.CurrentUser.DeleteSubKeyTree("SOFTWARE\\Dordevel Software");
                }
            }
        }

        [Fact]
        public void Start_TakesNextChannel_WhenFirstIsInUse()
        {
            using (Ground g = new Ground())
            {
                // Takes channel 1 before the program starts, so OpenGalriNexWindow has to return
                // the next one.
                FLAPI.OpenDwgWindow(0, 1, 0, 0, 10, 10);
                Assert.True(g.Start());
                Assert.Equal(2, Program.gChannel);
            }
        }

        [Fact]
        public void Start_StopsAfterOneMessage_WhenViewerNotFound()
        {
            // With no FLUSER.INI and no registry entry, the viewer cannot be found; StartUp
            // returns false after one error message and opens no channel.
            using (Ground g = new Ground(viewerInIni: false))
            {
                Assert.False(g.Start());
                Assert.Equal(new[] { "Could not find GalriNex!" }, g.Dialogs.Shown);
                Assert.Equal(0, FLAPI.GetFLStatus(1, 100));
            }
        }

        [Fact]
        public void Start_UsesDefaults_ForOffScreenOrTinySavedPlace()
        {
            using (Ground g = new Ground())
            {
                // X is far off-screen, Y is negative and W is too small, so Form1 keeps its 800 by
                // 600 default at the origin.
                Ground.SaveSettings("FormX=99999\nFormY=-5\nFormW=10\nFormH=50\nFormMax=0");
                Assert.True(g.Start());
                Assert.Equal(new Rectangle(0, 0, 800, 600), Program.MainFrm.Bounds);
            }
        }

        // 2. Open a drawing and launch the viewer with it
        [Fact]
        public void OpenDrawing_FromToolbarAndMenu_ThenLaunchViewer()
        {
            using (Ground g = new Ground())
            {
                // The second name contains a space, and the launch line must still end in the full
                // path.
                string a = g.Dxf("a.dxf", Drawing), b = g.Dxf("b plan.dxf", Drawing);
                // The two answers are used in order, one by each open dialog that follows.
                g.Dialogs.Answer(Dialogs.OpenFile(a), Dialogs.OpenFile(b));
                Assert.True(g.Start());
                Program.MainFrm.btnOpen.PerformClick();
                Assert.Equal(a, Ground.DwgName());
                Program.MainFrm.OpenToolStripMenuItem.PerformClick();
                Assert.Equal(b, Ground.DwgName());
                Program.MainFrm.LaunchGalriNexToolStripMenuItem.PerformClick();
                Assert.Equal(Path.Combine(g.Dir, "fl15.exe") + "|" + b, g.Ran());
            }
        }

        // 3. View commands
        [Fact]
        public void ViewCommands_ZoomPanPrintLayoutsConfiguration()
        {
            using (Ground g = new Ground())
            {
                Assert.True(g.Start());
                g.Open(g.Dxf("a.dxf", Drawing));
                Form1 f = Program.MainFrm;
                // With w0 = 10, zoom in gives 5 and two zoom outs give 20. Zoom extents returns to
                // the 10 shown after opening, and zoom previous goes back to the 20 view.
                double w0 = Width();
                f.btnZoomIn.PerformClick();
                Assert.Equal(w0 / 2, Width(), 6);
                f.btnZoomOut.PerformClick();
                f.btnZoomOut.PerformClick();
                Assert.Equal(w0 * 2, Width(), 6);
                f.btnZoomExt.PerformClick();
                Assert.Equal(w0, Width(), 6);
                f.btnZoomPrev.PerformClick();
                Assert.Equal(w0 * 2, Width(), 6);
                f.btnPan.PerformClick();
                Assert.Equal((int)FLAPI.fl_cmd.DISP_PAN, Ground.LastCommand());
                f.btnLayouts.PerformClick();
                Assert.Equal((int)FLAPI.fl_cmd.DISP_LAYOUTS, Ground.LastCommand());
                f.ConfigurationToolStripMenuItem.PerformClick();
                Assert.Equal((int)FLAPI.fl_cmd.OPT_CONFIGURE, Ground.LastCommand());
                f.btnPrint.PerformClick();
                // Printing is confirmed by event 20 arriving through the queue. Events only holds
                // what followed g.Open, because Open clears it.
                Assert.True(Ground.Pump(() => g.Events.Contains(20)));
                Assert.Equal(new[] { 5, 18, 20 }, g.Events);       // the changes of view drawn (5, once queued), then the print
            }
        }

        static double Width()
        {
            double x1 = 0, y1 = 0, x2 = 0, y2 = 0;
            FLAPI.GetWindowCoords(Program.gChannel, ref x1, ref y1, ref x2, ref y2);
            return x2 - x1;
        }

        // 4. Redline
        [Fact]
        public void Redline_OnOff_SelectionMode_DrawingCommands_MenusFollow()
        {
            using (Ground g = new Ground())
            {
                Assert.True(g.Start());
                g.Open(g.Dxf("a.dxf", Drawing));
                Form1 f = Program.MainFrm;
                // The button and the menu item toggle the same engine state, and
                // CheckMenusAndButtons keeps both check marks on it.
                f.btnRedOn.PerformClick();
                Assert.Equal(1, Ground.Status(FLAPI.fl_status.REDLINE_ON));
                Assert.True(f.mRedlineOn.Checked);
                f.mRedlineOn.PerformClick();
                Assert.Equal(0, Ground.Status(FLAPI.fl_status.REDLINE_ON));
                Assert.False(f.btnRedOn.Checked);
                Assert.False(f.mRedlineOn.Checked);

                // Each click flips selection mode, so the second click turns it off again.
                f.mSelectRedline.PerformClick();
                Assert.Equal(1, Ground.Status(FLAPI.fl_status.SELECTION_MODE));
                f.mSelectRedline.PerformClick();
                Assert.Equal(0, Ground.Status(FLAPI.fl_status.SELECTION_MODE));

                // drawing turns redlining on in the engine; its state event brings the button along
                f.btnLine.PerformClick();
                f.btnBox.PerformClick();
                f.btnCircle.PerformClick();
                f.btnNote.PerformClick();
                // The tags are listed in the order they were drawn.
                Assert.Equal("LINE BOX CIRCLE NOTE", RedlineTypes());
                Assert.True(Ground.Pump(() => f.btnRedOn.Checked));
                f.btnRedPreferences.PerformClick();
                Assert.Equal((int)FLAPI.fl_cmd.RED_PREFERENCES, Ground.LastCommand());
            }
        }

        static string RedlineTypes()
        {
            StringBuilder tag = new StringBuilder(256), type = new StringBuilder(256), name = new StringBuilder(256);
            string all = "";
            // FindFirst and FindNext return a positive value while a tag is found, and each found
            // type is appended after a space.
            for (int r = FLAPI.FindFirstTagTypeAndName(Program.gChannel, tag, type, name); r > 0; r = FLAPI.FindNextTagTypeAndName(Program.gChannel, tag, type, name))
                all += (all == "" ? "" : " ") + type;
            return all;
        }

        // 5. Links
        [Fact]
        public void Links_OnOff_SelectionMode_BoxSymbolAndPreviousLink()
        {
            using (Ground g = new Ground())
            {
                Assert.True(g.Start());
                string a = g.Dxf("a.dxf", Drawing), b = g.Dxf("b.dxf", Drawing);
                g.Open(a);
                // Opening b after a gives the previous-link button a drawing to go back to.
                g.Open(b);
                Form1 f = Program.MainFrm;
                f.btnLinkingOn.PerformClick();
                Assert.Equal(1, Ground.Status(FLAPI.fl_status.LINKING_ON));
                Assert.True(f.mLinkingOn.Checked);
                f.mLinkingOn.PerformClick();
                Assert.Equal(0, Ground.Status(FLAPI.fl_status.LINKING_ON));
                Assert.False(f.btnLinkingOn.Checked);

                f.mSelectLink.PerformClick();
                Assert.Equal(1, Ground.Status(FLAPI.fl_status.SELECTION_MODE));
                f.mSelectLink.PerformClick();

                f.btnLinkingBox.PerformClick();
                int box = FLAPI.GetLinkHandle(Program.gChannel);
                f.btnSymbolLink.PerformClick();
                // Each command adds a link and GetLinkHandle gives the newest, so a larger second
                // handle means the symbol link is a new one.
                Assert.True(box > 0 && FLAPI.GetLinkHandle(Program.gChannel) > box);

                f.btnPrevLink.PerformClick();
                Assert.Equal(a, Ground.DwgName());
            }
        }

        [Fact]
        public void MakeLink_ThenEditItsData()
        {
            using (Ground g = new Ground())
            {
                Assert.True(g.Start());
                g.Open(g.Dxf("a.dxf", Drawing));
                // Keeps what the edit dialog showed before the second answer overwrites it.
                string[] shown = null;
                g.Dialogs.Answer(
                    Fill("http://plant/pump", "Pump", "3", false, true, "Box"),
                    form => { MakeLinkForm m = (MakeLinkForm)form; Ground.Activate(m); shown = new[] { m.Text1.Text, m.Text2.Text, m.Text3.Text, m.Check1.Checked.ToString(), m.Check2.Checked.ToString(), m.mAddLink.Text }; Fill("http://plant/valve", "Valve", "5", true, false, null)(form); });
                Program.MainFrm.mMakeLinkAPI.PerformClick();
                int h = FLAPI.GetLinkHandle(Program.gChannel);
                // The first answer left the outline shown (Check1 false) and hid the caption
                // (Check2 true), so the last field reads 1.
                Assert.Equal("http://plant/pump|Pump|3|1", LinkData(h));

                // Edit User Defined Link: the engine reports the link picked, the program opens it in the form
                Program.MainFrm.mEditUserDefinedLink.PerformClick();
                // The click only sets find-link mode. The engine's event 57 comes through the
                // queue, and Program opens MakeLinkForm tagged EditLink, which the second answer
                // fills.
                Assert.True(Ground.Pump(() => LinkData(h) == "http://plant/valve|Valve|5|0"));
                // The edit form opens with the saved values, and its add button reads Save.
                Assert.Equal(new[] { "http://plant/pump", "Pump", "3", "False", "True", "Save" }, shown);
                // The second answer set Check1, which here gives an outline flag of 1 and a
                // caption flag of 0.
                Assert.Equal(1, FLAPI.GetLinkData(Program.gChannel, h, (int)FLAPI.FLLinkInfo.FLLinkLBboxOutLine, new StringBuilder(256)));
            }
        }

        [Fact]
        public void MakeLink_WithAColourThatIsNoNumber_KeepsTheDialogOpen()
        {
            using (Ground g = new Ground())
            {
                Assert.True(g.Start());
                g.Open(g.Dxf("a.dxf", Drawing));
                bool stillOpen = false;
                // The empty colour makes the add click leave the form open, so the next timer tick
                // hands the same form to the second answer.
                g.Dialogs.Answer(
                    Fill("http://plant/pump", "Pump", "", false, false, "Box"),
                    form => { stillOpen = form.Visible; Fill("http://plant/pump", "Pump", "3", false, false, null)(form); });
                Program.MainFrm.mMakeLinkAPI.PerformClick();
                Assert.True(stillOpen);
                Assert.Equal("http://plant/pump|Pump|3|0", LinkData(FLAPI.GetLinkHandle(Program.gChannel)));
            }
        }

        /// <summary>
        /// Builds one dialog answer. It first raises the Activated handler, which Xvfb would not
        /// raise, so the form has set itself up before its fields are typed in.
        /// </summary>
        static Action<Form> Fill(string url, string caption, string color, bool hideOutline, bool hideCaption, string type)
        {
            return form =>
            {
                MakeLinkForm m = (MakeLinkForm)form;
                Ground.Activate(m);
                m.Text1.Text = url;
                m.Text2.Text = caption;
                m.Text3.Text = color;
                m.Check1.Checked = hideOutline;
                m.Check2.Checked = hideCaption;
                // A null type keeps whatever the form put in the combo, as in edit mode.
                if (type != null) m.Combo1.Text = type;
                m.mAddLink.PerformClick();
            };
        }

        /// <summary>URL|caption|caption colour|hide caption</summary>
        static string LinkData(int h)
        {
            StringBuilder url = new StringBuilder(256), caption = new StringBuilder(256), s = new StringBuilder(256);
            FLAPI.GetLinkData(Program.gChannel, h, (int)FLAPI.FLLinkInfo.FLLinkStrURL, url);
            FLAPI.GetLinkData(Program.gChannel, h, (int)FLAPI.FLLinkInfo.FLLinkStrCaption, caption);
            // Number items come back as the return value; s only takes the unused text.
            int color = FLAPI.GetLinkData(Program.gChannel, h, (int)FLAPI.FLLinkInfo.FLLinkICC, s);
            int hide = FLAPI.GetLinkData(Program.gChannel, h, (int)FLAPI.FLLinkInfo.FLLinkLHideCaption, s);
            return url + "|" + caption + "|" + color + "|" + hide;
        }

        [Fact]
        public void MakeLinkForm_KeepsItsTypesAndChoice_WhenActivatedAgain()
        {
            using (MakeLinkForm m = new MakeLinkForm())
            {
                m.Tag = "MakeLink";
                // Calls the private handler through reflection twice. The second activation must
                // neither add the five types again nor reset the chosen one.
                MethodInfo activated = typeof(MakeLinkForm).GetMethod("MakeLinkForm_Activated", BindingFlags.NonPublic | BindingFlags.Instance);
                activated.Invoke(m, new object[] { m, EventArgs.Empty });
                m.Combo1.Text = "Cloud";
                activated.Invoke(m, new object[] { m, EventArgs.Empty });
                Assert.Equal(5, m.Combo1.Items.Count);
                Assert.Equal("Cloud", m.Combo1.Text);
            }
        }

        // 6. Block attributes and text entities
        [Fact]
        public void ListBlockAttributesAndTexts_IntoFilesOpenedInNotepad_AndAttributeEditMode()
        {
            using (Ground g = new Ground())
            {
                Assert.True(g.Start());
                string a = g.Dxf("a.dxf", Drawing);
                g.Open(a);
                Form1 f = Program.MainFrm;
                string nl = Environment.NewLine;

                f.btnListBlockAttribute.PerformClick();
                // The list is written into the program's folder, which is g.Dir because ExePath
                // points argv[0] there. The empty REV attribute and the attribute-less DOOR give
                // no attribute lines.
                Assert.Equal("The Current File Name is:  " + a + nl + nl +
                    "The First Block Name is:  TITLE" + nl + "   Attribute List:" + nl + "     DWGNO = A-101" + nl +
                    "The Next Block Name is:  DOOR" + nl + "The total number of Blocks is:  2" + nl,
                    File.ReadAllText(Path.Combine(g.Dir, "BLOCKLST.TXT")));
                // The Notepad script logs asynchronously, so the test pumps until its line
                // appears.
                Assert.True(Ground.Pump(() => g.Ran().Contains("BLOCKLST")));
                f.btnListTextEntities.PerformClick();
                Assert.Equal("Layer Name: NOTES" + nl + "Text: Pump room" + nl + nl + "Layer Name: DIMS" + nl + "Text: 12 ft" + nl + nl +
                    "The total number of Text entities is:  2",
                    File.ReadAllText(Path.Combine(g.Dir, "TEXTLST.TXT")));
                Assert.True(Ground.Pump(() => g.Ran().Contains("TEXTLST")));
                // The Notepad on PATH is the logging script in Dir, which records "its own
                // path|its arguments".
                string notepad = Path.Combine(g.Dir, "notepad.exe|");
                Assert.Equal(notepad + g.Dir + "\\BLOCKLST.TXT\n" + notepad + g.Dir + "\\TEXTLST.TXT", g.Ran());

                f.btnBlockAttribute.PerformClick();
                // Attribute-edit mode sets ExtractMode to 2 and sends FILE_MODIFY_ATTRIBS to the
                // engine.
                Assert.Equal(2, Program.ExtractMode);
                Assert.Equal((int)FLAPI.fl_cmd.FILE_MODIFY_ATTRIBS, Ground.LastCommand());
            }
        }

        [Fact]
        public void ListTexts_OfDrawingWithout_SaysSoAndWritesNoFile()
        {
            using (Ground g = new Ground())
            {
                Assert.True(g.Start());
                // A drawing whose only entity is one LINE.
                g.Open(g.Dxf("a.dxf", "0", "LINE", "10", "0", "20", "0", "11", "1", "21", "1"));
                Program.MainFrm.btnListTextEntities.PerformClick();
                Assert.Equal(new[] { "There are no text entities in this file" }, g.Dialogs.Shown);
                Assert.False(File.Exists(Path.Combine(g.Dir, "TEXTLST.TXT")));
            }
        }

        // 7. Engine events
        [Fact]
        public void EngineEvents_ReachGalriNexEvent_ThroughQueueAndTimer()
        {
            using (Ground g = new Ground())
            {
                Assert.True(g.Start());
                string a = g.Dxf("a.dxf", Drawing);
                FLAPI.DrawDwgFile(Program.gChannel, a);
                FLAPI.DrawDwgFile(Program.gChannel, a);
                // Nothing arrives during the calls themselves; events reach the handler only once
                // the message loop runs the timer.
                Assert.Empty(g.Events);
                Assert.True(Ground.Pump(() => g.Events.Contains(30)));
                // A condition that never holds just runs the message loop for 200 ms, giving any
                // late duplicate events time to show up.
                Ground.Pump(() => false, 200);
                // 5 and 30 already waiting are not queued again
                Assert.Equal(new[] { 5, 30 }, g.Events);
            }
        }

        // 8. Closing
        [Fact]
        public void Closing_SavesPlace_ClosesWindow_NextStartRestoresIt()
        {
            using (Ground g = new Ground())
            {
                Assert.True(g.Start());
                // Saved before Close, because Program.MainFrm's channel is closed with the form.
                int channel = Program.gChannel;
                Program.MainFrm.Bounds = new Rectangle(150, 90, 640, 480);
                Program.MainFrm.Close();
                // The exact text the form writes on closing: a [Settings] section followed by the
                // five keys that LoadUserSettings reads.
                Assert.Equal("[Settings]\nFormX=150\nFormY=90\nFormW=640\nFormH=480\nFormMax=0\n", File.ReadAllText(Ground.SettingsIni));
                Assert.Equal(0, FLAPI.GetFLStatus(channel, 100));

                // The same Ground is reused, so StartUp reads the file it just wrote.
                Assert.True(g.Start());
                Assert.Equal(new Rectangle(150, 90, 640, 480), Program.MainFrm.Bounds);
            }
        }
    }
}
