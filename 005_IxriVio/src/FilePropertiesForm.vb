''' <summary>
''' Shows a file's name, full path, type, size, last-write time and four attribute flags, and lets
''' the user change those flags. The path arrives through the form's Tag, which must be set before
''' the form is first activated. The first Activated event copies the Tag into FileName and fills
''' the labels and check boxes, and later activations leave them alone. ButtonX1 writes the checked
''' flags back to the file and closes the form, while ButtonX2 closes it without writing. Exceptions
''' in either step are passed to HandleError.
''' </summary>
Public Class FilePropertiesForm
    Private FileName As String
    ''' <summary>
    ''' Guards the one-time fill so that reactivating the form does not overwrite check boxes the
    ''' user has already changed.
    ''' </summary>
    Dim FirstActivate As Boolean = True
    Private Sub FilePropertiesForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Icon = frmMain.Icon
        Me.EnableGlass = gVars.UseWindowsGlassForForms
    End Sub

    Private Sub FilePropertiesForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        If FirstActivate = True Then
            Try
                ' Cleared before any file access, so a failure below is reported once and not
                ' repeated on each later activation.
                FirstActivate = False
                FileName = CStr(Me.Tag)
                lblFileName.Text = System.IO.Path.GetFileName(FileName)
                ' GetFullPath resolves a relative Tag against the current directory, so "a.txt"
                ' becomes that directory's path followed by "\a.txt".
                lblLocation.Text = System.IO.Path.GetFullPath(FileName)
                Dim FT_Info As File_Type_Info = GetFileTypeInfo(FileName)
                lblType.Text = FT_Info.DisplayString
                ' FileLen gives the size in bytes, and it is shown as a bare number with no unit.
                lblSize.Text = FileLen(FileName).ToString
                lblModified.Text = System.IO.File.GetLastWriteTime(FileName).ToString

                chkReadOnly.Checked = False
                chkHidden.Checked = False
                chkArchive.Checked = False
                chkSystem.Checked = False

                ' ANDing the attributes with one flag keeps only that bit, so the result equals
                ' the flag exactly when it is set, whatever other bits are present.
                If (System.IO.File.GetAttributes(FileName) And System.IO.FileAttributes.ReadOnly) = System.IO.FileAttributes.ReadOnly Then
                    chkReadOnly.Checked = True
                End If
                If (System.IO.File.GetAttributes(FileName) And System.IO.FileAttributes.Hidden) = System.IO.FileAttributes.Hidden Then
                    chkHidden.Checked = True
                End If
                If (System.IO.File.GetAttributes(FileName) And System.IO.FileAttributes.Archive) = System.IO.FileAttributes.Archive Then
                    chkArchive.Checked = True
                End If
                If (System.IO.File.GetAttributes(FileName) And System.IO.FileAttributes.System) = System.IO.FileAttributes.System Then
                    chkSystem.Checked = True
                End If


            Catch ex As Exception
                HandleError(True, ex, "", "FilePropertiesForm.Activated")
            End Try

        End If
    End Sub

    Private Sub ButtonX1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonX1.Click
        Try
            ' Each flag is read fresh, then set with OR or cleared with AND NOT, so attribute bits
            ' this form does not show are kept.
            If chkReadOnly.Checked Then
                System.IO.File.SetAttributes(FileName, System.IO.File.GetAttributes(FileName) Or System.IO.FileAttributes.ReadOnly)
            Else
                System.IO.File.SetAttributes(FileName, System.IO.File.GetAttributes(FileName) And Not System.IO.FileAttributes.ReadOnly)
            End If
            If chkHidden.Checked Then
                System.IO.File.SetAttributes(FileName, System.IO.File.GetAttributes(FileName) Or System.IO.FileAttributes.Hidden)
            Else
                System.IO.File.SetAttributes(FileName, System.IO.File.GetAttributes(FileName) And Not System.IO.FileAttributes.Hidden)
            End If
            If chkArchive.Checked Then
                System.IO.File.SetAttributes(FileName, System.IO.File.GetAttributes(FileName) Or System.IO.FileAttributes.Archive)
            Else
                System.IO.File.SetAttributes(FileName, System.IO.File.GetAttributes(FileName) And Not System.IO.FileAttributes.Archive)
            End If
            If chkSystem.Checked Then
                System.IO.File.SetAttributes(FileName, System.IO.File.GetAttributes(FileName) Or System.IO.FileAttributes.System)
            End If
            ' Reached only after every write succeeds, so the form stays open when an exception is
            ' handled.
            Me.Close()
        Catch ex As Exception
            HandleError(True, ex, "", "FilePropertiesForm.ButtonX1_Click")
        End Try
    End Sub

    Private Sub ButtonX2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonX2.Click
        Me.Close()
    End Sub
End Class
