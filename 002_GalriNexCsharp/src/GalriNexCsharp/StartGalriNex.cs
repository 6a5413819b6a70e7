/*
 * Finds an installed GalriNex of a given version through registry keys and FLUSER.INI files, loads
 * its fleng32.dll engine and opens a drawing window for a parent control on the first free
 * channel. OpenGalriNexWindow drives this: it adjusts the version, resolves the folder through
 * FindAndLoadGalriNexEngine and GetFLPath, probes channel numbers, then registers
 * FL_EventCallBackEx with the engine. The callback turns each native event into an FL_Event_Item,
 * queues it and starts a 50 ms WinForms timer; each tick takes one item off the queue and raises
 * GalriNexEvent, so handlers get events one at a time. Failures are reported through SendError,
 * and OpenGalriNexWindow then returns 0 instead of a channel. The DEBUG define keeps the
 * Debug.WriteLine tracing calls in the build.
 */
#define DEBUG

using System;
using System.Drawing;
using System.Collections.Generic;
using System.Collections;
using System.Text;
using System.Windows.Forms;
using Microsoft.Win32;
using System.IO;
using System.Runtime.InteropServices;
using System.Diagnostics;

namespace GalriNexCsharp
{
    /// <summary>
    /// Holds the engine handle, the event queue and the dispatch timer for the window it opens; set
    /// GalriNexVersion and subscribe to the events before calling OpenGalriNexWindow.
    /// </summary>
    class StartGalriNex
    {

        #region Private Member Variables

        /// <summary>
        /// Keeps the delegate given to SetEventCallBackEx reachable from this object, so the
        /// garbage collector does not reclaim it while the engine can still call it; it is created
        /// once and reused on later opens.
        /// </summary>
        FLAPI.EventCallBackEx CB_Delegate;

        /// <summary>
        /// Filled by FL_EventCallBackEx and drained by mEventTimer_Tick, one item per tick.
        /// </summary>
        private Queue<FL_Event_Item> FL_EventQ = new Queue<FL_Event_Item>();

        /// <summary>
        /// Only 13, 14 and 15 have a lookup in GetFLPath; FindAndLoadGalriNexEngine may lower this
        /// by one when it falls back.
        /// </summary>
        private int mGalriNexVersion;
        /// <summary>
        /// Install folder as built by GetFLPath, ending in a backslash, or empty when nothing was
        /// found; null until the first lookup.
        /// </summary>
        private string mGalriNexDir;
        private string mIxriVio;
        Timer mEventTimer;
        #endregion    // Private Member Variables

        #region Public Variables

        public static FLAPI.EventCallBackEx myDelegate;
        /// <summary>
        /// Module handle returned by LoadLibrary for fleng32.dll; zero until
        /// FindAndLoadGalriNexEngine has run.
        /// </summary>
        public IntPtr FLEngineHndl;

        #endregion // Public Variables

        #region Constructors

        public StartGalriNex()
        {
            // The timer starts disabled and is switched on only by the event callback; the 50 ms
            // interval limits dispatch to about 20 events a second.
            mEventTimer = new Timer();
            mEventTimer.Enabled = false;
            mEventTimer.Interval = 50;
            mEventTimer.Tick += new EventHandler(mEventTimer_Tick);
        }

        #endregion      // Constructors

        #region Public Properties

        /// <summary>
        /// Read this only after OpenGalriNexWindow has located the folder, since before that
        /// mGalriNexDir is null and TrimEnd would throw.
        /// </summary>
        public string IxriVio
        {
            get
            {
                // Version 13 maps to fl2009.exe, any other version to its number, so 15 gives
                // fl15.exe; TrimEnd drops the folder's trailing backslash and Path.Combine adds
                // one separator back.
                if (mGalriNexVersion == 13)
                {
                    return Path.Combine(mGalriNexDir.TrimEnd('\\'), "fl2009.exe");
                }
                else
                {
                    return Path.Combine(mGalriNexDir.TrimEnd('\\'), "fl" + mGalriNexVersion + ".exe");
                }
            }
        }


        public string GalriNexDir
        {
            get
            {
                return mGalriNexDir;
            }
        }

        /// <summary>
        /// Setting it only matters before OpenGalriNexWindow, which may replace it with 12 or with
        /// the fallback version that was found.
        /// </summary>
        public int GalriNexVersion
        {
            get
            {
                return mGalriNexVersion;
            }
            set
            {
                mGalriNexVersion = value;
            }
        }

        #endregion      // Public Properties

        #region Events support
        public event GalriNexEventHandler GalriNexEvent;
        public event GalriNexError SendError;

        public delegate void GalriNexEventHandler(StartGalriNex m, GalriNexEventArgs e);

        /// <summary>
        /// One pending engine event; for event 43 it also owns a private copy of the event's data.
        /// </summary>
        private class FL_Event_Item
        {
            int mChannel;
            int mEventNo;
            IntPtr mDataPtr;

            public int Channel { get { return mChannel; } }
            public int EventNo { get { return mEventNo; } }
            public IntPtr DataPtr { get { return mDataPtr; } }

            /// <summary>
            /// Data is the address of the engine's event payload, read as a 32-bit value; only
            /// event 43 reads it, and for all other events DataPtr stays IntPtr.Zero.
            /// </summary>
            public FL_Event_Item(int ChannelNum, int EventNum, int Data)
            {
                mChannel = ChannelNum;
                mEventNo = EventNum;

                switch (EventNum)
                {
                    case 43:
                        if (Data != 0)
                        {
                            // Copies three 32-bit values at offsets 0, 4 and 8 into a new 12-byte
                            // block, so the values no longer depend on the engine's buffer once
                            // the callback has returned.
                            mDataPtr = Marshal.AllocHGlobal(12);

                            System.Diagnostics.Debug.WriteLine("FL_Event_Item - keycode: " + Marshal.ReadInt32(new IntPtr(Data)).ToString() +
                                ", Lparam: " + Marshal.ReadInt32(new IntPtr(Data + 4)).ToString());
                            Marshal.WriteInt32(mDataPtr, 0, Marshal.ReadInt32(new IntPtr(Data)));
                            Marshal.WriteInt32(mDataPtr, 4, Marshal.ReadInt32(new IntPtr(Data + 4)));
                            Marshal.WriteInt32(mDataPtr, 8, Marshal.ReadInt32(new IntPtr(Data + 8)));
                        }
                        break;
                }
            }

            /// <summary>
            /// Two items are equal when channel and event number match, whatever their data;
            /// Queue.Contains in FL_EventCallBackEx relies on this to drop repeats.
            /// </summary>
            public override bool Equals(object obj)
            {
                FL_Event_Item objEv = obj as FL_Event_Item;
                if (objEv == null)
                {
                    return false;
                }
                else
                {
                    return (this.mChannel == objEv.Channel && this.mEventNo == objEv.EventNo);
                }
           }


        }

        /// <summary>
        /// EventData carries the 12-byte copy for event 43 and is IntPtr.Zero for other events.
        /// </summary>
        public class GalriNexEventArgs : EventArgs
        {
            public int ChannelNo;
            public int EventNumber;
            public IntPtr EventData;

            public GalriNexEventArgs()
            {
            }
        }

        public delegate void GalriNexError(StartGalriNex m, GalriNexErrorArgs e);
        public class GalriNexErrorArgs : EventArgs
        {
            public string ErrorMessage;
            
            public GalriNexErrorArgs(string MessageString)
            {
                ErrorMessage = MessageString;
            }


        }


        /// <summary>
        /// Dispatches at most one queued event per tick and then rearms itself; when the queue is
        /// found empty the timer stays off until the next callback. Three queued items are raised
        /// on three successive ticks, and the fourth tick stops the timer.
        /// </summary>
        private void mEventTimer_Tick(object sender, EventArgs e)
        {
            // Disabling first means no further tick fires while a handler is still running.
            mEventTimer.Enabled = false;
            if (FL_EventQ.Count > 0)
            {
                FL_Event_Item Ev = FL_EventQ.Dequeue();
                if (Ev != null)
                {
                    GalriNexEventArgs f = new GalriNexEventArgs();
                    f.ChannelNo = Ev.Channel;
                    f.EventNumber = Ev.EventNo;
                    f.EventData = Ev.DataPtr;
                    if (GalriNexEvent != null) GalriNexEvent(this,f);
                    mEventTimer.Enabled = true;
                }

            }
            
        }

        #endregion

        #region Public Functions

        /// <summary>
        /// Returns the channel number of the opened window, 1 to 20, or 0 on any failure.
        /// </summary>
        public int OpenGalriNexWindow(Control ParentObj, int X, int Y, int W, int H)
        {
            // check for a version less than 11 and set the version to 12.
            if (mGalriNexVersion < 11)
            {
                // Versions below 11 are raised to 12.
                mGalriNexVersion = 12;
            }

            int hWind;

            try
            {
                 // Reading Handle forces the control to create its window if it has none yet; if
                 // that throws, the error is reported and 0 is returned.
                 hWind = (int)ParentObj.Handle;
            }
            catch (Exception e) // handle it if it doesn't actually have a window handle. (if we can't trust the hndl then we should tell the user)
            {
                if (SendError != null) SendError(this,new GalriNexErrorArgs("The object you are trying to attach GalriNex to does not have a window handle property ('hWind')!"));
                return 0;
            }
            
            // now we will have to find and load the GalriNex Engine
            try
            {               
                // FindAndLoadGalriNexEngine has already reported its own error when it returns
                // false.
                if (!FindAndLoadGalriNexEngine())
                {
                    return 0;
                }

                // call the openwindow function to load up eng first window.
                int thisChannelNo = 1;
                // Channel 1 is tried first; the probe below runs only if the engine answers 2 for
                // it.
                int Ret = FLAPI.OpenDwgWindow(hWind, thisChannelNo, X, Y, W, H);
                
                
                // if this fails lets increment the window until we find a Window that will work.
                if (Ret == 2 /* -- NOT AVAILABLE */)
                {
                    // Loops 1 to 19 move the channel from 2 up to 20, stopping at the first result
                    // above 32; other codes along the way do not end the probe.
                    for (int loops = 1; loops < 20; loops++)
                    {
                        ++thisChannelNo;
                        Ret = FLAPI.OpenDwgWindow(hWind, thisChannelNo, X, Y, W, H);
                        if (Ret > 32)
                        {
                            break;  // we were successfull, break the loop
                        }
                    }
                }

                // Results of 32 or below count as failure; after a full probe this is the code
                // from channel 20.
                if (Ret <= 32)
                {
                        switch (Ret)
                        {
                            case 10 /* -- TOO MANY USERS */:
                                if (SendError != null) SendError(this, new GalriNexErrorArgs("The GalriNex user count has been exceeded!"));
                                break;
                            default:
                                if (SendError != null) SendError(this, new GalriNexErrorArgs("Could not open a GalriNex window, error code: " + Ret)); 
                                break;
                        
                        }
                    return 0;
                }


                // we must set the callback function here, (since we now have a channel number in hand).
                if (CB_Delegate == null)
                {
                    CB_Delegate = new FLAPI.EventCallBackEx(this.FL_EventCallBackEx);
                }
                // we don't care if the notification function fails, but the change window size notifications are usefull.
                Ret = FLAPI.SetEventCallBackEx(thisChannelNo, CB_Delegate);


                // success
                return thisChannelNo;
            }
            catch (Exception e)
            {
                // Any exception from the lookup or the engine calls ends here and returns 0
                // without raising SendError.
                return 0;
            }
            

            


        }

        #endregion      // Public Functions

        #region Private Functions

        /// <summary>
        /// Resolves the install folder and loads the engine from it; returns true only when both
        /// succeed.
        /// </summary>
        bool FindAndLoadGalriNexEngine()
        {
            // let's first see if everything we need is very easy to get to.
            mGalriNexDir = GetFLPath(mGalriNexVersion);

            // if we didn't get a path then let's try to find one (unlikely under these circumstances, but let's try anyway.
            if (mGalriNexDir == "")
            {
                // The bounds allow a single pass, so only the version one lower is tried; for 15
                // that is 14, and on success mGalriNexVersion becomes 14.
                for (int VerToTry = mGalriNexVersion - 1; VerToTry > (mGalriNexVersion - 2); --VerToTry)
                {
                    mGalriNexDir = GetFLPath(VerToTry);
                    if (mGalriNexDir != "")
                    {
                        mGalriNexVersion = VerToTry;
                        break;
                    }
                }
                
            }



            if (mGalriNexDir == "")
            {
                if (SendError != null) SendError(this, new GalriNexErrorArgs("Could not find GalriNex!"));
                    // Application.Exit asks the application to close, yet the method still returns
                    // false to its caller.
                    Application.Exit();
                    return false;
            }


            // load the DLL engine from where we expect it.
            FLEngineHndl = W32.LoadLibrary(mGalriNexDir + "fleng32.dll");

            // LoadLibrary returns a zero handle on failure, which this test also catches.
            if (FLEngineHndl.ToInt64() < 32)
            {
                if (SendError != null) SendError(this, new GalriNexErrorArgs("Failed to load the GalriNex Engine!"));
                return false;
            }
            
            
            // everything seems to be in place.
            return true;

        }



        string ConvertString(string OldString)
        {
            return OldString.Substring(0, (OldString.IndexOf('\0') - 1));
        }
        // 	Load GalriNex Path names.
        private string GetFLPath(int WhichVersion)
        {

            string NewStr;
            string CurVer = "";
            NewStr = "";

            // Only versions 13, 14 and 15 have a lookup; any other version gives an empty string,
            // and every found folder ends with a backslash.
            switch (WhichVersion)
            {
                case 15:        // Use the .NET framework ways to find the file first.
                    RegistryKey hkcu15 = Registry.CurrentUser;


                    //check to see if FL15 is already installed.
                    RegistryKey FL32 = hkcu15.OpenSubKey("SOFTWARE\\Dordevel Software\\GalriNex\\32bit");
                    // make sure we can open that registry file,
                    if (FL32 != null)
                    {
                        CurVer = (string)(FL32.GetValue("CurVer"));
                        if (CurVer == "15")
                        {
                            NewStr = (string)FL32.GetValue("Path");
                            if ((NewStr != "") && (!NewStr.EndsWith("\\")))
                            {
                                NewStr += "\\";
                            }
                        }
                    }

                    // use Environment vars for determining the user install location of GalriNex.
                    if (NewStr == "")
                    {
                        string FLLaunchINIfile;
                        StringBuilder AnswerStr;
                        int Ret;

                        // Fallback: the launcher path recorded in the user's roaming FLUSER.INI.
                        FLLaunchINIfile = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData);
                        if (FLLaunchINIfile != "")
                        {
                            FLLaunchINIfile += "\\Dordevel Software\\GalriNex V15\\FLUSER.INI";

                            if (File.Exists(FLLaunchINIfile))
                            {
                                AnswerStr = new StringBuilder(256);
                                // GetPrivateProfileString returns the number of characters copied,
                                // and the empty default gives 0, so Ret > 1 needs an answer of at
                                // least two characters.
                                Ret = W32.GetPrivateProfileString("GALRINEX15", "fllaunch", "", AnswerStr, 256, FLLaunchINIfile);
                                if (Ret > 1)
                                {
                                    // fllaunch holds a file path, and its folder is kept; a value
                                    // of D:\GN\fl15.exe gives D:\GN\.
                                    NewStr = Path.GetDirectoryName(AnswerStr.ToString()) + "\\";
                                    
                                }
                            }
                        }



                    }

                    break;
                case 14:        // Use the .NET framework ways to find the file first.
                    RegistryKey hkcu14 = Registry.CurrentUser;
                    //check to see if FL14 is already installed.

                    // the registry key is always the same.
                        RegistryKey FL14 = hkcu14.OpenSubKey("SOFTWARE\\Dordevel Software\\GalriNex14");
                        // make sure we can open that registry file,
                        if (FL14 != null)
                        {
                            // Unlike version 15, this key is read without checking a CurVer value.
                            NewStr = (string)FL14.GetValue("Path");
                            if ((NewStr != "") && (!NewStr.EndsWith("\\")))
                            {
                                NewStr += "\\";
                            }
                        }

                    // use Environment vars for determining the user install location of GalriNex.
                    if (NewStr == "")
                    {
                        string FLLaunchINIfile;
                        StringBuilder AnswerStr;
                        int Ret;

                        // Fallback for 14 mirrors 15 but reads section GALRINEX14 from the V14
                        // folder.
                        FLLaunchINIfile = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData);
                        if (FLLaunchINIfile != "")
                        {
                            FLLaunchINIfile += "\\Dordevel Software\\GalriNex V14\\FLUSER.INI";

                            if (File.Exists(FLLaunchINIfile))
                            {
                                AnswerStr = new StringBuilder(256);
                                Ret = W32.GetPrivateProfileString("GALRINEX14", "fllaunch", "", AnswerStr, 256, FLLaunchINIfile);
                                if (Ret > 1)
                                {
                                    NewStr = Path.GetDirectoryName(AnswerStr.ToString()) + "\\";

                                }
                            }
                        }



                    }

                    break;
                // Version 13 checks the FLUSER.INI in common application data, then in local
                // application data, then the machine-wide registry key.
                case 13:                    // look at the ini files first, then the registry.
                   
                    string flpath13;
                    flpath13 = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData);
                    if (flpath13 != "")
                    {
                        flpath13 += "\\Dordevel Software\\GalriNex 2009\\FLUSER.INI";
                        if (File.Exists(flpath13))
                        {
                            StringBuilder AnswerStr = new StringBuilder(256);
                            int Ret = W32.GetPrivateProfileString("GALRINEX13", "fllaunch", "", AnswerStr, 256, flpath13);
                            if (Ret > 1)
                            {
                                NewStr = Path.GetDirectoryName(AnswerStr.ToString()) + @"\";
                                // Returns early only when the folder named by the INI exists;
                                // otherwise the next source is tried.
                                if (Directory.Exists(NewStr))
                                {
                                    return NewStr;

                                }
                            }

                        }

                    }

                    // maybe not common app data, but we are especially interested in the local app data
                    flpath13 = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData);
                    if (flpath13 != "")
                    {
                        flpath13 += "\\Dordevel Software\\GalriNex 2009\\FLUSER.INI";
                        if (File.Exists(flpath13))
                        {
                            StringBuilder AnswerStr = new StringBuilder(256);
                            int Ret = W32.GetPrivateProfileString("GALRINEX13", "fllaunch", "", AnswerStr, 256, flpath13);
                            if (Ret > 1)
                            {
                                NewStr = Path.GetDirectoryName(AnswerStr.ToString()) + @"\";
                                if (Directory.Exists(NewStr))
                                {
                                    return NewStr;

                                }
                            }

                        }

                    }



                    RegistryKey LM = Registry.LocalMachine;
                    RegistryKey FLKey = LM.OpenSubKey("SOFTWARE\\Dordevel Software\\GalriNex");
                    if (FLKey != null)
                    {
                        CurVer = (string)FLKey.GetValue("CurVer");

                        // int.Parse throws on a missing or non-numeric CurVer;
                        // OpenGalriNexWindow's catch turns that into a return of 0.
                        if (int.Parse(CurVer) == WhichVersion)
                        {

                            NewStr = (string)FLKey.GetValue("Path");
                            if ((NewStr != "") && (!NewStr.EndsWith("\\")))
                            {
                                NewStr += "\\";
                                if (Directory.Exists(NewStr))
                                {
                                    return NewStr;
                                    
                                }
                            }
                        }
                    }
                    break;

                default:
                    break;
            }
            return NewStr;
        }


        /// <summary>
        /// Called by the engine for each event; it only queues the event and starts the timer,
        /// leaving GalriNexEvent to be raised later by mEventTimer_Tick.
        /// </summary>
        private void FL_EventCallBackEx(int ChannelNo, int EventNumber, int EventData)
        {
            try
            {
                FL_Event_Item EvtItem;
                Debug.WriteLine("Event: Channel = " + ChannelNo + ", EventNo = " + EventNumber + ", Data = "+EventData);
                EvtItem = new FL_Event_Item(ChannelNo, EventNumber, EventData);

                switch (EventNumber)
                {
                    // Events 4, 5 and 30 are merged: an item is queued only if none with the same
                    // channel and number is still pending, so two event 5s on channel 1 before a
                    // tick give one dispatch.
                    case 4:
                    case 5:
                    case 30:
                        if (!(FL_EventQ.Contains(EvtItem)))
                        {
                            Debug.WriteLine("FL_EventQ.Count = " + FL_EventQ.Count + "this event is not in the queue.");
                            FL_EventQ.Enqueue(EvtItem);
                        }
                        break;
                    default:
                        FL_EventQ.Enqueue(EvtItem);
                        break;
                }
                // Starts dispatching, or keeps it running if the queue already had items.
                mEventTimer.Enabled = true;
            }
            catch (Exception e)
            {
                // Any exception, including one from reading the event 43 payload, is reported as
                // text through SendError.
                if (SendError != null) SendError(this, new GalriNexErrorArgs(e.ToString()));
            }
        }
        #endregion      // Private Functions

    }


}


/// <summary>
/// Win32 kernel32 entry points for reading INI values and for loading and releasing the engine DLL.
/// </summary>
public class W32
{
    // Windows GetPrivetProfileString function 
    [DllImport("kernel32")]
    public static extern int GetPrivateProfileString(string fieldsection, string inifield, string DefaultStr, StringBuilder Answer, int Size, string INIFile);

    //Windows GetWindowsDirectory function
    [DllImport("kernel32.dll")]
    public static extern int GetWindowsDirectory(StringBuilder WinPath, int Size);


    //If using our standard loadlibrary call.
    [DllImport("kernel32.dll")]
    public static extern IntPtr LoadLibrary(string libraryName);

    /// <summary>
    /// Releases a module handle obtained from LoadLibrary.
    /// </summary>
    [DllImport("kernel32.dll")]
    public static extern bool FreeLibrary(IntPtr hModule);

}
