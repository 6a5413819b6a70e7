' Runs a step-by-step setup wizard in which each step is a panel, and Option Compare Text makes
' every string = and Select Case test in this file case-insensitive, including product-type and
' panel-name checks. SetupFramePanels stacks all panels at one spot, SetFramesForProduct fills
' Frames with the ordered steps for INF.ProductType, and ChangeToFrame shows the panel at
' CurFrameIndx and passes its name to FrameProc, which does that step's work. Runtime and
' framework installs run on BackgroundWorkers while Timer1 moves CurrentProgressBar forward, and
' each completion handler advances CurFrameIndx itself. Frames must be built before any frame
' change.
Option Compare Text

Imports System.ComponentModel
Imports System.IO

Public Class frmSetup

    ''' <summary>
    ''' Builds and shows the wizard first, then seeds the program group combo from whatever
    ''' ProgramGroup holds at load time; FrameProc replaces that text when pnlProgGroup is reached.
    ''' </summary>
    Private Sub frmSetup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        SetupFramePanels()

        cboProgGroup.Text = ProgramGroup

    End Sub

    ''' <summary>
    ''' Reparents every step panel onto the form at one shared position so they overlap and only
    ''' visibility picks the current step, then builds the step list, shows step 0 and fills the
    ''' label texts; any exception goes to HandleError.
    ''' </summary>
    Private Sub SetupFramePanels()
        Try
            Dim nLeft As Integer
            Dim nTop As Integer

            nLeft = 25 'set left the same for all
            ' Panels start 10 pixels below the separator, e.g. a separator bottom at 60 puts every
            ' panel's top at 70.
            nTop = pnlSeparator1.Bottom + 10 'Top

            'temporarily invisible so tabpage does not show as we draw the panels
            TabControl1.Visible = False

            ' Setting Parent to Me takes each panel out of its tab page, which is why TabControl1
            ' is hidden first; every panel starts hidden so only ChangeToFrame decides which one
            ' shows.
            With pnlWelcome
                .Parent = Me
                .Left = nLeft
                .Top = nTop
                .Visible = False


            End With

            With pnlLicense
                .Parent = Me
                .Left = nLeft
                .Top = nTop
                .Visible = False

            End With

            With pnlInstFolder
                .Parent = Me
                .Left = nLeft
                .Top = nTop
                .Visible = False
            End With

            With pnlProgGroup
                .Parent = Me
                .Left = nLeft
                .Top = nTop
                .Visible = False
            End With

            With pnlProgress
                .Parent = Me
                .Left = nLeft
                .Top = nTop
                .Visible = False
            End With

            With pnlFinish
                .Parent = Me
                .Left = nLeft
                .Top = nTop
                .Visible = False
            End With

            With pnlFramework
                .Parent = Me
                .Left = nLeft
                .Top = nTop
                .Visible = False
            End With

            ' Both runtime panels are positioned even when the product's step list leaves them
            ' out, in which case they simply stay hidden.
            With pnlVCRuntime_INSO
                .Parent = Me
                .Left = nLeft
                .Top = nTop
                .Visible = False
            End With

            With pnlVCRuntime_Pro
                .Parent = Me
                .Left = nLeft
                .Top = nTop
                .Visible = False
            End With


            'setup stuff on frames



            CurFrameIndx = 0

            ' Frames must be filled before ChangeToFrame indexes it; each product case puts
            ' pnlWelcome at index 0. If ProductType matches no case, Frames holds a single Nothing
            ' entry and ChangeToFrame throws into the Catch below.
            SetFramesForProduct()

            ' This also runs FrameProc for the welcome panel before the label texts below are set;
            ' the DoEvents at the end repaints them.
            ChangeToFrame(CurFrameIndx)

            'labels
            lblProduct.Text = AppTitle

            Dim strWelcomeText As String
            strWelcomeText = "Welcome to the " & AppTitle & " Setup program. This program will install " & AppTitle & " on your computer."
            strWelcomeText = strWelcomeText & vbNewLine & vbNewLine & "Click Cancel to quit Setup and close any programs you have running.  Click Next to continue with the Setup program."
            strWelcomeText = strWelcomeText & vbNewLine & vbNewLine & "WARNING: This program is protected by copyright law and international treaties."
            strWelcomeText = strWelcomeText & vbNewLine & vbNewLine & "Unauthorized reproduction or distribution of this program, or any portion of it, may result in severe civil and criminal penalties, and will be prosecuted to the maximum extent possible under law."

            ' A width limit of panel width minus the label's left margin on both sides, with
            ' height 0 meaning no height limit, makes an AutoSize label wrap; e.g. panel width 500
            ' and label left 20 give a 460-pixel limit.
            lblWelcome.MaximumSize = New Size(pnlWelcome.Width - (lblWelcome.Left * 2), 0) 'set height to autosize
            lblWelcome.Text = strWelcomeText

            ' The same variable is reused to build the install-folder page header.
            strWelcomeText = "Setup will install " & AppTitle & " in the following folder."
            strWelcomeText = strWelcomeText & vbNewLine & vbNewLine & "To install into a different folder, click Browse, and select another folder."
            strWelcomeText = strWelcomeText & vbNewLine & vbNewLine & "You can choose not to install " & AppTitle & " by clicking Cancel to exit Setup."

            lblSelectDirHdr.Text = strWelcomeText

            lblProgGroupHdr.Text = "Enter the name of the Program Manager group to add " & AppTitle & " icons to:"

            lblProgressStatus.Text = ""

            lblProgressHdr.Text = "Installing " & AppTitle

            lblFinishedHdr.Text = AppTitle & " has been successfully installed."

            ' Three finish-page variants: distributed flnetwork offers configuration, fldemo
            ' blanks the run-now text and leaves chkRunNow's caption as designed, and every other
            ' product offers to run the program. And evaluates both operands.
            If INF.ProductType = "flnetwork" And IsDistributedNetwork Then
                lblFinishedRunNow.Text = "If you would like to configure " & AppTitle & " now, check the box below."
                lblFinishedFtr.Text = "Click the OK button to exit this installation."
                chkRunNow.Text = "Run " & AppTitle & " Configuration Now"
            ElseIf INF.ProductType = "fldemo" Then
                lblFinishedRunNow.Text = ""
                lblFinishedFtr.Text = "Click the OK button to exit this installation."
            Else
                lblFinishedRunNow.Text = "If you would like to run " & AppTitle & " now, check the box below."
                lblFinishedFtr.Text = "Click the OK button to exit this installation."
                chkRunNow.Text = "Run " & AppTitle & " Now"
            End If

            lblFrameworkHdr.Text = "Microsoft .NET Framework 4.0" & vbNewLine & vbNewLine & "To be able to properly run this product from your network drive, the Microsoft .NET Framework 4.0 must be installed now." & vbNewLine & vbNewLine & "This may take a few minutes."

            ' Only professional installs get the Pro header, matching SetFramesForProduct, which
            ' only then adds pnlVCRuntime_Pro to Frames.
            If FLData.IsProfessional Then
                lblVCRuntimeHeader_Pro.Text = "Now running Microsoft Visual C 2015 Runtime install.  Please allow this to run in order to proceed.  It may take a minute or so."
            End If
            lblVCRuntimeHeader_INSO.Text = "Now running Microsoft Visual C 2013 Runtime install.  Please allow this to run in order to proceed.  It may take a minute or so."

            ' Lets the first panel and the new label texts paint before Load returns.
            Application.DoEvents()

        Catch exError As Exception

            HandleError(True, exError, "", "frmSetup.SetupFramePanels")

        End Try
    End Sub

    ''' <summary>
    ''' Grows Frames one slot at a time: ReDim Preserve adds a slot and the next line fills the new
    ''' last one. For example, fldemo without professional gives Welcome, InstFolder,
    ''' VCRuntime_INSO, Progress, Finish at indices 0 to 4, and professional inserts
    ''' pnlVCRuntime_Pro at 3 for six entries. Each case ends with pnlProgress then pnlFinish, which
    ''' FrameProc relies on to relabel and lock the buttons.
    ''' </summary>
    Public Sub SetFramesForProduct()

        ' Drops any earlier list and leaves one empty slot that the first assignment in each case
        ' fills.
        ReDim Frames(0)

        'we need to setup which Frames we will step thru based on the product type in the INF file


        Select Case INF.ProductType

            Case "fldemo"
                Frames(UBound(Frames)) = pnlWelcome
                ReDim Preserve Frames(UBound(Frames) + 1)
                Frames(UBound(Frames)) = pnlInstFolder
                ReDim Preserve Frames(UBound(Frames) + 1)
                Frames(UBound(Frames)) = pnlVCRuntime_INSO
                If FLData.IsProfessional = True Then
                    ReDim Preserve Frames(UBound(Frames) + 1)
                    Frames(UBound(Frames)) = pnlVCRuntime_Pro
                End If
                ReDim Preserve Frames(UBound(Frames) + 1)
                Frames(UBound(Frames)) = pnlProgress
                ReDim Preserve Frames(UBound(Frames) + 1)
                Frames(UBound(Frames)) = pnlFinish
            ' Only these products get the license page; professional flsingle or flnetwork yields
            ' eight steps: Welcome, License, InstFolder, ProgGroup, VCRuntime_INSO, VCRuntime_Pro,
            ' Progress, Finish.
            Case "flsingle", "flnetwork"
                Frames(UBound(Frames)) = pnlWelcome
                ReDim Preserve Frames(UBound(Frames) + 1)
                Frames(UBound(Frames)) = pnlLicense
                ReDim Preserve Frames(UBound(Frames) + 1)
                Frames(UBound(Frames)) = pnlInstFolder
                ReDim Preserve Frames(UBound(Frames) + 1)
                Frames(UBound(Frames)) = pnlProgGroup
                ReDim Preserve Frames(UBound(Frames) + 1)
                Frames(UBound(Frames)) = pnlVCRuntime_INSO
                If FLData.IsProfessional = True Then
                    ReDim Preserve Frames(UBound(Frames) + 1)
                    Frames(UBound(Frames)) = pnlVCRuntime_Pro
                End If
                ReDim Preserve Frames(UBound(Frames) + 1)
                Frames(UBound(Frames)) = pnlProgress
                ReDim Preserve Frames(UBound(Frames) + 1)
                Frames(UBound(Frames)) = pnlFinish

            ' Network users get no license page, the folder page only for a distributed network
            ' and the framework page only when MustInstallFramework; e.g. non-distributed,
            ' framework needed, not professional gives Welcome, ProgGroup, Framework,
            ' VCRuntime_INSO, Progress, Finish.
            Case "flnetuser"
                Frames(UBound(Frames)) = pnlWelcome
                If FLData.IsDistributedNetwork = True Then
                    ReDim Preserve Frames(UBound(Frames) + 1)
                    Frames(UBound(Frames)) = pnlInstFolder
                End If
                ReDim Preserve Frames(UBound(Frames) + 1)
                Frames(UBound(Frames)) = pnlProgGroup

                If MustInstallFramework = True Then
                    ReDim Preserve Frames(UBound(Frames) + 1)
                    Frames(UBound(Frames)) = pnlFramework
                End If

                ReDim Preserve Frames(UBound(Frames) + 1)
                Frames(UBound(Frames)) = pnlVCRuntime_INSO
                If FLData.IsProfessional = True Then
                    ReDim Preserve Frames(UBound(Frames) + 1)
                    Frames(UBound(Frames)) = pnlVCRuntime_Pro
                End If
                ReDim Preserve Frames(UBound(Frames) + 1)
                Frames(UBound(Frames)) = pnlProgress
                ReDim Preserve Frames(UBound(Frames) + 1)
                Frames(UBound(Frames)) = pnlFinish
            End Select

    End Sub

    ''' <summary>
    ''' Shows only the panel at index, enables Back except on the first step and Next except on the
    ''' last, then runs that panel's FrameProc work. Callers set CurFrameIndx to index before
    ''' calling, because FrameProc reads CurFrameIndx rather than this parameter.
    ''' </summary>
    Private Sub ChangeToFrame(ByVal index As Integer)
        Dim x As Integer

        For x = 0 To Frames.Length - 1
            If x = index Then
                Frames(x).Visible = True
            Else
                Frames(x).Visible = False
            End If
        Next

        If index > 0 Then
            lblBackButton.Enabled = True
        Else
            lblBackButton.Enabled = False
        End If

        ' With six frames, index 5 disables Next; FrameProc may then change these enabled states
        ' again.
        If index < Frames.Length - 1 Then
            lblNextButton.Enabled = True
        Else
            lblNextButton.Enabled = False
        End If

        ' Repaints the new panel before FrameProc starts work that can hold the UI thread, such as
        ' FinishInstall on the progress panel.
        Application.DoEvents()

        ' Panels are identified by their Name, matched case-insensitively in FrameProc's Select
        ' Case.
        FrameProc(Frames(index).Name)

    End Sub

    ''' <summary>
    ''' Resets the button captions, adjusts them by which panel comes next, then does the current
    ''' panel's work. Branches that call ChangeToFrame re-enter FrameProc for the following panel,
    ''' so a run of already-installed runtime steps is skipped within one call. Exceptions go to
    ''' HandleError.
    ''' </summary>
    Public Sub FrameProc(ByVal FrameName As String)

        Try
            Dim strRuntimeExe As String
            Dim p As ProcessStartInfo
            Dim strExe As String

            DebugOutput("FrameProc: " & FrameName & ", index = " & CurFrameIndx.ToString)

            ' Captions are reset on every step so Finish or OK from a later step does not linger
            ' after going Back.
            lblNextButton.Text = "Next >"
            lblCancelButton.Text = "Cancel"

            'see if the panel after this one is the Progress panel - if so, change Next to Finish
            If CurFrameIndx < UBound(Frames) Then
                ' Next reads Finish on the step before pnlProgress; when pnlFinish is next, i.e.
                ' the current step is pnlProgress, both buttons are locked while the install runs.
                If Frames(CurFrameIndx + 1).Name = "pnlProgress" Then
                    lblNextButton.Text = "Finish"
                ElseIf Frames(CurFrameIndx + 1).Name = "pnlFinish" Then
                    'disable finish button so they can't click it while processing progress
                    lblNextButton.Enabled = False
                    lblBackButton.Enabled = False
                End If

            End If

            Application.DoEvents()

            Select Case FrameName

                Case "pnlWelcome"
                    lblNextButton.Enabled = True

                Case "pnlInstFolder"

                Case "pnlLicense"
                    ' The license text is reloaded on each visit, and Next follows the accept
                    ' button, which rdoAccept_CheckedChanged keeps in step afterwards.
                    txtLicense.Text = ReadLicenseFile()
                    If rdoAccept.Checked = False Then
                        lblNextButton.Enabled = False
                    Else
                        lblNextButton.Enabled = True
                    End If

                Case "pnlProgGroup"
                    ' read from a previous install if there is one, otherwise read from inf
                    Dim InstallPath As String
                    GetExistingSettingsLoc(txtInstallDir.Text)

                    ' The group is only worked out while ProgramGroup is empty, so a value found
                    ' on an earlier visit is kept. Lookup order: the previous install at the
                    ' chosen path, then INF.ProgramGroup.
                    If ProgramGroup = "" Then
                        ' A non-distributed network user has no folder page, so the source path
                        ' stands in; otherwise the path comes from the typed install folder.
                        If INF.ProductType = "flnetuser" And IsDistributedNetwork = False Then
                            InstallPath = InstallFromPath
                        Else
                            InstallPath = ActualPathFromInstallFromPath((Trim(txtInstallDir.Text)))
                        End If

                        ' Ensures a trailing separator, e.g. C:\App becomes C:\App\.
                        If InstallPath.EndsWith("\") = False Then
                            InstallPath = InstallPath & "\"
                        End If

                        ProgramGroup = GetProgramGroupFromPrevInstall(InstallPath)

                        If ProgramGroup = "" Then
                            ProgramGroup = INF.ProgramGroup
                        End If

                        DebugOutput("ProgramGroup: " & ProgramGroup)
                    End If

                    ' Each subfolder of ProgramGroupFolder adds its last path segment as a
                    ' dropdown entry; the list is cleared first so revisits don't duplicate
                    ' entries. GetDirectories throws if the folder is missing, which lands in
                    ' HandleError.
                    Dim directories As String() = Directory.GetDirectories(ProgramGroupFolder)
                    Dim dir As String
                    Dim di As DirectoryInfo

                    cboProgGroup.Items.Clear()

                    For Each dir In directories
                        di = New DirectoryInfo(dir)
                        cboProgGroup.Items.Add(di.Name)
                    Next

                    cboProgGroup.Text = ProgramGroup   'indicates which item in dropdown to try to highlight

                    Application.DoEvents()

                ' Both buttons are locked so the user can't leave while the installer runs; if the
                ' Pro runtime is already installed the step is skipped straight to the next panel.
                Case "pnlVCRuntime_Pro"
                    DebugOutput("in pnlVCRuntime_Pro, VCRuntimeInstalled_Pro = " & VCRuntimeInstalled_Pro.ToString)

                    lblNextButton.Enabled = False
                    lblBackButton.Enabled = False

                    If VCRuntimeInstalled_Pro = False Then
                        ' Zero tells Timer1_Tick to treat its next tick as the start of the
                        ' four-minute window, and the bar restarts at 2 with a tick every 1.5
                        ' seconds.
                        InstallBeginTickCount = 0
                        CurrentProgressBar = ProgressBarVCR_Pro
                        CurrentProgressBar.Value = 2
                        Timer1.Interval = 1500

                        Timer1.Enabled = True

                        Application.DoEvents()

                        ' The separator is appended to the shared InstallFromPath itself, so later
                        ' concatenations on other steps see it too.
                        If InstallFromPath.EndsWith("\") = False Then
                            InstallFromPath = InstallFromPath & "\"
                        End If
                        strRuntimeExe = InstallFromPath & RuntimeInstallEXE_Pro
                        DebugOutput("in pnlVCRuntime_Pro, RuntimeEXE = " & strRuntimeExe)

                        ' The iVC field holds the installer so the completion handler can read
                        ' NeedToReboot afterwards; the INSO step assigns the same field, so each
                        ' handler reads whichever installer was assigned last.
                        iVC = New InstallCRuntime()
                        iVC.RuntimeInstallEXE = strRuntimeExe

                        ' A fresh worker is created on each visit, with handlers attached here by
                        ' AddHandler rather than by Handles clauses.
                        VCRuntimeBackgroundWorker_Pro = New BackgroundWorker()
                        AddHandler VCRuntimeBackgroundWorker_Pro.DoWork, _
                            AddressOf VCRuntimeBackgroundWorkerPro_DoWork
                        AddHandler VCRuntimeBackgroundWorker_Pro.RunWorkerCompleted, _
                            AddressOf VCRuntimeBackgroundWorkerPro_RunWorkerCompleted

                        DebugOutput("in pnlVCRuntime_Pro, starting thread ")
                        VCRuntimeBackgroundWorker_Pro.RunWorkerAsync(iVC)

                    Else
                        ' Already installed, so move on at once; this re-enters FrameProc for the
                        ' next panel.
                        If CurFrameIndx < (Frames.Length - 1) Then
                            CurFrameIndx += 1
                            ChangeToFrame(CurFrameIndx)
                        End If
                    End If


                ' Mirrors the Pro step with its own flag, progress bar, executable name and
                ' worker.
                Case "pnlVCRuntime_INSO"
                    DebugOutput("in pnlVCRuntime_INSO, VCRuntimeInstalled_INSO = " & VCRuntimeInstalled_INSO.ToString)

                    lblNextButton.Enabled = False
                    lblBackButton.Enabled = False

                    If VCRuntimeInstalled_INSO = False Then
                        InstallBeginTickCount = 0
                        CurrentProgressBar = ProgressBarVCR_INSO
                        CurrentProgressBar.Value = 2
                        Timer1.Interval = 1500

                        Timer1.Enabled = True

                        Application.DoEvents()

                        If InstallFromPath.EndsWith("\") = False Then
                            InstallFromPath = InstallFromPath & "\"
                        End If
                        strRuntimeExe = InstallFromPath & RuntimeInstallEXE_INSO
                        DebugOutput("in pnlVCRuntime_INSO, RuntimeEXE = " & strRuntimeExe)

                        iVC = New InstallCRuntime()
                        iVC.RuntimeInstallEXE = strRuntimeExe

                        VCRuntimeBackgroundWorker_INSO = New BackgroundWorker()
                        AddHandler VCRuntimeBackgroundWorker_INSO.DoWork, _
                            AddressOf VCRuntimeBackgroundWorkerINSO_DoWork
                        AddHandler VCRuntimeBackgroundWorker_INSO.RunWorkerCompleted, _
                            AddressOf VCRuntimeBackgroundWorkerINSO_RunWorkerCompleted

                        DebugOutput("in pnlVCRuntime_INSO, starting thread ")
                        VCRuntimeBackgroundWorker_INSO.RunWorkerAsync(iVC)

                    Else
                        If CurFrameIndx < (Frames.Length - 1) Then
                            CurFrameIndx += 1
                            ChangeToFrame(CurFrameIndx)
                        End If
                    End If


                ' Stops the progress timer, fixes the program group from the combo (falling back
                ' to INF.ProgramGroup) and runs FinishInstall on the UI thread, so the form waits
                ' until it returns.
                Case "pnlProgress"
                    Timer1.Enabled = False

                    lblNextButton.Enabled = False
                    lblBackButton.Enabled = False

                    ProgramGroup = cboProgGroup.Text

                    If ProgramGroup = "" Then
                        ProgramGroup = INF.ProgramGroup
                    End If


                    Application.DoEvents()

                    'do the work here
                    FinishInstall()

                    DebugOutput("in pnlProgress, after FinishInstall")

                    ' The run-now box is only offered when INF names no AutoRunEXE, since that one
                    ' is started on the finish step regardless.
                    If INF.AutoRunEXE = "" Then
                        chkRunNow.Visible = True
                    End If

                    ' NeedToReboot is set by the runtime completion handlers when their installer
                    ' reports it.
                    If NeedToReboot = True Then
                        DebugOutput("in pnlProgress, need to reboot")
                        lblFinishedHdr.Text &= "  " & "A REBOOT OF WINDOWS IS REQUIRED FOR PRO FUNCTIONS TO WORK PROPERLY.  PLEASE REBOOT AS SOON AS POSSIBLE."
                    End If

                    DebugOutput("in pnlProgress, panel index to close: " & CurFrameIndx)
                    ' The switch to pnlFinish is done by visibility alone, not ChangeToFrame, so
                    ' pnlFinish's FrameProc work does not run here; it runs when the Cancel label,
                    ' now captioned OK, is clicked with CurFrameIndx on pnlFinish.
                    Me.Frames(CurFrameIndx).Visible = False

                    CurFrameIndx += 1
                    lblCancelButton.Text = "OK"

                    DebugOutput("in pnlProgress, panel index to view: " & CurFrameIndx)
                    Me.Frames(CurFrameIndx).Visible = True

                    DebugOutput("in pnlProgress, after panel visible")

                    Application.DoEvents()


                ' Works like the runtime steps, but hides its status label and button and disables
                ' only Next, leaving Back as ChangeToFrame set it.
                Case "pnlFramework"

                    DebugOutput("in pnlFramework, FrameworkInstalled = " & FrameworkInstalled.ToString)

                    If FrameworkInstalled = False Then

                        lblFrameworkStatus.Visible = False
                        lblFrameworkButton.Visible = False

                        lblNextButton.Enabled = False
                        InstallBeginTickCount = 0
                        CurrentProgressBar = pbFramework
                        CurrentProgressBar.Value = 2
                        Timer1.Interval = 1500

                        Timer1.Enabled = True

                        Application.DoEvents()

                        If InstallFromPath.EndsWith("\") = False Then
                            InstallFromPath = InstallFromPath & "\"
                        End If
                        strExe = InstallFromPath & PathForNETFramework
                        DebugOutput("in pnlFramework, RuntimeEXE = " & strExe)

                        ' This installer object is local and reaches the worker only as its
                        ' argument.
                        Dim iFramework As New InstallFrameworkClass()
                        iFramework.FrameworkInstallEXE = strExe

                        FrameworkBackgroundWorker = New BackgroundWorker()
                        AddHandler FrameworkBackgroundWorker.DoWork, _
                            AddressOf FrameworkBackgroundWorker_DoWork
                        AddHandler FrameworkBackgroundWorker.RunWorkerCompleted, _
                            AddressOf FrameworkBackgroundWorker_RunWorkerCompleted

                        FrameworkBackgroundWorker.RunWorkerAsync(iFramework)


                    Else
                        If CurFrameIndx < (Frames.Length - 1) Then
                            CurFrameIndx += 1
                            ChangeToFrame(CurFrameIndx)
                        End If

                    End If

                ' Starts the chosen program, then closes the form. Precedence: INF.AutoRunEXE,
                ' else flmon.exe with showconfig for a distributed network if the box is checked,
                ' else ExeToRun if the box is checked.
                Case "pnlFinish"
                    Dim strAutoRunEXE As String

                    ' A non-empty AutoRunEXE is started whatever chkRunNow says.
                    strAutoRunEXE = INF.AutoRunEXE

                    lblNextButton.Enabled = False
                    lblBackButton.Enabled = False

                    Application.DoEvents()

                    DebugOutput("AutoRunEXE: " & strAutoRunEXE)
                    If strAutoRunEXE <> "" Then
                        DebugOutput("Running: " & strAutoRunEXE)
                        p = New ProcessStartInfo
                        ' The trailing separator is trimmed before Path.Combine, e.g. C:\App\ and
                        ' run.exe give C:\App\run.exe.
                        Process.Start(IO.Path.Combine(InstallToPath.TrimEnd("\"c), strAutoRunEXE))

                    ElseIf INF.ProductType = "flnetwork" And IsDistributedNetwork Then
                        ExeToRun = "flmon.exe"
                        If chkRunNow.Checked = True Then
                            DebugOutput("Running: " & InstallToPath & ExeToRun)
                            Process.Start(IO.Path.Combine(InstallToPath.TrimEnd("\"c), ExeToRun), "showconfig")
                        End If
                    Else
                        If chkRunNow.Checked = True Then
                            DebugOutput("Running: " & InstallToPath & ExeToRun)
                            Process.Start(IO.Path.Combine(InstallToPath.TrimEnd("\"c), ExeToRun))
                        End If
                    End If


                    ' Every branch ends here, closing the wizard.
                    Me.Close()

            End Select

        Catch exError As Exception

            HandleError(True, exError, "", "frmSetup.FrameProc")

        End Try
    End Sub

    ''' <summary>
    ''' Frames holds the ordered step panels from SetFramesForProduct; CurFrameIndx indexes it, and
    ''' every forward move first checks it is below Frames.Length - 1.
    ''' </summary>
    Dim Frames() As Panel
    Dim CurFrameIndx As Integer
    ''' <summary>
    ''' Set only by a left-button press in the top 20 pixels and cleared on mouse up.
    ''' </summary>
    Dim MouseIsDownForDrag As Boolean = False
    Dim LastMouseDown As New System.Drawing.Point(0, 0)
    ''' <summary>
    ''' Environment.TickCount at the first timer tick of an install; 0 means not yet started.
    ''' </summary>
    Dim InstallBeginTickCount As Integer
    ''' <summary>
    ''' The bar Timer1 advances; each install step points it at its own bar.
    ''' </summary>
    Dim CurrentProgressBar As ProgressBar
    Dim iVC As InstallCRuntime

    Private WithEvents FrameworkBackgroundWorker As BackgroundWorker
    Private WithEvents VCRuntimeBackgroundWorker_Pro As BackgroundWorker
    Private WithEvents VCRuntimeBackgroundWorker_INSO As BackgroundWorker


    ''' <summary>
    ''' Runs on a thread-pool thread; an exception from InstallFramework is handed to the completion
    ''' handler as e.Error by BackgroundWorker.
    ''' </summary>
    Private Sub FrameworkBackgroundWorker_DoWork(ByVal sender As Object, _
    ByVal e As System.ComponentModel.DoWorkEventArgs)
        Dim iFramework As InstallFrameworkClass
        iFramework = CType(e.Argument, InstallFrameworkClass)

        iFramework.InstallFramework()
    End Sub

    ''' <summary>
    ''' Runs on the UI thread the worker was started from, so it can touch controls and call
    ''' ChangeToFrame. The flag is reset and only set True on success; on error or cancel a message
    ''' is shown and the wizard stays on this step with Next disabled, while Timer1 keeps ticking
    ''' until its four-minute cutoff.
    ''' </summary>
    Private Sub FrameworkBackgroundWorker_RunWorkerCompleted(ByVal sender As Object, _
    ByVal e As RunWorkerCompletedEventArgs)

        DebugOutput("in FrameworkBackgroundWorker_RunWorkerCompleted")

        FrameworkInstalled = False

        If e.Error IsNot Nothing Then
            MessageBox.Show("Error: " & e.Error.Message)
        ElseIf e.Cancelled Then
            MessageBox.Show("Framework install canceled.")
        Else
            DebugOutput("FrameworkBackgroundWorker_RunWorkerCompleted success")
            FrameworkInstalled = True
            If CurFrameIndx < (Frames.Length - 1) Then
                CurFrameIndx += 1
                ChangeToFrame(CurFrameIndx)
            End If

        End If

    End Sub

    Private Sub VCRuntimeBackgroundWorkerPro_DoWork(ByVal sender As Object, _
ByVal e As System.ComponentModel.DoWorkEventArgs)
        ' This local shadows the iVC field; it is the object FrameProc passed as the worker
        ' argument.
        Dim iVC As InstallCRuntime
        iVC = CType(e.Argument, InstallCRuntime)

        DebugOutput("in VCRuntimeBackgroundWorkerPro_DoWork")
        iVC.InstallVCRuntime()
    End Sub

    ''' <summary>
    ''' Mirrors the framework handler, and on success also carries the installer's reboot request
    ''' over before advancing.
    ''' </summary>
    Private Sub VCRuntimeBackgroundWorkerPro_RunWorkerCompleted(ByVal sender As Object, _
    ByVal e As RunWorkerCompletedEventArgs)
        DebugOutput("in VCRuntimeBackgroundWorker_RunWorkerCompleted")

        VCRuntimeInstalled_Pro = False

        If e.Error IsNot Nothing Then
            MessageBox.Show("Error: " & e.Error.Message)
        ElseIf e.Cancelled Then
            MessageBox.Show("VCRuntime Pro install canceled.")
        Else
            DebugOutput("VCRuntimeBackgroundWorkerPro_RunWorkerCompleted success")
            VCRuntimeInstalled_Pro = True

            ' NeedToReboot is only set True here and in the INSO handler, never cleared, so any
            ' runtime needing a reboot adds the warning on the progress step.
            If iVC.NeedToReboot = True Then
                NeedToReboot = True
            End If
            'now go to next panel
            If CurFrameIndx < (Frames.Length - 1) Then
                CurFrameIndx += 1
                ChangeToFrame(CurFrameIndx)
            End If
        End If
    End Sub

    Private Sub VCRuntimeBackgroundWorkerINSO_DoWork(ByVal sender As Object, _
    ByVal e As System.ComponentModel.DoWorkEventArgs)
        Dim iVC As InstallCRuntime
        iVC = CType(e.Argument, InstallCRuntime)

        DebugOutput("in VCRuntimeBackgroundWorkerINSO_DoWork")
        iVC.InstallVCRuntime()
    End Sub

    ''' <summary>
    ''' Same as the Pro handler, with the INSO flag and message.
    ''' </summary>
    Private Sub VCRuntimeBackgroundWorkerINSO_RunWorkerCompleted(ByVal sender As Object, _
    ByVal e As RunWorkerCompletedEventArgs)
        DebugOutput("in VCRuntimeBackgroundWorkerINSO_RunWorkerCompleted")

        VCRuntimeInstalled_INSO = False

        If e.Error IsNot Nothing Then
            MessageBox.Show("Error: " & e.Error.Message)
        ElseIf e.Cancelled Then
            MessageBox.Show("VCRuntime INSO install canceled.")
        Else
            DebugOutput("VCRuntimeBackgroundWorkerINSO_RunWorkerCompleted success")
            VCRuntimeInstalled_INSO = True

            If iVC.NeedToReboot = True Then
                NeedToReboot = True
            End If
            'now go to next panel
            If CurFrameIndx < (Frames.Length - 1) Then
                CurFrameIndx += 1
                ChangeToFrame(CurFrameIndx)
            End If

        End If

    End Sub

    Private Sub lblNextButton_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblNextButton.EnabledChanged

    End Sub

    ''' <summary>
    ''' Shared hover effect for the label buttons: red on enter, restored to CornflowerBlue on
    ''' leave.
    ''' </summary>
    Private Sub lblBackButton_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblBackButton.MouseEnter, lblNextButton.MouseEnter, lblCancelButton.MouseEnter, lblBrowse.MouseEnter, lblFrameworkButton.MouseEnter
        Dim o As Label = CType(sender, Label)
        o.ForeColor = Color.Red
    End Sub

    Private Sub lblBackButton_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblBackButton.MouseLeave, lblNextButton.MouseLeave, lblCancelButton.MouseLeave, lblBrowse.MouseLeave, lblFrameworkButton.MouseLeave
        Dim o As Label = CType(sender, Label)
        o.ForeColor = Color.CornflowerBlue
    End Sub


    ''' <summary>
    ''' Going back re-runs that panel's FrameProc work, so stepping back onto a runtime step that
    ''' already succeeded skips forward again.
    ''' </summary>
    Private Sub lblBackButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblBackButton.Click

        If CurFrameIndx > 0 Then
            CurFrameIndx -= 1
            ChangeToFrame(CurFrameIndx)
        End If

    End Sub

    Private Sub lblNextButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblNextButton.Click
        If CurFrameIndx < (Frames.Length - 1) Then
            CurFrameIndx += 1
            ChangeToFrame(CurFrameIndx)
        End If

    End Sub

    ''' <summary>
    ''' The Cancel label doubles as OK: on pnlFinish it runs the finish actions, which close the
    ''' form; elsewhere the form closes and End stops the whole program immediately.
    ''' </summary>
    Private Sub lblCancelButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblCancelButton.Click
        If Frames(CurFrameIndx).Name = "pnlFinish" Then
            FrameProc("pnlFinish")
        Else
            Me.Close()
            End
        End If

    End Sub

    ''' <summary>
    ''' Enabled labels keep default painting; a disabled one gets a black background with its
    ''' caption redrawn centred in gray, and NoClip lets the text run past the label's bounds.
    ''' </summary>
    Private Sub lblButton_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles lblBackButton.Paint, lblNextButton.Paint, lblFrameworkButton.Paint

        Dim lbl As Label = CType(sender, Label)

        If Not lbl.Enabled Then
            Using sf As New StringFormat(StringFormatFlags.NoClip)
                sf.Alignment = StringAlignment.Center
                sf.LineAlignment = StringAlignment.Center
                e.Graphics.Clear(Color.Black)
                e.Graphics.DrawString(lbl.Text, lbl.Font, _
                    Brushes.Gray, lbl.ClientRectangle, sf)
            End Using
        End If

    End Sub

    ''' <summary>
    ''' Next follows acceptance of the license; the handler fires on every change of the accept
    ''' button, not only when the license page is showing.
    ''' </summary>
    Private Sub rdoAccept_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdoAccept.CheckedChanged

        If rdoAccept.Checked = False Then
            lblNextButton.Enabled = False
        Else
            lblNextButton.Enabled = True
        End If


    End Sub

    Private Sub lblFrameworkButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblFrameworkButton.Click

    End Sub

    ''' <summary>
    ''' The dialog starts at the typed folder, and only OK writes a new one back.
    ''' </summary>
    Private Sub lblBrowse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblBrowse.Click
        Dim fbd As FolderBrowserDialog = New FolderBrowserDialog()

        fbd.SelectedPath = txtInstallDir.Text
        fbd.ShowNewFolderButton = True
        If (fbd.ShowDialog() = DialogResult.OK) Then
            txtInstallDir.Text = fbd.SelectedPath
        End If


    End Sub

    ''' <summary>
    ''' Dragging starts only with the left button in the top 20 pixels of the form, recording the
    ''' grab point in form coordinates.
    ''' </summary>
    Private Sub frmSetup_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If e.Y < 20 Then
                LastMouseDown = e.Location
                MouseIsDownForDrag = True
            End If
        End If
    End Sub

    Private Sub frmSetup_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        MouseIsDownForDrag = False
    End Sub

    ''' <summary>
    ''' Moves the form by how far the pointer has moved from the grab point; because e is in form
    ''' coordinates, moving the form brings the pointer back to that point, e.g. grab at (100,10),
    ''' pointer at (105,12) moves the form 5 right and 2 down.
    ''' </summary>
    Private Sub frmSetup_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        If MouseIsDownForDrag = True Then
            Dim dx As Integer = e.X - LastMouseDown.X
            Dim dy As Integer = e.Y - LastMouseDown.Y
            Me.Left += dx
            Me.Top += dy
        End If
    End Sub

    ''' <summary>
    ''' The first tick after a reset records the start time and still advances the bar; later ticks
    ''' add 1 until 100. From 2 at 1.5 seconds a tick, 98 ticks (about 147 seconds) reach 100,
    ''' before the 240000 ms cutoff stops the timer.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Dim t As Timer = CType(sender, Timer)

        If InstallBeginTickCount = 0 Then
            InstallBeginTickCount = Environment.TickCount
        ElseIf Environment.TickCount - InstallBeginTickCount > 240000 Then  '4 minutes * 60secs/min * 1000 ms/sec
            DebugOutput("Timer1_Tick: Timed out")
            InstallBeginTickCount = 0
            t.Enabled = False
            Exit Sub
        End If

        If CurrentProgressBar.Value < 100 Then
            CurrentProgressBar.Value += 1
        End If
        Application.DoEvents()

    End Sub
End Class
