' Presents a launcher form of clickable labels that either start bundled programs from the
' executable's own folder or copy sample integration projects into a folder the user picks. On
' load, the form detects which build is installed by probing for one of two engine DLLs. It then
' picks the association tool name and hides the options that do not apply to the 64-bit layout.
' Hovering over any option label shows its Tag text in lblInfo. Each Click handler either checks
' that an executable exists and starts it, or shows a folder picker, copies files through CopyFile
' and opens the copied project with its associated program. Every handler builds paths from
' AppPath, which Form1_Load sets, so the load event must run before any click.
Imports System.IO
Public Class Form1
    ''' <summary>
    ''' Folder of the running executable with no trailing backslash in the usual case, so every
    ''' source path is built by appending "\name" to it.
    ''' </summary>
    Dim AppPath As String
    ''' <summary>
    ''' Set to 32 or 64 by whichever engine DLL is found, and left at 0 when neither exists.
    ''' </summary>
    Dim InstallVersion As Integer
    Dim EXEToRun As String
    ''' <summary>
    ''' File name of the association tool for the detected build. It stays Nothing if neither DLL is
    ''' found, and the association click then reports a missing file with an empty name.
    ''' </summary>
    Dim FLAssocTool As String

    ''' <summary>
    ''' Sets up help text and the build-specific layout once, before the user can hover over or
    ''' click any option.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AppPath = Path.GetDirectoryName(Application.ExecutablePath)
        lblInfo.Visible = False
        ' Each Tag holds the help text that the shared MouseEnter handler shows. Every label wired
        ' to that handler needs a Tag, or ToString fails on Nothing.
        lblReviewSlideShow.Tag = "Selecting this option will run the demonstration slide show."
        lblGalriNexAssociationTool.Tag = "This option will run the GalriNex Association Tool.  This tool will create Windows associations for the files you wish GalriNex to open when double-clicking in Windows Explorer or your mail program."
        lblActiveX.Tag = "This option will install the GalriNex ActiveX.  Once installed, the GalriNex ActiveX will allow you to view drawings from within the Internet Explorer browser."
        lblAccess2010.Tag = "This option will copy the integration example for Access 2010+ to whatever folder you choose."
        lblAccess2016.Tag = "This option will copy the integration example for Access 2016+ to whatever folder you choose."
        lblVB6.Tag = "This option will copy the integration example for Visual Basic 6 to whatever folder you choose."
        lblVB2008.Tag = "This option will copy the integration example for Visual Basic .NET 2008+ to whatever folder you choose."
        lblVB2012.Tag = "This option will copy the integration example for Visual Basic .NET 2012+ to whatever folder you choose."
        lblCsharp2008.Tag = "This option will copy the integration example for Visual C# .NET 2008+ to whatever folder you choose."

        ' The 32-bit DLL is tested first, so if both DLLs are present the 32-bit settings win and
        ' no labels are hidden.
        If File.Exists(AppPath & "\fleng32.dll") Then 'check 32-bit
            InstallVersion = 32
            EXEToRun = "FL1532.exe"
            FLAssocTool = "fl_assoc32.exe"
            lblIntegrationExamples.Text = "Integration Examples (32-bit)"
        ElseIf File.Exists(AppPath & "\flengine.dll") Then 'check 64-bit
            InstallVersion = 64
            EXEToRun = "FL15.exe"
            FLAssocTool = "fl_assoc.exe"
            lblIntegrationExamples.Text = "Integration Examples (64-bit)"
            ' On 64-bit installs, ActiveX and every example except VB.NET 2012 are hidden.
            lblActiveX.Visible = False
            lblAccess2010.Visible = False
            lblAccess2016.Visible = False
            lblCsharp2008.Visible = False
            lblVB2008.Visible = False
            ' Moves the one remaining example label up into the first example slot so no gap is
            ' left. Hiding lblAccess2010 does not change its Top, so its position can still be
            ' read here.
            lblVB2012.Top = lblAccess2010.Top
            lblVB6.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' One handler serves every option label: it casts the sender, turns it red and shows its Tag
    ''' text. A new option label must be added to this Handles list and to the MouseLeave list.
    ''' </summary>
    Private Sub lblSlideShow_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblReviewSlideShow.MouseEnter, lblGalriNexAssociationTool.MouseEnter, _
    lblActiveX.MouseEnter, lblAccess2010.MouseEnter, lblAccess2016.MouseEnter, lblVB6.MouseEnter, lblVB2008.MouseEnter, lblVB2012.MouseEnter, lblCsharp2008.MouseEnter
        Dim SelLabel As Label
        SelLabel = CType(sender, Label)
        SelLabel.ForeColor = Color.Red
        lblInfo.Text = SelLabel.Tag.ToString
        lblInfo.Visible = True
    End Sub

    Private Sub lblSlideShow_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblReviewSlideShow.MouseLeave, lblGalriNexAssociationTool.MouseLeave, _
 lblActiveX.MouseLeave, lblAccess2010.MouseLeave, lblAccess2016.MouseLeave, lblVB6.MouseLeave, lblVB2008.MouseLeave, lblVB2012.MouseLeave, lblCsharp2008.MouseLeave
        Dim SelLabel As Label
        SelLabel = CType(sender, Label)
        ' Yellow is the resting color that pairs with the red hover color set on enter, and hiding
        ' lblInfo clears the help area.
        SelLabel.ForeColor = Color.Yellow
        lblInfo.Visible = False
    End Sub

    Private Sub lblReviewSlideShow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblReviewSlideShow.Click
        ' Checking that the file exists first turns a missing executable into a message box
        ' instead of the exception that Process.Start raises for a missing file.
        If File.Exists(AppPath & "\galrinex.exe") Then
            Process.Start(Path.Combine(AppPath, "galrinex.exe"))
        Else
            MsgBox("Could not find GalriNex.exe!")
        End If
    End Sub

    ''' <summary>
    ''' Uses a fixed 32-bit installer name whatever build was detected. The label is hidden on
    ''' 64-bit installs, so this handler is reachable only when the 64-bit DLL was not chosen.
    ''' </summary>
    Private Sub lblActiveX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblActiveX.Click
        If File.Exists(AppPath & "\ActiveX32.exe") Then
            Process.Start(Path.Combine(AppPath, "ActiveX32.exe"))
        Else
            MsgBox("Could not find ActiveX32.exe!")
        End If
    End Sub
    Private Sub lblGalriNexAssociationTool_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblGalriNexAssociationTool.Click
        If File.Exists(AppPath & "\" & FLAssocTool) Then
            Process.Start(Path.Combine(AppPath, FLAssocTool))
        Else
            MsgBox("Could not find " & FLAssocTool & "!")
        End If
    End Sub
    ''' <summary>
    ''' Copies the single Access 2010 database into a chosen folder and opens it. Cancelling the
    ''' picker does nothing.
    ''' </summary>
    Private Sub lblAccess2010_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblAccess2010.Click
        Dim SelFolder As New FolderBrowserDialog
        Dim SelectedFolder As String
        Dim DestinationFile As String
        Dim AllFilesOverWrite As Boolean = False
        SelFolder.Description = "Please select a folder to use for this example:"

        ' ShowDialog returns OK only when the user confirms a folder. Any other result ends the
        ' handler with nothing copied.
        If SelFolder.ShowDialog = Windows.Forms.DialogResult.OK Then
            SelectedFolder = SelFolder.SelectedPath
            Try
                DestinationFile = SelectedFolder & "\FL15-2010.mdb"
                If AllFilesOverWrite = False Then
                    If File.Exists(DestinationFile) Then
                        ' Answering No leaves the existing file untouched and exits. Answering Yes
                        ' lets CopyFile overwrite it, clearing a read-only flag first.
                        If MsgBox("File exists in this destination folder.  Do you wish to overwrite?", MsgBoxStyle.YesNo, "Sample Application") = MsgBoxResult.No Then Exit Sub
                        AllFilesOverWrite = True
                    End If
                End If
                If CopyFile(AppPath & "\Acc2010\FL15-2010.mdb", DestinationFile) = False Then
                    MsgBox("Could not copy files to specified folder!")
                    Exit Sub
                End If
                Dim SimpleApp As Process
                ' Opens the copied database through the shell's file association for its
                ' extension, not by starting a specific program.
                SimpleApp = Process.Start(SelectedFolder & "\FL15-2010.mdb")
            Catch ex As Exception
                ' Any exception in the block, including one from opening the copied file, ends up
                ' here with the same copy message.
                MsgBox("Could not copy file to specified folder!")
            End Try

        End If
    End Sub
    ''' <summary>
    ''' Same flow as the Access 2010 handler, but for the .accdb sample in the Acc2016 folder.
    ''' </summary>
    Private Sub lblAccess2016_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblAccess2016.Click
        Dim SelFolder As New FolderBrowserDialog
        Dim SelectedFolder As String
        Dim DestinationFile As String
        Dim AllFilesOverWrite As Boolean = False
        SelFolder.Description = "Please select a folder to use for this example:"

        If SelFolder.ShowDialog = Windows.Forms.DialogResult.OK Then
            SelectedFolder = SelFolder.SelectedPath
            Try
                DestinationFile = SelectedFolder & "\FL15-2016.accdb"
                If AllFilesOverWrite = False Then
                    If File.Exists(DestinationFile) Then
                        If MsgBox("File exists in this destination folder.  Do you wish to overwrite?", MsgBoxStyle.YesNo, "Sample Application") = MsgBoxResult.No Then Exit Sub
                        AllFilesOverWrite = True
                    End If
                End If
                If CopyFile(AppPath & "\Acc2016\FL15-2016.accdb", DestinationFile) = False Then
                    MsgBox("Could not copy files to specified folder!")
                    Exit Sub
                End If
                Dim SimpleApp As Process
                SimpleApp = Process.Start(SelectedFolder & "\FL15-2016.accdb")
            Catch ex As Exception
                MsgBox("Could not copy file to specified folder!")
            End Try

        End If
    End Sub
    ''' <summary>
    ''' Copies every top-level file of the vb6 sample folder into the chosen folder, then opens the
    ''' .vbp project there.
    ''' </summary>
    Private Sub lblVB6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblVB6.Click
        Dim SelFolder As New FolderBrowserDialog
        Dim SelectedFolder As String
        Dim SourceFile As String
        Dim DestinationFile As String
        Dim SourceFiles() As String
        Dim AllFilesOverWrite As Boolean = False
        SelFolder.Description = "Please select a folder to use for this example:"

        If SelFolder.ShowDialog = Windows.Forms.DialogResult.OK Then
            SelectedFolder = SelFolder.SelectedPath
            ' GetFiles returns only files directly inside the folder, not its subfolders, so this
            ' sample is copied as a flat set.
            SourceFiles = Directory.GetFiles(AppPath & "\vb6")
            Try
                For Each SourceFile In SourceFiles
                    DestinationFile = SelectedFolder & "\" & Path.GetFileName(SourceFile)
                    If AllFilesOverWrite = False Then
                        If File.Exists(DestinationFile) Then
                            ' The user is asked at most once: the first clash sets the flag, and
                            ' later clashes are overwritten without asking. Answering No exits
                            ' with the files already copied left in place. For example, if the
                            ' third file clashes, the first two have already been written.
                            If MsgBox("Files exist in this destination folder.  Do you wish to overwrite?", MsgBoxStyle.YesNo, "Sample Application") = MsgBoxResult.No Then Exit Sub
                            AllFilesOverWrite = True
                        End If
                    End If
                    ' Stops at the first failed copy and leaves the earlier files in the
                    ' destination.
                    If CopyFile(SourceFile, DestinationFile) = False Then
                        MsgBox("Could not copy files to specified folder!")
                        Exit Sub
                    End If
                Next
                Dim VB6App As Process
                ' The .vbp must be among the copied files. If Process.Start cannot open it, the
                ' Catch below reports a copy failure.
                VB6App = Process.Start(SelectedFolder & "\GalriNex.vbp")
            Catch ex As Exception
                MsgBox("Could not copy files to specified folder!")
            End Try

        End If
    End Sub
    ''' <summary>
    ''' Copies the VB.NET 2008 sample in two passes, top-level files and then the My Project
    ''' subfolder, because GetFiles does not recurse.
    ''' </summary>
    Private Sub lblVB2008_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblVB2008.Click
        Dim SelFolder As New FolderBrowserDialog
        Dim SelectedFolder As String
        Dim SourceFile As String
        Dim DestinationFile As String
        Dim SourceFiles() As String
        Dim AllFilesOverWrite As Boolean = False
        SelFolder.Description = "Please select a folder to use for this example:"

        If SelFolder.ShowDialog = Windows.Forms.DialogResult.OK Then
            SelectedFolder = SelFolder.SelectedPath
            SourceFiles = Directory.GetFiles(AppPath & "\VB_Net_2008")
            Try
                For Each SourceFile In SourceFiles
                    DestinationFile = SelectedFolder & "\" & Path.GetFileName(SourceFile)
                    If AllFilesOverWrite = False Then
                        If File.Exists(DestinationFile) Then
                            If MsgBox("Files exist in this destination folder.  Do you wish to overwrite?", MsgBoxStyle.YesNo, "Sample Application") = MsgBoxResult.No Then Exit Sub
                            AllFilesOverWrite = True
                        End If
                    End If
                    ' Builds the same destination path as DestinationFile above, so the prompt and
                    ' the copy refer to one file.
                    If CopyFile(SourceFile, SelectedFolder & "\" & Path.GetFileName(SourceFile)) = False Then
                        MsgBox("Could not copy files to specified folder!")
                        Exit Sub
                    End If
                Next
                ' The subfolder must exist before copying into it, because File.Copy does not
                ' create directories.
                If Directory.Exists(SelectedFolder & "\My Project") = False Then
                    Try
                        Directory.CreateDirectory(SelectedFolder & "\My Project")
                    Catch ex As Exception
                        MsgBox("Could not create My Project folder!")
                        Exit Sub
                    End Try
                End If

                ' Files in this second pass get no overwrite prompt, and CopyFile replaces any
                ' existing ones.
                SourceFiles = Directory.GetFiles(AppPath & "\VB_Net_2008\My Project")

                For Each SourceFile In SourceFiles

                    If CopyFile(SourceFile, SelectedFolder & "\My Project\" & Path.GetFileName(SourceFile)) = False Then
                        MsgBox("Could not copy files to specified folder!")
                        Exit Sub
                    End If
                Next

                Dim SimpleApp As Process
                ' Opens the copied project file with the program associated with .vbproj files.
                SimpleApp = Process.Start(SelectedFolder & "\Simple.vbproj")
            Catch ex As Exception
                MsgBox("Could not copy files to specified folder!")
            End Try

        End If
    End Sub
    ''' <summary>
    ''' Returns True when the copy succeeds and False on any exception from File.Copy, so callers
    ''' can report and stop on a Boolean instead of catching. An existing destination is always
    ''' overwritten.
    ''' </summary>
    Function CopyFile(ByVal SourceFile As String, ByVal DestinationFile As String) As Boolean
        If File.Exists(DestinationFile) Then
            Dim fInfo As FileInfo
            fInfo = New FileInfo(DestinationFile)
            ' File.Copy with overwrite throws on a read-only target, so the flag is cleared first.
            ' The mask keeps the other bits: ReadOnly plus Archive becomes Archive alone. This
            ' attribute step sits outside the Try, so its exceptions reach the caller's handler.
            If (fInfo.Attributes And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                fInfo.Attributes = fInfo.Attributes And Not FileAttributes.ReadOnly
            End If
        End If
        Try
            File.Copy(SourceFile, DestinationFile, True)
            CopyFile = True
        Catch ex As Exception
            ' The return value is set before Exit Function, and leaving through the end of the Try
            ' would return the same value.
            CopyFile = False
            Exit Function
        End Try
    End Function


    ''' <summary>
    ''' Same two-pass copy as the 2008 handler, reading from VB_NET_2012. On 64-bit installs this is
    ''' the only example label left visible.
    ''' </summary>
    Private Sub lblVB2012_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblVB2012.Click
        Dim SelFolder As New FolderBrowserDialog
        Dim SelectedFolder As String
        Dim SourceFile As String
        Dim DestinationFile As String
        Dim SourceFiles() As String
        Dim AllFilesOverWrite As Boolean = False
        SelFolder.Description = "Please select a folder to use for this example:"

        If SelFolder.ShowDialog = Windows.Forms.DialogResult.OK Then
            SelectedFolder = SelFolder.SelectedPath
            SourceFiles = Directory.GetFiles(AppPath & "\VB_NET_2012")
            Try
                For Each SourceFile In SourceFiles
                    DestinationFile = SelectedFolder & "\" & Path.GetFileName(SourceFile)
                    If AllFilesOverWrite = False Then
                        If File.Exists(DestinationFile) Then
                            If MsgBox("Files exist in this destination folder.  Do you wish to overwrite?", MsgBoxStyle.YesNo, "Sample Application") = MsgBoxResult.No Then Exit Sub
                            AllFilesOverWrite = True
                        End If
                    End If
                    If CopyFile(SourceFile, SelectedFolder & "\" & Path.GetFileName(SourceFile)) = False Then
                        MsgBox("Could not copy files to specified folder!")
                        Exit Sub
                    End If
                Next
                If Directory.Exists(SelectedFolder & "\My Project") = False Then
                    Try
                        Directory.CreateDirectory(SelectedFolder & "\My Project")
                    Catch ex As Exception
                        MsgBox("Could not create My Project folder!")
                        Exit Sub
                    End Try
                End If

                SourceFiles = Directory.GetFiles(AppPath & "\VB_NET_2012\My Project")

                For Each SourceFile In SourceFiles

                    If CopyFile(SourceFile, SelectedFolder & "\My Project\" & Path.GetFileName(SourceFile)) = False Then
                        MsgBox("Could not copy files to specified folder!")
                        Exit Sub
                    End If
                Next

                Dim SimpleApp As Process
                SimpleApp = Process.Start(SelectedFolder & "\Simple.vbproj")
            Catch ex As Exception
                MsgBox("Could not copy files to specified folder!")
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Same two-pass copy for the C# sample, except that the second pass uses the Properties
    ''' subfolder in place of My Project and the handler then opens the .csproj.
    ''' </summary>
    Private Sub lblCsharp2008_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblCsharp2008.Click
        Dim SelFolder As New FolderBrowserDialog
        Dim SelectedFolder As String
        Dim SourceFile As String
        Dim DestinationFile As String
        Dim SourceFiles() As String
        Dim AllFilesOverWrite As Boolean = False
        SelFolder.Description = "Please select a folder to use for this example:"

        If SelFolder.ShowDialog = Windows.Forms.DialogResult.OK Then
            SelectedFolder = SelFolder.SelectedPath
            SourceFiles = Directory.GetFiles(AppPath & "\C#_Net_2008")
            Try
                For Each SourceFile In SourceFiles
                    DestinationFile = SelectedFolder & "\" & Path.GetFileName(SourceFile)
                    If AllFilesOverWrite = False Then
                        If File.Exists(DestinationFile) Then
                            If MsgBox("Files exist in this destination folder.  Do you wish to overwrite?", MsgBoxStyle.YesNo, "Sample Application") = MsgBoxResult.No Then Exit Sub
                            AllFilesOverWrite = True
                        End If
                    End If
                    If CopyFile(SourceFile, SelectedFolder & "\" & Path.GetFileName(SourceFile)) = False Then
                        MsgBox("Could not copy files to specified folder!")
                        Exit Sub
                    End If
                Next
                ' Properties must exist before the second pass copies into it, for the same reason
                ' as My Project in the Visual Basic handlers.
                If Directory.Exists(SelectedFolder & "\Properties") = False Then
                    Try
                        Directory.CreateDirectory(SelectedFolder & "\Properties")
                    Catch ex As Exception
                        MsgBox("Could not create My Project folder!")
                        Exit Sub
                    End Try
                End If

                SourceFiles = Directory.GetFiles(AppPath & "\C#_Net_2008\Properties")

                For Each SourceFile In SourceFiles

                    If CopyFile(SourceFile, SelectedFolder & "\Properties\" & Path.GetFileName(SourceFile)) = False Then
                        MsgBox("Could not copy files to specified folder!")
                        Exit Sub
                    End If
                Next

                Dim SimpleApp As Process
                ' The project file name contains a space, and Process.Start treats the whole
                ' string as one file name, so no quoting is needed.
                SimpleApp = Process.Start(SelectedFolder & "\GalriNex Csharp.csproj")
            Catch ex As Exception
                MsgBox("Could not copy files to specified folder!")
            End Try

        End If
    End Sub
End Class
