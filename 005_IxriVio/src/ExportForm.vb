''' <summary>
''' Dialog that lets the user pick an export format and a destination file, then hides with OK or
''' Cancel so the caller can read its result. The constructor records whether the source is vector
''' and which folder to export to. On load, the format list is filled from numbered "export" entries
''' in the user settings, the entry matching the last export type is preselected, and the height and
''' line-width boxes are seeded from configuration. Picking a format rebuilds the target path from
''' that folder, the source file's base name and the format's extension. The folder button swaps the
''' folder but keeps the file name.
''' </summary>
Public Class ExportForm
    Private mIsVector As Boolean
    Private mExportPath As String
    ''' <summary>
    ''' List index selected on load. It stays 0 when no label matches the last export type, and the
    ''' last matching entry wins when several match.
    ''' </summary>
    Private UseThisListIndex As Integer = 0


    Public Sub New(ByVal IsVector As Boolean, ByVal ExportPath As String)
        MyBase.New()


        InitializeComponent()
        mIsVector = IsVector
        mExportPath = ExportPath
        ' The path needs a trailing backslash because it is joined directly to the file name
        ' later, e.g. "C:\out" becomes "C:\out\".
        If Not mExportPath.EndsWith("\") Then mExportPath &= "\"

    End Sub
    ''' <summary>
    ''' With this constructor mIsVector stays False, so only ToRaster entries are listed, and the
    ''' target path gets no folder part.
    ''' </summary>
    Public Sub New()
        MyBase.New()


        InitializeComponent()


    End Sub

    Private Sub FillFormatListFromINI(ByRef ThisList As ListBox)
        Dim tmp As String
        Dim ItemArray() As String
        ThisList.Items.Clear()
        ' Reading stops at the first empty or missing key, so a gap in the numbering hides every
        ' later entry.
        For i As Integer = 1 To 200 'Arbitrary Maximum number of export strings
            tmp = FLUser.ReadString("export" & i, "")
            If tmp = "" Then
                Exit For
            Else
                'Example entry to parse: ".bmp,ToRaster,.bmp"
                '                       "File Extension, Function Name, Label
                '                       Break up the comma-seperated string
                ItemArray = tmp.Split(",")
                ' Only entries with exactly three comma-separated fields are used; any other entry
                ' is skipped silently.
                If UBound(ItemArray) = 2 Then
                    If mIsVector Then
                        ThisList.Items.Add(New ExportTypesItem(ItemArray(0), ItemArray(1), ItemArray(2)))
                    Else
                        If LCase(ItemArray(1)) = "toraster" Then
                            ThisList.Items.Add(New ExportTypesItem(ItemArray(0), ItemArray(1), ItemArray(2)))
                        End If
                    End If
                    ' This repeats the add condition, so only an item just added can match; Count
                    ' - 1 is that item's index. The label is lowercased before it is compared.
                    If (mIsVector OrElse LCase(ItemArray(1)) = "toraster") AndAlso LCase(ItemArray(2)) = gVars.LastExportType Then
                        UseThisListIndex = ThisList.Items.Count - 1
                    End If

                End If
            End If
        Next
    End Sub

    Private Sub ExportForm_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        ' Pressing Enter closes the dialog with OK, the same as the OK button.
        If e.KeyCode = Keys.Enter Then Me.DialogResult = Windows.Forms.DialogResult.OK : Me.Hide()
    End Sub

    Private Sub ExportForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = frmMain.Icon
        Me.EnableGlass = gVars.UseWindowsGlassForForms
        Me.Text = "Select Export Type"
        Dim tmp As New Text.StringBuilder(100)
        Dim tmpLong As Integer

        Try
            btnOK.NotifyDefault(True)
            If gVars.LastExportType = "" Then
                gVars.LastExportType = ".bmp"
            End If
            FillFormatListFromINI(Me.lstFormat)
            ' With no usable entries, OK is disabled, the result is preset to Cancel and the rest
            ' of the setup is skipped.
            If lstFormat.Items.Count = 0 Then
                MsgboxA("There were no Export entries in your user settings!", Nothing, MsgBoxStyle.OkOnly)
                Me.btnOK.Enabled = False
                Me.DialogResult = Windows.Forms.DialogResult.Cancel
                Exit Sub
            End If

            ' Only the integer output of each configuration read is shown in the boxes.
            GetFLConfig(gChannel, 48, tmpLong, tmp)
            txtHeight.Text = tmpLong.ToString
            GetFLConfig(gChannel, 49, tmpLong, tmp)
            txtLineWidth.Text = tmpLong.ToString

            ' Setting the index raises SelectedIndexChanged, which fills txtTo.
            lstFormat.SelectedIndex = Me.UseThisListIndex

        Catch ex As Exception
            HandleError(True, ex, "", "ExportForm_Load")
        End Try

    End Sub
    Private Sub lstFormat_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstFormat.SelectedIndexChanged
        Dim lstbox As ListBox = sender
        Try

            If lstbox.SelectedIndex > -1 Then
                Dim tmp As ExportTypesItem
                tmp = lstbox.SelectedItem
                txtTo.Text = mExportPath & IO.Path.GetFileNameWithoutExtension(txtFrom.Text) & tmp.Ext
                ' The settings group is enabled only when a vector source is exported to a raster
                ' format.
                If mIsVector And tmp.IsRaster Then
                    grpSettings.Enabled = True
                Else
                    grpSettings.Enabled = False
                End If
            End If

        Catch ex As Exception
            HandleError(True, ex, "", "ExportForm.lstFormat_SelectedIndexChanged")
        End Try
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Hide()

    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    Private Sub GroupPanel1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles GroupPanel1.Paint
        Dim pen As New Pen(gVars.FormColors.ListBoxBorder)
        ' Draws a border one pixel outside the list box, in the panel's coordinates.
        e.Graphics.DrawRectangle(pen, lstFormat.Left - 1, lstFormat.Top - 1, lstFormat.Width + 1, lstFormat.Height + 1)
        pen.Dispose()
    End Sub

    Private Sub PanelEx1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PanelEx1.Click

    End Sub

    Private Sub btnFolder_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFolder.Click
        Dim FolderDlg As New FolderBrowserDialog
        FolderDlg.SelectedPath = System.IO.Path.GetDirectoryName(txtTo.Text)
        If FolderDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            txtTo.Text = FolderDlg.SelectedPath & "\" & System.IO.Path.GetFileName(txtTo.Text)
            ' Updates the stored folder so that later format changes build the path in the new
            ' folder.
            mExportPath = FolderDlg.SelectedPath & "\"
        End If
    End Sub

End Class
