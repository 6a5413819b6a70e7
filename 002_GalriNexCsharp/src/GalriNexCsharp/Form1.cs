/*
 * Main window that routes Windows Forms toolbar, menu and button events to the embedded viewing
 * engine through FLAPI calls, all keyed by Program.gChannel. On first activation it restores the
 * saved bounds from Program.uVars, clamped to the combined screen working area. On closing it
 * writes those bounds to a settings file, closes the drawing window and unloads the engine
 * library, in that order. Toggle handlers choose on or off from the control's checked state or
 * from the engine's status, then call Program.CheckMenusAndButtons to resync the UI. The two list
 * handlers step through engine-side first/next cursors to build a report, write it beside the
 * executable and open it in Notepad.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Drawing;
using System.Text;
using System.IO;


namespace GalriNexCsharp
{
    public partial class Form1 : Form
    {
        #region Private data

        /// <summary>
        /// Activated fires every time the form regains focus, so this flag limits the bounds
        /// restore to the first activation.
        /// </summary>
        bool FirstActivate = true;

        #endregion

        #region Constructors

        public Form1()
        {
            // Builds the controls and hooks Activated, FormClosing and the pnlGalriNex Resize
            // handler, so all the event methods below depend on this call.
            InitializeComponent();
        }

        #endregion


        #region Form events

        private void Form1_Load(System.Object sender, EventArgs e)
        {
           
        }
        private void Form1_Activated(System.Object sender, System.EventArgs e)
        {
            if (FirstActivate)
            {
                // Cleared before restoring, so later activations, such as returning from a dialog,
                // never move a window the user has since repositioned.
                FirstActivate = false;
                //restore the saved form position and size

                Rectangle VirtualScreen = new Rectangle(0,0,0,0);

                // The union starts from an empty rectangle at 0,0, so the origin is always inside
                // it. Example: two 1920x1040 working areas at X=0 and X=1920 give 3840x1040. Only
                // the width and height are used below, not the union's origin.
                foreach (Screen screen in Screen.AllScreens){
                    VirtualScreen= Rectangle.Union(VirtualScreen, new Rectangle(screen.WorkingArea.X, screen.WorkingArea.Y,
                                                                                screen.WorkingArea.Width, screen.WorkingArea.Height));
                }
                 int virtualWidth = VirtualScreen.Width;
                 int virtualHeight  = VirtualScreen.Height; 

                // When the maximized flag is set, the saved X, Y, W and H are not applied at all.
                if (Program.uVars.FormMaximized)
                {
                    this.WindowState = FormWindowState.Maximized;

                }
                else
                {
                    // The left edge must be non-negative and more than 100 pixels short of the
                    // virtual width. With virtualWidth 3840, FormX 1200 is kept, while 3800 or -5
                    // fall back to 0.
                    if ((Program.uVars.FormX >= 0) && (Program.uVars.FormX < (virtualWidth - 100))){
                    this.Left = Program.uVars.FormX;
                    }else{
                    this.Left = 0;
                    }
                    // The top edge uses the same rule against the virtual height. A form closed
                    // while minimized reports large negative coordinates, and this check turns
                    // them into 0.
                    if ((Program.uVars.FormY >= 0) && (Program.uVars.FormY < (virtualHeight - 100)))
                    {
                        this.Top = Program.uVars.FormY;
                    }
                    else
                    {
                        this.Top = 0;
                    }
                    // A saved width or height of 50 or less falls back to 800x600. There is no
                    // upper bound, so an oversized saved size is applied as it is.
                    if (Program.uVars.FormW > 50)
                    {
                        this.Width = Program.uVars.FormW;
                    }
                    else
                    {
                        this.Width = 800;
                    }

                    if (Program.uVars.FormH > 50)
                    {
                        this.Height = Program.uVars.FormH;
                    }
                    else
                    {
                        this.Height = 600;
                    }
                }

            }


        }

        /// <summary>
        /// Settings are saved first, while the form still reports its final bounds. The engine
        /// teardown follows, and each engine step has its own empty catch so a failure closing the
        /// drawing cannot stop the library unload or the form from closing.
        /// </summary>
        private void Form1_FormClosing(System.Object sender, FormClosingEventArgs e)
        {


            SaveUserSettings();

            try
            {
                //close the current file
                FLAPI.CloseDwgWindow(Program.gChannel);
            }   
                catch
            {
            }


            try
            {
                //Unload the GalriNex library - if loaded
                if (Program.FL_Start.FLEngineHndl != IntPtr.Zero)
                {
                    // Resources are released while the library is still loaded, because its
                    // exports cannot be called after FreeLibrary. Both steps run only when the
                    // stored handle is set.
                    FLAPI.FLFreeResources();
                    W32.FreeLibrary(Program.FL_Start.FLEngineHndl);
                }                
            }
            catch
            {

            }

        
        }
        /// <summary>
        /// Keeps the engine's drawing window matching the panel, anchored at the panel's 0,0.
        /// Nothing happens while Program.gChannel is not positive.
        /// </summary>
        private void pnlGalriNex_Resize(System.Object sender, System.EventArgs e)
        {
            if (Program.gChannel > 0)
            {
                Panel p = (Panel)sender;
                FLAPI.DwgWindowSize(Program.gChannel, 0, 0, p.Width, p.Height);
            }

        }


        #endregion

        #region File menu

        private void btnOpen_Click(System.Object sender, System.EventArgs e)
        {

            OpenFileDialog();
        }

        /// <summary>
        /// Inside this method, new OpenFileDialog() still names the Windows Forms type, not this
        /// method. Cancel does nothing, and OK passes the chosen path to DrawDwgFile on the current
        /// channel.
        /// </summary>
        private void OpenFileDialog()
        {

            OpenFileDialog dlg = new OpenFileDialog();
            // Program.gVars.DrawingPath is used only on the first open. The flag is then cleared,
            // so later dialogs leave InitialDirectory unset.
            if (Program.FirstTimeForOpenDialog)
            {
                dlg.InitialDirectory = Program.gVars.DrawingPath;
                Program.FirstTimeForOpenDialog = false;
            }
            // Two filter entries; the first, drawing files only, is selected when the dialog
            // opens.
            dlg.Filter = "AutoCAD Drawings (.DWG)|*.dwg|All Files (*.*)|*.*";
            DialogResult result = dlg.ShowDialog();

            if (result == DialogResult.OK)
            {
                FLAPI.DrawDwgFile(Program.gChannel, dlg.FileName);
            }

        }


        /// <summary>
        /// Save User Settings
        /// </summary>
        private void SaveUserSettings()
        {

            FileStream fs = null;
            StreamWriter sw = null;
            try
            {

                // Creating the folder first means the very first save does not fail for a missing
                // directory.
                if (System.IO.Directory.Exists(Program.gVars.UserSettingsFolder) == false)
                {
                    System.IO.Directory.CreateDirectory(Program.gVars.UserSettingsFolder);
                }


                // The path is plain concatenation, so UserSettingsFolder must end with a
                // separator. OpenOrCreate followed by SetLength(0) truncates an existing file, so
                // a shorter write leaves no old bytes behind.
                fs = new FileStream(Program.gVars.UserSettingsFolder + Program.gVars.UserINI, System.IO.FileMode.OpenOrCreate);
                fs.SetLength(0);
                sw = new StreamWriter(fs);

                sw.WriteLine("[Settings]");
                // The keys FormX, FormY, FormW, FormH and FormMax mirror the uVars fields read in
                // Form1_Activated. When the form is maximized, these properties hold the maximized
                // bounds, and FormMax=1 makes the restore skip them.
                sw.WriteLine("FormX=" + Program.MainFrm.Left.ToString());
                sw.WriteLine("FormY=" + Program.MainFrm.Top.ToString());
                sw.WriteLine("FormW=" + Program.MainFrm.Width.ToString());
                sw.WriteLine("FormH=" + Program.MainFrm.Height.ToString());
                if (Program.MainFrm.WindowState == FormWindowState.Maximized)
                {
                    sw.WriteLine("FormMax=1");
                }
                else
                {
                    sw.WriteLine("FormMax=0");
                }

            }
            catch (Exception ex)
            {
                // Write failures are reported through Program.HandleError rather than rethrown, so
                // closing continues.
                Program.HandleError(true, ex, "", "SaveUserSettings");
            }
            finally
            {
                // Closing the writer flushes its buffered text and also closes the stream beneath
                // it, so the second Close only repeats that.
                if ((sw!= null))
                {
                    sw.Close();
                }

                if ((fs!= null))
                {
                    fs.Close();
                }
            }
        }



        /// <summary>
        /// The toolbar button delegates to LaunchGalriNex below.
        /// </summary>
        private void btnLaunchGalriNex_Click(System.Object sender, System.EventArgs e)
        {

            LaunchGalriNex();

        }

        #endregion


        #region Print - layouts


        /// <summary>
        /// Print and Layouts each forward a single command code on the current channel, and the
        /// return value is not checked.
        /// </summary>
        private void btnPrint_Click(System.Object sender, System.EventArgs e)
        {
            FLAPI.SendFLCommandWithHelp(Program.gChannel, FLAPI.fl_cmd.FILE_PRINT);
        }

        private void btnLayouts_Click(System.Object sender, System.EventArgs e)
        {
            // Display the Layouts List and Layout selection dialog box.
            FLAPI.SendFLCommandWithHelp(Program.gChannel, FLAPI.fl_cmd.DISP_LAYOUTS);

        }
        #endregion

        #region Redlining
        /// <summary>
        /// The button has CheckOnClick set, so Checked has already flipped when Click runs: checked
        /// sends the on command, unchecked the off command. The cast assumes the sender is a
        /// ToolStripButton, which holds because only btnRedOn is wired here.
        /// </summary>
        private void btnRedOn_Click(System.Object sender, System.EventArgs e)
        {

            ToolStripButton b = (ToolStripButton)sender;

            if (b.Checked)
            {
                FLAPI.SendFLCommandWithHelp(Program.gChannel, FLAPI.fl_cmd.RED_REDLINE_ON);
            }
            else
            {
                FLAPI.SendFLCommandWithHelp(Program.gChannel, FLAPI.fl_cmd.RED_REDLINE_OFF);
            }

            // Resyncs the related menu items and buttons after the engine state changes.
            Program.CheckMenusAndButtons();

        }



        #endregion Redlining

        #region Linking
        /// <summary>
        /// Same pattern as the redline button: the already-flipped Checked value picks LINKING_ON
        /// or LINKING_OFF, and the UI is resynced afterwards.
        /// </summary>
        private void btnLinkingOn_Click(System.Object sender, System.EventArgs e)
        {

            ToolStripButton b = (ToolStripButton)sender;

            if (b.Checked)
            {
                FLAPI.SendFLCommandWithHelp(Program.gChannel, FLAPI.fl_cmd.LINK_LINKING_ON);
            }
            else
            {
                FLAPI.SendFLCommandWithHelp(Program.gChannel, FLAPI.fl_cmd.LINK_LINKING_OFF);
            }

            Program.CheckMenusAndButtons();
        }

        #endregion Linking

        #region Navigation

        /// <summary>
        /// Navigation handlers each send one display or link command to whatever drawing the
        /// channel currently shows, and ignore the result.
        /// </summary>
        private void btnZoomIn_Click(System.Object sender, System.EventArgs e)
        {

            FLAPI.SendFLCommandWithHelp(Program.gChannel, FLAPI.fl_cmd.DISP_ZOOM_IN);

        }

        private void btnZoomOut_Click(System.Object sender, System.EventArgs e)
        {

            FLAPI.SendFLCommandWithHelp(Program.gChannel, FLAPI.fl_cmd.DISP_ZOOM_OUT);

        }

        private void btnZoomExt_Click(System.Object sender, System.EventArgs e)
        {
            FLAPI.SendFLCommandWithHelp(Program.gChannel, FLAPI.fl_cmd.DISP_ZOOM_EXTENTS);

        }

        private void btnZoomPrev_Click(System.Object sender, System.EventArgs e)
        {
            FLAPI.SendFLCommandWithHelp(Program.gChannel, FLAPI.fl_cmd.DISP_ZOOM_PREVIOUS);

        }

        private void btnPan_Click(System.Object sender, System.EventArgs e)
        {
            FLAPI.SendFLCommandWithHelp(Program.gChannel, FLAPI.fl_cmd.DISP_PAN);

        }

        private void btnPrevLink_Click(System.Object sender, System.EventArgs e)
        {

            FLAPI.SendFLCommandWithHelp(Program.gChannel, FLAPI.fl_cmd.LINK_GOTO_PREVIOUS_LINK);


        }
        #endregion Navigation

        #region Top Menus

        /// <summary>
        /// The menu item shares the toolbar's dialog path, including the first-time initial
        /// directory.
        /// </summary>
        private void OpenToolStripMenuItem_Click(System.Object sender, System.EventArgs e)
        {
            OpenFileDialog();
        }

        /// <summary>
        /// Reads the current drawing name into a buffer of capacity 256, then starts the executable
        /// at Program.gVars.IxriVio with that name. If the buffer comes back empty, the
        /// argument is just a pair of quotes.
        /// </summary>
        private void LaunchGalriNex()
        { 
            //method to start GalriNex with the current drawing

            string Dname;
            StringBuilder buf = new StringBuilder(256);

            FLAPI.GetDwgName(Program.gChannel, buf);

            Dname = buf.ToString();  //gets the current drawing name
            // The quotes make a path containing spaces arrive as a single command-line argument.
            Dname = '"' + Dname + '"'; //add quotation marks ( only needed for long names )
            System.Diagnostics.Process.Start(Program.gVars.IxriVio, Dname); //start GalriNex

        }


        private void ExitToolStripMenuItem_Click(System.Object sender, System.EventArgs e)
        {
            // Close raises FormClosing, so saving settings and unloading the engine happen there
            // rather than here.
            this.Close();
        }



        private void ConfigurationToolStripMenuItem_Click(System.Object sender, System.EventArgs e)
        {
            FLAPI.SendFLCommandWithHelp(Program.gChannel, FLAPI.fl_cmd.OPT_CONFIGURE);
        }

        /// <summary>
        /// These menu items have no CheckOnClick, so the current state is read from the engine.
        /// Only a status of exactly 1 counts as on and sends the off command; any other value turns
        /// linking on.
        /// </summary>
        private void mLinkingOn_Click(System.Object sender, System.EventArgs e)
        {
            int LinkingOn = FLAPI.GetFLStatusWithHelp(Program.gChannel, FLAPI.fl_status.LINKING_ON);

            if (LinkingOn == 1)
            {
                FLAPI.SendFLCommandWithHelp(Program.gChannel, FLAPI.fl_cmd.LINK_LINKING_OFF);
            }
            else
            {
                FLAPI.SendFLCommandWithHelp(Program.gChannel, FLAPI.fl_cmd.LINK_LINKING_ON);
            }

            Program.CheckMenusAndButtons();
        }



        private void mRedlineOn_Click(System.Object sender, System.EventArgs e)
        {

            // Same status-driven toggle as linking: status 1 turns redlining off, anything else
            // turns it on, then the UI is resynced.
            int RedLineOn = FLAPI.GetFLStatusWithHelp(Program.gChannel, FLAPI.fl_status.REDLINE_ON);

            if (RedLineOn == 1)
            {
                FLAPI.SendFLCommandWithHelp(Program.gChannel, FLAPI.fl_cmd.RED_REDLINE_OFF);
            }
            else
            {
                FLAPI.SendFLCommandWithHelp(Program.gChannel, FLAPI.fl_cmd.RED_REDLINE_ON);
            }
            Program.CheckMenusAndButtons();


        }

        /// <summary>
        /// Select Link has CheckOnClick set, so the flipped Checked value chooses between selection
        /// mode on and off.
        /// </summary>
        private void mSelectLink_Click(System.Object sender, System.EventArgs e)
        {

            ToolStripMenuItem b = (ToolStripMenuItem)sender;

            if (b.Checked)
            {
                FLAPI.SendFLCommandWithHelp(Program.gChannel, FLAPI.fl_cmd.LINK_SELECTION_MODE_ON);
            }
            else
            {
                FLAPI.SendFLCommandWithHelp(Program.gChannel, FLAPI.fl_cmd.LINK_SELECTION_MODE_OFF);
            }

            Program.CheckMenusAndButtons();


        }

        private void mLinkingBox_Click(System.Object sender, System.EventArgs e)
        {

            FLAPI.SendFLCommandWithHelp(Program.gChannel, FLAPI.fl_cmd.LINK_DRAW_BOX);



        }

        private void mSymbolLink_Click(System.Object sender, System.EventArgs e)
        {

            FLAPI.SendFLCommandWithHelp(Program.gChannel, FLAPI.fl_cmd.LINK_INSERT_SYMBOL);

        }

        /// <summary>
        /// Shows MakeLinkForm modally with its Tag set to "MakeLink"; this handler blocks until
        /// that dialog closes.
        /// </summary>
        private void mMakeLinkAPI_Click(System.Object sender, System.EventArgs e)
        {

            MakeLinkForm MLForm = new MakeLinkForm();
            MLForm.Tag = "MakeLink";
            MLForm.ShowDialog();



        }

        private void mEditUserDefinedLink_Click(System.Object sender, System.EventArgs e)
        {


            int Result = FLAPI.SetFindLinkHandleMode(Program.gChannel);


        }

        private void mSelectRedline_Click(System.Object sender, System.EventArgs e)
        {

            // Same CheckOnClick pattern as Select Link, applied to the redline selection mode.
            ToolStripMenuItem b = (ToolStripMenuItem)sender;

            if (b.Checked)
            {
                FLAPI.SendFLCommandWithHelp(Program.gChannel, FLAPI.fl_cmd.RED_SELECTION_MODE_ON);
            }
            else
            {
                FLAPI.SendFLCommandWithHelp(Program.gChannel, FLAPI.fl_cmd.RED_SELECTION_MODE_OFF);
            }

            Program.CheckMenusAndButtons();

        }

        private void mLine_Click(System.Object sender, System.EventArgs e)
        {
            FLAPI.SendFLCommandWithHelp(Program.gChannel, FLAPI.fl_cmd.RED_DRAW_LINE);

        }

        private void mBox_Click(System.Object sender, System.EventArgs e)
        {

            FLAPI.SendFLCommandWithHelp(Program.gChannel, FLAPI.fl_cmd.RED_DRAW_BOX);


        }

        private void mCircle_Click(System.Object sender, System.EventArgs e)
        {

            FLAPI.SendFLCommandWithHelp(Program.gChannel, FLAPI.fl_cmd.RED_DRAW_CIRCLE);


        }

        private void mNote_Click(System.Object sender, System.EventArgs e)
        {
            // Displays the Create Note dialog box.
            FLAPI.SendFLCommandWithHelp(Program.gChannel, FLAPI.fl_cmd.RED_DRAW_NOTE);
            
        }

        private void mRedPreferences_Click(System.Object sender, System.EventArgs e)
        {

            FLAPI.SendFLCommandWithHelp(Program.gChannel, FLAPI.fl_cmd.RED_PREFERENCES);


        }

        private void mAPIHelp_Click(System.Object sender, System.EventArgs e)
        {
            // The path is concatenation, so GalriNexDir must end with a separator. Process.Start
            // on a .chm file opens it in the shell's associated viewer, and a missing file
            // produces a message instead.
            string HelpFile = Program.FL_Start.GalriNexDir + "flapi.chm";

            if (File.Exists(HelpFile))
            {
                System.Diagnostics.Process.Start(HelpFile);
            }
            else
            {
                Program.MsgboxA("Could not find the API Help file: " + HelpFile);
            }
        }

        #endregion Top Menus

        #region Block Attributes


        private void btnBlockAttribute_Click(System.Object sender, System.EventArgs e)
        {
            // ExtractMode is assigned before the command is sent, so it already holds 2 while that
            // command runs. This call uses SendFLCommand with a trailing 0 rather than the
            // WithHelp wrapper used elsewhere.
            Program.ExtractMode = 2;
            int Result = FLAPI.SendFLCommand(Program.gChannel, (int)FLAPI.fl_cmd.FILE_MODIFY_ATTRIBS, 0);

        }
        /// <summary>
        /// LoadBlockInsertData's return is treated as the block count. GetFirstBlockInsert primes
        /// the cursor, and each iteration ends with GetNextBlockInsert, so BlockName always holds
        /// the block to print next. Example: a count of 2 prints "First" for A, its attributes,
        /// "Next" for B and its attributes, then a total of 2. A count of 0 or less skips the loop,
        /// leaving only the file name and total lines.
        /// </summary>
        private void btnListBlockAttribute_Click(System.Object sender, System.EventArgs e)
        {
            //get all block inserts with their attribute tags and attribute values

            string BlockName;
            StringBuilder buf, buf2, buf3;
            string AttributeName, AttributeValue, FLName, sAllData;
            string LocalFName;
            bool ignoreBlanks = true;
            int Result;
            int X;

            Result = FLAPI.LoadBlockInsertData(Program.gChannel);  //returns block count


            //get the current drawing file name
            buf = new StringBuilder(256);
            int N;
            int iResult = FLAPI.GetDwgName(Program.gChannel, buf);
            FLName = buf.ToString();
            // Program.nl is the line separator used throughout the report.
            sAllData = "The Current File Name is:  " + FLName + Program.nl + Program.nl;


            //get the first block name
            buf.Length = 0;//reset string
            N = FLAPI.GetFirstBlockInsert(Program.gChannel, buf);
            BlockName = buf.ToString(); //gets the first block name

            //iterate all blocks 
            for (X = 0; X <= Result - 1; X++)
            {

                if (X == 0)
                {
                    sAllData = sAllData + "The First Block Name is:  " + BlockName + Program.nl;
                }
                else
                {
                    sAllData = sAllData + "The Next Block Name is:  " + BlockName + Program.nl;
                }

                //load the current block insert attributes into memory
                int nCount = FLAPI.LoadBlockInsertAttributes(Program.gChannel);

                //Get the attribute tags and attribute values if any 
                if (nCount > 0)
                {
                    buf2 = new System.Text.StringBuilder(256);
                    buf3 = new System.Text.StringBuilder(256);

                    int NbAttributes;
                    // GetFirstEntityData and GetNextEntityData fill the tag into buf2 and the
                    // value into buf3, and a positive return means a pair was produced. The loop
                    // stops on the first return that is not positive.
                    NbAttributes = FLAPI.GetFirstEntityData(Program.gChannel, buf2, buf3);

                    if (NbAttributes > 0)
                    {
                        // The header is written whenever any attribute exists, even if every value
                        // later proves blank and is skipped.
                        sAllData = sAllData + "   Attribute List:" + Program.nl;
                    }

                    while (NbAttributes > 0)
                    {
                        AttributeName = buf2.ToString();
                        AttributeValue = buf3.ToString();

                        // Because ignoreBlanks is always true here, attributes with an empty value
                        // are left out of the listing.
                        if ((AttributeValue == "") && (ignoreBlanks))
                        {
                            //dont display blank attributes
                        }
                        else
                        {
                            sAllData = sAllData + "     " + AttributeName + " = " + AttributeValue + Program.nl;
                        }

                        //Reset StringBuilder variables so that values is not appended on subsequent calls 
                        buf2.Length = 0;
                        buf3.Length = 0;

                        //now get the next attribute and value
                        NbAttributes = FLAPI.GetNextEntityData(Program.gChannel, buf2, buf3);

                    } //end of attribute values


                } //end of if



                //reset block name string
                buf.Length = 0;

                //get the next block name
                N = FLAPI.GetNextBlockInsert(Program.gChannel, buf);
                BlockName = buf.ToString();

            } //end of blocks loop


            sAllData = sAllData + "The total number of Blocks is:  " + Result.ToString() + Program.nl;


            //Show all data 
            LocalFName = Path.GetDirectoryName(System.Windows.Forms.Application.ExecutablePath) + "\\BLOCKLST.TXT";

            // The report always goes to BLOCKLST.TXT in the executable's folder and replaces the
            // previous run's file, so that folder must be writable.
            if (File.Exists(LocalFName))
            {
                File.Delete(LocalFName);
            }

            FileStream fs = new FileStream(LocalFName, FileMode.Create);
            StreamWriter sw = new StreamWriter(fs);
            sw.Write(sAllData);
            // The writer is closed before Notepad starts, so the text is flushed to disk by the
            // time Notepad opens the file.
            sw.Close();
            fs.Close();

            // Launch the text file in Notepad.
            System.Diagnostics.Process.Start("notepad.exe", '"' + LocalFName + '"'); //start the text application (quoted: a bare path loses its backslashes and spaces to Mono's argument parsing)
        }

        #endregion

        #region text entities

        /// <summary>
        /// LoadTextEntities returns the entity count. The first entity is read through
        /// GetFirstTextEntity and the rest through Result-1 calls to GetNextTextEntity. Example: a
        /// count of 3 gives one first call and two next calls.
        /// </summary>
        private void btnListTextEntities_Click(System.Object sender, System.EventArgs e)
        {


            int Result = FLAPI.LoadTextEntities(Program.gChannel);
            StringBuilder buf;

            string sAllData = "";
            buf = new StringBuilder(256);
            int i, ir;
            if (Result > 0)
            {
                ir = FLAPI.GetFirstTextEntity(Program.gChannel);

                // A cursor call returning 1 means an entity is current. Tag "8" is then read as
                // the layer and tag "1" as the text, following DXF group codes. Text is appended
                // only when the layer lookup returned a positive value.
                if (ir == 1)
                {
                    ir = FLAPI.GetEntityInfoByTag(Program.gChannel, "8", buf);

                    if (ir > 0)
                    {
                        sAllData = "Layer Name: " + buf.ToString() + Program.nl;
                        buf.Length = 0;
                        ir = FLAPI.GetEntityInfoByTag(Program.gChannel, "1", buf);

                        if (ir > 0)
                        {
                            string sText = buf.ToString();
                            sAllData = sAllData + "Text: " + sText + Program.nl + Program.nl;
                        }

                    }
                }
                for (i = 1; i < Result; i++)
                {
                    //Reset the buf StringBuilder variables so that values is not appended on subsequent calls 
                    buf.Length = 0;
                    ir = FLAPI.GetNextTextEntity(Program.gChannel);

                    // An entity whose cursor call does not return 1 adds no lines, yet the total
                    // printed below still uses the full count.
                    if (ir == 1)
                    {
                        buf.Length = 0;
                        ir = FLAPI.GetEntityInfoByTag(Program.gChannel, "8", buf);

                        if (ir > 0)
                        {
                            sAllData = sAllData + "Layer Name: " + buf.ToString() + Program.nl;
                            buf.Length = 0;
                            ir = FLAPI.GetEntityInfoByTag(Program.gChannel, "1", buf);

                            if (ir > 0)
                            {
                                string sText = buf.ToString();
                                sAllData = sAllData + "Text: " + sText + Program.nl + Program.nl;
                            }
                        }
                    }
                }


                //Show all data 
                sAllData = sAllData + "The total number of Text entities is:  " + Result.ToString();
                // Written to TEXTLST.TXT beside the executable, with the same delete, write,
                // close, then open-in-Notepad sequence as the block listing.
                string LocalFName = Path.GetDirectoryName(System.Windows.Forms.Application.ExecutablePath) + "\\TEXTLST.TXT";

                if (File.Exists(LocalFName))
                {
                    File.Delete(LocalFName);
                }

                FileStream fs = new FileStream(LocalFName, FileMode.Create);
                StreamWriter sw = new StreamWriter(fs);
                sw.Write(sAllData);
                sw.Close();
                fs.Close();

                // Launch the text file in Notepad.
                System.Diagnostics.Process.Start("notepad.exe", '"' + LocalFName + '"'); //start the text application (quoted: a bare path loses its backslashes and spaces to Mono's argument parsing)

            }
            else
            {
                // A count of 0 or less produces this message and no file.
                Program.MsgboxA("There are no text entities in this file");
            }



        }


        #endregion text entities
    }
}
