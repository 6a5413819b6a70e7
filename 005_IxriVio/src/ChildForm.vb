''' <summary>
''' MDI child window that hosts one drawing channel. It looks the channel up from FL_Wind_Collection
''' when first needed and caches it. On resize, it sizes the drawing to the client area right away
''' when tabs are off or it is the active child. Otherwise it sets a flag so Activated does the
''' sizing. Activated makes the channel current, posts a change-channel message and, after the first
''' activation, syncs the current file and file list. Closing releases the channel unless the app is
''' shutting down or the form is tagged for a forced close.
''' </summary>
Public Class ChildForm

    ''' <summary>
    ''' Zero means the channel has not been found yet. Each handler retries the lookup while it is
    ''' zero and acts only on positive values.
    ''' </summary>
    Private mMyFLChannel As Integer

    ''' <summary>
    ''' Set when a resize was deferred because this child was not the active tab, and cleared once
    ''' the drawing has been sized.
    ''' </summary>
    Private NeedToResizeOnActivate As Boolean
    Private FirstSize As Boolean
    ''' <summary>
    ''' Stays True until the end of the first Activated call, so the first activation skips the
    ''' file-list sync.
    ''' </summary>
    Dim FirstActivate As Boolean = True

    Private Sub ChildForm_MaximumSizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.MaximumSizeChanged

    End Sub

    Private Sub ChildForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

        DebugOutput("In Window Resize: " & Me.Handle.ToString & ", gVars.UseMDITabs = " & gVars.UseMDITabs)

        Dim WindID As IntPtr
        Try
            If IsNothing(Me.ParentForm) = False Then
                ' With MDI tabs enabled, only the active child is sized immediately, and the
                ' others are flagged for sizing on activation.
                If gVars.UseMDITabs = False Or Me.ParentForm.ActiveMdiChild Is Me Then
                    If mMyFLChannel = 0 Then mMyFLChannel = FL_Wind_Collection.ChannelForThisForm(Me)
                    DebugOutput("mMyFLChannel = " & mMyFLChannel)
                    If mMyFLChannel > 0 Then
                        DebugOutput("Resizing FL: " & mMyFLChannel)

                        ' The drawing is placed at 0,0 and given the full client area, so it
                        ' tracks every size change.
                        DwgWindowSize(mMyFLChannel, 0, 0, Me.ClientSize.Width, Me.ClientSize.Height)
                        NeedToResizeOnActivate = False

                    End If

                Else
                    NeedToResizeOnActivate = True
                    ' WindID is used only for the debug output below.
                    WindID = FL_Wind_Collection.HandleForThisWindow(Me.Handle)
                    DebugOutput("Need to Resize on Activate: " & Me.Handle.ToString & " - WindowHandle = " & WindID.ToString)
                End If
            Else
                DebugOutput(Me.Handle.ToString & " - Me.ParentForm = Nothing")
            End If
        Catch ex As Exception
            Call HandleError(True, ex, "", "ChildForm_Resize")
        End Try
    End Sub

    Private Sub ChildForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Icon = frmMain.Icon
        Me.EnableGlass = gVars.UseWindowsGlassForForms
    End Sub

    Private Sub ChildForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

    End Sub

    Private Sub ChildForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

        Try
            If Me.Tag IsNot "OverLook" Then

                If mMyFLChannel = 0 Then mMyFLChannel = FL_Wind_Collection.ChannelForThisForm(Me)
                DebugOutput("ChildForm_Activated: " & Me.Handle.ToString & " - mMyFLChannel =  " & mMyFLChannel)
                If mMyFLChannel > 0 Then
                    ' Makes this channel the program-wide current one before the message is
                    ' posted.
                    gChannel = mMyFLChannel
                    If NeedToResizeOnActivate Then
                        DwgWindowSize(mMyFLChannel, 0, 0, Me.ClientSize.Width, Me.ClientSize.Height)
                        NeedToResizeOnActivate = False
                    End If
                    If FirstActivate Then
                        PostMessage(MsgWindow.Handle, MessageWindowClass.MSG_TYPE.FL_ChangeChannel, New IntPtr(mMyFLChannel), IntPtr.Zero)
                    Else
                        PostMessage(MsgWindow.Handle, MessageWindowClass.MSG_TYPE.FL_ChangeChannel, New IntPtr(mMyFLChannel), IntPtr.Zero)
                    End If
                    DebugOutput("FirstActivate = " & FirstActivate)

                    ' The sync runs only after the first activation, with a file open and
                    ' navigation updates not suspended.
                    If FirstActivate = False And gVars.CurrentFile <> "" And gVars.DisableNavUpdateUntilViewFinished = False Then
                        Dim DrawName As New Text.StringBuilder(256)
                        GetDwgName(mMyFLChannel, DrawName)
                        DebugOutput("ChildForm_Activated: " & Me.Handle.ToString & " - DirPanel.FullPath " & DrawName.ToString)

                        ' The drawing name is stored lower-cased.
                        gVars.CurrentFile = LCase(DrawName.ToString)
                        SetFileListToThisChannel(mMyFLChannel)
                    End If
                End If
            End If

            ' Cleared even when no channel was found, so every later activation counts as a
            ' repeat.
            FirstActivate = False

        Catch ex As Exception
            Call HandleError(True, ex, "", "ChildForm_Activated")
        End Try
    End Sub

    Private Sub ChildForm_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        DebugOutput("ChildForm_MouseDown: " & e.X)
    End Sub

    Private Sub ChildForm_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged

        DebugOutput("ChildForm_SizeChanged - Test")
    End Sub

    Private Sub ChildForm_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        Try
            ' During application shutdown the channel is left alone.
            If gVars.AppIsClosed Then Exit Sub
            If Not (Me.Tag Is Nothing) AndAlso Me.Tag Is "ForcedClose" Then Exit Sub
            If mMyFLChannel = 0 Then mMyFLChannel = FL_Wind_Collection.ChannelForThisForm(Me)

            ' The channel is released only when one was found for this form.
            If mMyFLChannel > 0 Then FL_Wind_Collection.CloseWindow(mMyFLChannel, False)
        Catch ex As Exception
            Call HandleError(True, ex, "", "ChildForm_Closed")
        End Try
    End Sub

    Private Sub ChildForm_MinimumSizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.MinimumSizeChanged
    End Sub

    Private Sub ChildForm_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.TextChanged
        ' Any title change refreshes the main window's text.
        frmMain.UpdateFormText()
    End Sub


End Class
