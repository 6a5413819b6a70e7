''' <summary>
''' Shows a thumbnail of the file in CurrentFile in a small owned tool window. Setting CurrentFile
''' calls PreviewThisFile. On first use it builds the form, restores its bounds from the
''' "PreviewPos" user setting, and adds a picture box and a context menu. On every call it asks
''' GetDwgThumbNail for a bitmap handle and passes that handle to SizeBitmap. SizeBitmap copies the
''' handle into mOriginalBitmap, frees the handle and draws a copy that fits the picture box, or a
''' "No Preview" caption when no bitmap came back. A picture box resize redraws from mOriginalBitmap
''' without fetching again. Closing the form saves its bounds back to "PreviewPos". Double-click and
''' the View menu item pass the file to ViewFile.
''' </summary>
Public Class PreviewClass

    Private mCurFile As String
    ''' <summary>
    ''' A GDI bitmap handle returned by GetDwgThumbNail; SizeBitmap deletes it after copying it into
    ''' mOriginalBitmap.
    ''' </summary>
    Private mBMPHandle As IntPtr
    Private mBitmap As Bitmap
    Private mContextMenu As ContextMenu
    Private WithEvents mPictBox As PictureBox
    Private WithEvents mPrevForm As DummyForm
    ''' <summary>
    ''' The unscaled thumbnail kept so resizes can rescale it without fetching the file again.
    ''' </summary>
    Private mOriginalBitmap As Bitmap

    ''' <summary>
    ''' True only when the current file produced a bitmap; it decides between the scaled image and
    ''' the "No Preview" caption.
    ''' </summary>
    Private mIsRealBitmap As Boolean

    Public Sub New()

    End Sub

    Public Sub Close()

        If Not mPrevForm Is Nothing Then
            mPrevForm.Close()
        End If

    End Sub

    Public Property CurrentFile() As String
        Get
            Return mCurFile
        End Get

        Set(ByVal Value As String)
            mCurFile = Value
            PreviewThisFile()
        End Set
    End Property

    ''' <summary>
    ''' False when the form has never been created as well as when it is hidden.
    ''' </summary>
    Public ReadOnly Property IsVisible() As Boolean
        Get
            If Not mPrevForm Is Nothing Then
                If mPrevForm.Visible Then
                    Return True
                End If
            End If
            Return False
        End Get
    End Property
    Private Sub PreviewThisFile()

        Try
            Dim bFirstTime As Boolean
            Dim X As Integer, Y As Integer
            Dim Width As Integer, Height As Integer
            Dim PosText As String
            Dim PosParts() As String
            Dim ActiveBar As DevComponents.DotNetBar.Bar
            Dim Origin As Point


            DebugOutput("in PreviewThisFile")

            ' True only on the call that creates the form, so Show and BringToFront happen once.
            bFirstTime = False
            If mPrevForm Is Nothing Then
                mPrevForm = New DummyForm
                AddHandler mPrevForm.Closing, AddressOf Form_Closing
                With mPrevForm
                    .ShowInTaskbar = False
                    .Tag = "Preview"
                    .Text = "Preview"
                    .MinimizeBox = False
                    .MaximizeBox = False
                    .Owner = frmMain
                    .StartPosition = FormStartPosition.Manual
                    ' The default origin is the right edge of the active tab's bar in screen
                    ' coordinates, or the main form's client top-left when that bar is not found.
                    ActiveBar = frmMain.DotNetBarManager1.GetItemBar(frmMain.DotNetBarManager1.GetItem(gVars.ActiveTabName))
                    If Not ActiveBar Is Nothing Then
                        Origin = frmMain.PointToScreen(New Point(ActiveBar.Width, 0))
                    Else
                        Origin = frmMain.PointToScreen(New Point(0, 0))
                    End If
                    ' For example, an origin of (250,100) gives the default "250,100,200,180",
                    ' used when no saved value exists.
                    PosText = Origin.X & "," & Origin.Y & ",200,180"
                    PosText = FLUser.ReadString("PreviewPos", PosText)

                    PosParts = PosText.Split(","c)
                    ' A saved value without exactly four comma-separated parts is ignored, and the
                    ' form opens at its default manual location and size.
                    If PosParts.Length = 4 Then
                        ' Val reads the leading number, so text that is not numeric gives 0, which
                        ' the clamps below turn into position 0 and a minimum size of 20.
                        X = CInt(Val(PosParts(0)))
                        Y = CInt(Val(PosParts(1)))
                        Width = CInt(Val(PosParts(2)))
                        Height = CInt(Val(PosParts(3)))

                        If X < 0 Then X = 0
                        If Y < 0 Then Y = 0
                        If Width < 20 Then Width = 20
                        If Height < 20 Then Height = 20
                        With mPrevForm
                            .Location = New Point(X, Y)
                            .Size = New Size(Width, Height)
                        End With

                    End If

                    mPictBox = New PictureBox
                    With mPictBox
                        .Dock = DockStyle.Fill
                        .BackColor = Color.Black
                        .SizeMode = PictureBoxSizeMode.Normal
                        .BorderStyle = System.Windows.Forms.BorderStyle.None
                    End With
                    mPrevForm.Controls.Add(mPictBox)
                    AddHandler mPictBox.DoubleClick, AddressOf mPictBox_DoubleClick
                    AddHandler mPictBox.MouseDown, AddressOf mPictBox_MouseDown
                    AddHandler mPictBox.Resize, AddressOf mPictBox_Resize
                    CreateContextMenu()
                    bFirstTime = True
                End With
            End If
            ' Cleared before each fetch so a file with no thumbnail shows "No Preview" instead of
            ' the previous file's image.
            mIsRealBitmap = False
            DebugOutput("PreviewThisFile, before GetDwgThumbNail")
            mBMPHandle = GetDwgThumbNail(mCurFile, "")
            DebugOutput("PreviewThisFile, after GetDwgThumbNail")
            SizeBitmap(False)
            If bFirstTime Then
                mPrevForm.Show()
                mPrevForm.BringToFront()
                ' Returns focus to the directory panel when the files tab is active, so opening
                ' the preview does not take the keyboard away from it.
                If gVars.ActiveTabName = "tbFiles" Then
                    DirPanel.SetFocus()
                End If
            End If
            DebugOutput("finished PreviewThisFile")
        Catch ex As System.Exception
            HandleError(True, ex, "", "PreviewClass.PreviewThisFile")
        End Try
    End Sub

    Private Sub CreateContextMenu()

        mContextMenu = New ContextMenu()
        mContextMenu.MenuItems.Add("View", New EventHandler(AddressOf ViewMenu_Click))
        mContextMenu.MenuItems.Add("Close", New EventHandler(AddressOf CloseMenu_Click))

    End Sub

    Private Sub ViewMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        ViewFile(mCurFile, VT.M_ActiveX, NEW_WINDOW.NW_Decide, "")

    End Sub

    Private Sub CloseMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        mPrevForm.Close()

    End Sub

    Private Sub Form_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)

        Dim PosText As String

        ' Written as "X,Y,W,H", the same layout that PreviewThisFile splits and parses on the next
        ' open.
        PosText = mPrevForm.Location.X & "," & mPrevForm.Location.Y & "," & mPrevForm.Size.Width & "," & mPrevForm.Size.Height
        FLUser.WriteString("PreviewPos", PosText)

    End Sub

    Private Sub mPictBox_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        If e.Button = MouseButtons.Right Then
            ' The menu opens at the cursor, converted into the form's client coordinates.
            mContextMenu.Show(mPrevForm, mPrevForm.PointToClient(Cursor.Position))
        End If

    End Sub

    Private Sub mPictBox_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)

        ViewFile(mCurFile, VT.M_ActiveX, NEW_WINDOW.NW_Decide, "")

    End Sub

    Private Sub mPictBox_Resize(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Passing True rescales the image already loaded instead of reading a new handle.
        SizeBitmap(True)

    End Sub

    Private Sub SizeBitmap(ByVal Resize As Boolean)

        Dim tpx As Integer, tpy As Integer
        Dim sz As SizeF
        Dim aFont As Font
        Dim aBrush As Brush

        Try
            If Resize = False Then
                ' A zero handle leaves mOriginalBitmap untouched, but mIsRealBitmap is already
                ' False, so the old image is not shown.
                If mBMPHandle.Equals(IntPtr.Zero) = False Then
                    If Not mOriginalBitmap Is Nothing Then
                        mOriginalBitmap.Dispose()
                    End If
                    mOriginalBitmap = Image.FromHbitmap(mBMPHandle)
                    ' Image.FromHbitmap copies the pixels, so the GDI handle can be deleted
                    ' straight away.
                    DeleteObject(mBMPHandle)
                    If Not mOriginalBitmap Is Nothing Then
                        mIsRealBitmap = True
                    End If

                End If
            End If

            If Not mBitmap Is Nothing Then
                mBitmap.Dispose()
            End If

            ' This compares the scale ratio on each axis. For example, 400x300 in a 200x200
            ' box gives ratios 2 versus 1.5, so it becomes 200 x CInt(200*0.75) = 200x150. A
            ' 300x400 original becomes 150x200.
            If mIsRealBitmap Then

                'keep the aspect ratio
                If (mOriginalBitmap.Width > mPictBox.Width Or mOriginalBitmap.Height > mPictBox.Height) Then
                    'It's bigger... scale it down uniformly
                    If (mOriginalBitmap.Width / mPictBox.Width > mOriginalBitmap.Height / mPictBox.Height) Then
                        'Width is the limiting factor
                        Dim bmp As New Bitmap(mPictBox.Width, CInt(mPictBox.Width * (mOriginalBitmap.Height / mOriginalBitmap.Width)))
                        Dim graph As Graphics = Graphics.FromImage(bmp)

                        ' Drawing into the target rectangle does the scaling; for example, 400x300
                        ' into 200x150 halves both axes.
                        graph.DrawImage(mOriginalBitmap, 0, 0, bmp.Width, bmp.Height)
                        graph.Dispose()
                        mBitmap = bmp
                    Else
                        'Height is the limiting factor
                        Dim bmp As New Bitmap(CInt(mPictBox.Height * (mOriginalBitmap.Width / mOriginalBitmap.Height)), mPictBox.Height)
                        Dim graph As Graphics = Graphics.FromImage(bmp)

                        graph.DrawImage(mOriginalBitmap, 0, 0, bmp.Width, bmp.Height)
                        graph.Dispose()
                        mBitmap = bmp
                    End If

                Else
                    'It's smaller, don't scale, just center
                    Dim bmp As New Bitmap(mOriginalBitmap.Width, mOriginalBitmap.Height)
                    ' Even at original size a separate copy is made, so mBitmap can be disposed on
                    ' the next call without affecting mOriginalBitmap.
                    Dim graph As Graphics = Graphics.FromImage(bmp)

                    graph.DrawImage(mOriginalBitmap, 0, 0, bmp.Width, bmp.Height)
                    graph.Dispose()
                    mBitmap = bmp
                End If

            Else
                ' A zero-width or zero-height picture box makes this constructor throw, and the
                ' catch below reports it.
                mBitmap = New Bitmap(mPictBox.Width, mPictBox.Height)
                With Graphics.FromImage(mBitmap)
                    .Clear(Color.Black)
                    aFont = New Font("Arial", 12, FontStyle.Bold)
                    sz = New SizeF
                    sz = .MeasureString("No Preview", aFont)
                    ' Centers the caption horizontally; for example, a 200-pixel box and
                    ' 90-pixel-wide text give tpx = 55. Vertical centering uses the font's line
                    ' height.
                    tpx = CInt((mPictBox.Width - sz.Width) / 2)
                    tpy = CInt((mPictBox.Height - aFont.Height) / 2)
                    aBrush = New SolidBrush(Color.White)
                    .DrawString("No Preview", aFont, aBrush, tpx, tpy)
                    aBrush.Dispose()
                    aFont.Dispose()
                    .Dispose()
                End With
            End If

            mPictBox.Image = mBitmap

        Catch ex As System.Exception
            HandleError(True, ex, "", "PreviewClass.SizeBitmap")
        End Try

    End Sub

End Class
