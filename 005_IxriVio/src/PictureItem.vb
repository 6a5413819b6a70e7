' Builds one thumbnail tile: a panel that holds a picture box and, under it, a label showing the
' file name, shortened to fit. The constructor sizes and places the three controls from a bitmap
' size. It also wires the picture box's mouse events to handlers that raise this class's own
' events with the item as sender. Setting BitmapSize repeats the same layout and then reassigns
' FileName, so the label text is measured again for the new width. Selected and OutOfDate only
' change colours and borders, and Dispose releases the three controls.
Option Strict On
Option Explicit On

Public Class PictureItem

#Region "Class Level Variables"

    Private mPictureBox As System.Windows.Forms.PictureBox
    Private mFileLabel As System.Windows.Forms.Label 'label to hold the file name
    Private mPanel As System.Windows.Forms.Panel
    ''' <summary>
    ''' Holds the full value as given, while the label shows only the part that Path.GetFileName
    ''' returns.
    ''' </summary>
    Private mFileName As String
    ''' <summary>
    ''' Kept in step with mPanel.Visible by the Visible setter, and read back from here rather than
    ''' from the panel.
    ''' </summary>
    Private mVisible As Boolean
    Private mSelected As Boolean
    Private mOutOfDate As Boolean
    Private mFileTypeSupported As Boolean
    ''' <summary>
    ''' Only stored and returned, and nothing in this class reads it.
    ''' </summary>
    Private mListIndex As Integer
    ''' <summary>
    ''' Source for all layout sizes, both in the constructor and in the BitmapSize setter.
    ''' </summary>
    Private mBitmapSize As System.Drawing.Size

#Region "Events"

    Public Event DoubleClick(ByVal sender As Object)
    ''' <summary>
    ''' VirtualKey is VK_SHIFT, VK_CONTROL, VK_RIGHT_CLICK or 0, chosen in mPictureBox_MouseDown.
    ''' </summary>
    Public Event Click(ByVal sender As Object, ByVal VirtualKey As Integer) 'this event is used for all types of "clicking..."
    Public Event RightClick(ByVal sender As Object)
    Public Event MouseEnter(ByVal sender As Object)
    Public Event MouseLeave(ByVal sender As Object)
    Public Event MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Event MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

#End Region

    ''' <summary>
    ''' Win32 GetKeyState sets the high bit of the returned Short while the key is down, so a down
    ''' key gives a negative value.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("user32.dll", EntryPoint:="GetKeyState")>
    Private Shared Function GetKeyState(ByVal nVirtKey As Integer) As Short
    End Function

    Private Const VK_SHIFT As Integer = &H10S
    Private Const VK_CONTROL As Integer = &H11S
    Private Const VK_MENU As Integer = &H12S
    ''' <summary>
    ''' Not a Windows key code; it marks a right-button press without Shift or Control when passed
    ''' through Click.
    ''' </summary>
    Private Const VK_RIGHT_CLICK As Integer = 9999

#End Region

    ''' <summary>
    ''' Worked layout for a 100x80 bitmap: picture box at (4,4) sized 100x80, label top 4+80+5=89
    ''' sized 100x15, panel 112 wide and 89+15+7=111 high. Any exception goes to HandleError instead
    ''' of reaching the caller.
    ''' </summary>
    Public Sub New(ByVal BitmapWidth As Integer, ByVal BitmapHeight As Integer)
        Try
            mPanel = New System.Windows.Forms.Panel
            mFileLabel = New System.Windows.Forms.Label
            mPictureBox = New System.Windows.Forms.PictureBox

            mPanel.Controls.Add(mFileLabel) 'add the file label to the panel
            mPanel.Controls.Add(mPictureBox) 'add the picturebox to the panel

            mBitmapSize.Width = BitmapWidth
            mBitmapSize.Height = BitmapHeight

            mPictureBox.Location = New System.Drawing.Point(4, 4)
            mPictureBox.Size = New System.Drawing.Size(BitmapWidth, BitmapHeight)
            ' Normal mode draws the image from the top-left corner without scaling, so a larger
            ' image is clipped to the box.
            mPictureBox.SizeMode = PictureBoxSizeMode.Normal

            mFileLabel.Location = New System.Drawing.Point(2, mPictureBox.Top + mPictureBox.Height + 5)
            mFileLabel.Size = New System.Drawing.Size(BitmapWidth, 15)
            mFileLabel.TextAlign = ContentAlignment.MiddleCenter

            mPanel.Size = New System.Drawing.Size(BitmapWidth + 12, mFileLabel.Top + mFileLabel.Height + 7)

            AddHandler mPictureBox.DoubleClick, AddressOf mPictureBox_DoubleClick
            AddHandler mPictureBox.MouseEnter, AddressOf mPictureBox_MouseEnter
            AddHandler mPictureBox.MouseLeave, AddressOf mPictureBox_MouseLeave
            AddHandler mPictureBox.MouseDown, AddressOf mPictureBox_MouseDown
            AddHandler mPictureBox.MouseUp, AddressOf mPictureBox_MouseUp
            AddHandler mPictureBox.MouseMove, AddressOf mPictureBox_MouseMove
        Catch ex As Exception
            HandleError(True, ex, "", "PictureItem.New")
        End Try
    End Sub

    Public Property ListIndex() As Integer
        Get
            Return mListIndex
        End Get
        Set(ByVal Value As Integer)
            mListIndex = Value
        End Set
    End Property

    Public Property BitmapSize() As Drawing.Size
        Get
            Return mBitmapSize
        End Get
        Set(ByVal Value As Drawing.Size)
            Try
                ' The layout is redone only when the width or height actually changes, because
                ' Size.Equals compares both.
                If mBitmapSize.Equals(Value) = False Then
                    mBitmapSize = Value

                    mPictureBox.Location = New System.Drawing.Point(4, 4)
                    mPictureBox.Size = New System.Drawing.Size(mBitmapSize.Width, mBitmapSize.Height)

                    mFileLabel.Location = New System.Drawing.Point(2, mPictureBox.Top + mPictureBox.Height + 5)
                    mFileLabel.Size = New System.Drawing.Size(mBitmapSize.Width, 15)

                    mPanel.Size = New System.Drawing.Size(mBitmapSize.Width + 12, mFileLabel.Top + mFileLabel.Height + 7)

                    ' Reassigning the same name makes the setter fit the label text to the new
                    ' label width.
                    FileName = mFileName
                End If
            Catch ex As Exception
                HandleError(True, ex, "", "PictureItem.BitmapSize.Set")
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Write-only, so the image is handed to the picture box and this class keeps no reference of
    ''' its own.
    ''' </summary>
    Public WriteOnly Property Image() As System.Drawing.Image
        Set(ByVal Value As System.Drawing.Image)
            mPictureBox.Image = Value
        End Set
    End Property

    Public Property FileName() As String
        Get
            Return mFileName
        End Get
        Set(ByVal Value As String)
            Try
                mFileName = Value

                Dim LabelSize As System.Drawing.Size
                ' The directory is stripped, so only the file name is measured and shown.
                Dim ShortName As String = System.IO.Path.GetFileName(mFileName)
                LabelSize = TextMeasurer.MeasureString(ShortName, mFileLabel.Font)

                'the string was too long for the label, shorten it
                If LabelSize.Width > mFileLabel.Width Then
                    ' Estimates an average character width, rounded to a whole number by CInt.
                    ' Example: a 20-character name measuring 160 wide gives CharSize 8.
                    Dim CharSize As Single = CInt(LabelSize.Width / ShortName.Length)
                    ' Drops roughly enough characters to remove the overflow, plus one more.
                    ' Example: label width 100, so 20 - 60/8 - 1 = 11.5, and CInt rounds to even,
                    ' giving 12 characters before "...".
                    Dim EndCharIndex As Integer = CInt(ShortName.Length - (LabelSize.Width - mFileLabel.Width) / CharSize - 1.0F)

                    mFileLabel.Text = ShortName.Substring(0, EndCharIndex) + "..."
                Else
                    mFileLabel.Text = ShortName
                End If
            Catch ex As Exception
                HandleError(True, ex, "", "PictureItem.FileName.Set")
            End Try
        End Set
    End Property

    Public Property Visible() As Boolean
        Get
            Return mVisible
        End Get
        Set(ByVal Value As Boolean)
            Try
                mVisible = Value
                ' The whole tile, picture and label together, is shown or hidden through the
                ' panel.
                mPanel.Visible = mVisible
            Catch ex As Exception
                HandleError(True, ex, "", "PictureItem.Visible.Set")
            End Try
        End Set
    End Property

    Public ReadOnly Property PictureBox() As System.Windows.Forms.PictureBox
        Get
            Return mPictureBox
        End Get
    End Property

    Public ReadOnly Property Panel() As System.Windows.Forms.Panel
        Get
            Return mPanel
        End Get
    End Property

    Public WriteOnly Property Location() As System.Drawing.Point
        Set(ByVal Value As System.Drawing.Point)
            mPanel.Location = Value
        End Set
    End Property

    Public WriteOnly Property ContextMenu() As System.Windows.Forms.ContextMenu
        Set(ByVal Value As System.Windows.Forms.ContextMenu)
            mPictureBox.ContextMenu = Value
        End Set
    End Property

    ''' <summary>
    ''' Reports the panel size, which includes the margins and the label, so the 100x80 example
    ''' gives 112x111.
    ''' </summary>
    Public ReadOnly Property Height() As Integer
        Get
            Return mPanel.Height
        End Get
    End Property

    Public ReadOnly Property Width() As Integer
        Get
            Return mPanel.Width
        End Get
    End Property

    Public Property Selected() As Boolean
        Get
            Return mSelected
        End Get
        Set(ByVal Value As Boolean)
            mSelected = Value

            ' A selected tile gets a sunken border on a yellow background, and deselecting removes
            ' the border and makes the background transparent.
            If mSelected = True Then
                mPanel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
                mPanel.BackColor = Color.Yellow
            Else
                mPanel.BorderStyle = System.Windows.Forms.BorderStyle.None
                mPanel.BackColor = Color.Transparent
            End If
        End Set
    End Property

    Public Property OutOfDate() As Boolean
        Get
            Return mOutOfDate
        End Get
        Set(ByVal Value As Boolean)
            mOutOfDate = Value

            ' Marks the file name in red while the flag is set.
            If mOutOfDate = True Then
                mFileLabel.ForeColor = Color.Red
            Else
                mFileLabel.ForeColor = Color.Black
            End If
        End Set
    End Property

    Public Property FileTypeSupported() As Boolean
        Get
            Return mFileTypeSupported
        End Get
        Set(ByVal Value As Boolean)
            ' Only stored, with no effect on how the tile looks.
            mFileTypeSupported = Value
        End Set
    End Property

    ''' <summary>
    ''' Disposes the child controls first and the panel last, and the item should not be used after
    ''' this call.
    ''' </summary>
    Public Sub Dispose()
        mFileLabel.Dispose()
        mPictureBox.Dispose()
        mPanel.Dispose()
    End Sub

    ''' <summary>
    ''' MouseDown is raised only for the left button, but Click is raised for every button. The
    ''' order of checks is Shift, then Control, then right button, then 0, so Shift with a
    ''' right-click reports VK_SHIFT.
    ''' </summary>
    Private Sub mPictureBox_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = System.Windows.Forms.MouseButtons.Left Then 'the left mouse button was pressed...send the event...
            RaiseEvent MouseDown(Me, e)
        End If

        'you have to "dump" the first result from GetKeyState, otherwise the last call
        'is used as the result
        GetKeyState(VK_SHIFT)

        ' A negative result means the key is held down during this click.
        If GetKeyState(VK_SHIFT) < 0 Then
            RaiseEvent Click(Me, VK_SHIFT)
        ElseIf GetKeyState(VK_CONTROL) < 0 Then
            RaiseEvent Click(Me, VK_CONTROL)
        ElseIf e.Button = System.Windows.Forms.MouseButtons.Right Then
            RaiseEvent Click(Me, VK_RIGHT_CLICK)
        Else
            RaiseEvent Click(Me, 0)
        End If
    End Sub

    Private Sub mPictureBox_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    End Sub

    ''' <summary>
    ''' Movement is forwarded only while the left button is held, so moves with no button pressed
    ''' are not reported.
    ''' </summary>
    Private Sub mPictureBox_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = System.Windows.Forms.MouseButtons.Left Then 'the left mouse button was pressed...
            RaiseEvent MouseMove(Me, e)
        End If
    End Sub

    ''' <summary>
    ''' This and the enter and leave handlers pass Me rather than the picture box, so listeners
    ''' receive the PictureItem itself.
    ''' </summary>
    Private Sub mPictureBox_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent DoubleClick(Me)
    End Sub

    Private Sub mPictureBox_Click(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub mPictureBox_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent MouseEnter(Me)
    End Sub

    Private Sub mPictureBox_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent MouseLeave(Me)
    End Sub

End Class
