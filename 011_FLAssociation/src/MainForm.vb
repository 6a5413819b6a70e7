Public Class MainForm

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        'Save stuff, set registry entries:
        Dim MySelectExts(-1) As String
        Dim kndx As Integer

        ' All Users writes to LOCAL_MACHINE, so without admin rights this returns before any
        ' registry value is changed.
        If frmMain.chkAllUsers.Checked Then
            If Not AdminCheckClass.IsRunningAsAdmin Then
                ShowMessage("You must run this application as Administrator to set associations for All Users!")
                Return
            Else
                FLReg.RegistryLocation = "LOCAL_MACHINE"
            End If
        Else
            FLReg.RegistryLocation = "CURRENT_USER"
        End If

        For m As Integer = 0 To List1.Items.Count - 1

            'Is it marked with a check?
            If List1.GetItemChecked(m) Then
                kndx = FindIndexInMainList(CType(List1.Items(m), EXT_INFO).Extension)

                If kndx > -1 Then  'Is it in the master list?
                    MainExtList(kndx).Selected = True  'If so, mark it for selection.
                End If
            End If
        Next

        Dim ExtraExts() As String
        ExtraExts = txtExtraFormats.Text.Split(","c)

        For Each ExtraExt As String In ExtraExts
            ExtraExt = Trim(ExtraExt)
            ' Doubled or trailing commas give empty entries, which are skipped here.
            If ExtraExt <> "" Then 'Eliminates any zero length entries
                ' Spaces around an entry are trimmed; " gtx" becomes ".gtx".
                If Not ExtraExt.StartsWith(".") Then ExtraExt = "." & ExtraExt

                kndx = FindIndexInMainList(ExtraExt)

                If kndx > -1 Then  'Is it in the master list?
                    MainExtList(kndx).Selected = True  'If so, mark it for selection.
                Else
                    'Nope, we don't have this one - ADD
                    ReDim Preserve MainExtList(UBound(MainExtList) + 1)
                    MainExtList(UBound(MainExtList)).Extension = ExtraExt
                    MainExtList(UBound(MainExtList)).InListBox = False
                    MainExtList(UBound(MainExtList)).PrevAssoc = False
                    MainExtList(UBound(MainExtList)).Selected = True
                End If
            End If
        Next

        Dim ListToSave() As String
        ' Starts empty, so with nothing selected an empty list is still written for the class.
        ReDim ListToSave(-1)

        'Write the list of selected extensions into the registry
        For n As Integer = 0 To MainExtList.Length - 1

            ' Only extensions that were associated before and are now unselected get removed; ones
            ' never associated and left unchecked are not touched.
            If MainExtList(n).PrevAssoc And Not MainExtList(n).Selected Then
                ' The user must have previously associated this extension and since unselected it...
                ' ... so we need to remove the association.

                FLReg.RemoveGalriNexAssociation(MainExtList(n).Extension, MyEXEPath)
            Else
                If MainExtList(n).Selected Then
                    'They selected this one...
                    'So add to the association list:
                    ReDim Preserve ListToSave(UBound(ListToSave) + 1)
                    ListToSave(UBound(ListToSave)) = MainExtList(n).Extension

                    'And associate with GalriNex
                    FLReg.AddGalriNexAssossiation(MainExtList(n).Extension, MyEXEPath)
                End If
            End If
        Next

        ' Read before the class is created and set as current below, so the demo check compares
        ' against the class that was current before this run.
        Dim previousFLAppClassName As String = FLReg.GetCurFLAppClassName

        'Create the GalriNex Application Class
        FLReg.CreateGalriNexAppClass(MyClassName, MyEXEPath)

        'Write the Class with the extension list for this version of GalriNex
        FLReg.WriteGalriNexFileAssociationList(ListToSave, MyClassName)

        ' Class names are compared case-insensitively, and a demo claims the current slot only
        ' when it does not already hold it.
        If IsDemo Then
            'We're running as a Demo.  Changes to the "current" version's settings will not be copied to the demo.

            If LCase(previousFLAppClassName) <> LCase(MyClassName) Then
                'We're running as a Demo, NOT already the current class in the reg
                FLReg.SetThisFLClassAsCurrent(MyClassName, True)
            End If
        Else
            'Not a demo, so...
            'Remove the legacy GalriNex version entry, if any.

            FLReg.RemoveOldFLVersionEntry()
            FLReg.SetThisFLClassAsCurrent(MyClassName, False)
        End If

        ' Runs after every registry write so the shell picks up the whole set of changes.
        FLReg.NotifySystemThatAssociationChanged()

        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim tmpstr As String = "Making a file type association in Windows will cause GalriNex to be launched "
        tmpstr = tmpstr & "when you double-click on this type of file in either Windows Explorer, "
        tmpstr = tmpstr & "or as an attachment in your mail program."

        Label1.Text = tmpstr

        Label2.Text = "Typical File Types: (check to add association, uncheck to remove association)"

        Label3.Text = "Addtional File Types: (enter file extensions, comma delimited, eg: '.gtx,.hpg')"
    End Sub

    Private Sub GroupPanel1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles GroupPanel1.Click

    End Sub

    Private Sub GroupPanel1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles GroupPanel1.Paint
        Try
            Dim myPen As New Pen(FormColors.ListBoxBorder)

            ' List1 has no border; this draws one pixel outside it, from Left-1 to Left+Width.
            e.Graphics.DrawRectangle(myPen, List1.Left - 1, List1.Top - 1, List1.Width + 1, List1.Height + 1)

            myPen.Dispose()
        Catch ex As Exception
            HandleError(True, ex, "", "pnlAccuracy_Paint")
        End Try
    End Sub
End Class
