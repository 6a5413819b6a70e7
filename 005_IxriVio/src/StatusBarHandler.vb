' Builds a DotNetBar status bar with a stretching status label, an optional 160-pixel coordinates
' label, and two 12x12 colored indicators for redline and link display. The indicator setters only
' store flags, and Refresh applies the matching tooltips and images, so it must follow them.
' DisplayCoordinates shows or hides the coordinates panel and reruns ResizeAll, which recomputes
' widths from the bar's current width. Failures are routed to HandleError with the step that
' failed.
Imports DevComponents.DotNetBar
Imports IxriVio.FLNative

Public Class StatusBarHandler

    Private mStatusBar As Bar
    Private mCoordsOn As Boolean
    Private mRedlineIndicatorOn As Boolean
    Private mLinkIndicatorOn As Boolean
    Private mStatusPanel As LabelItem
    Private mCoordsPanel As LabelItem
    Private mRedIndicator As LabelItem
    Private mLinkIndicator As LabelItem
    Private mVisible As Boolean
    ''' <summary>
    ''' Index 0 is white (off), 1 is green (link on) and 2 is red (redline on).
    ''' </summary>
    Private iList As ImageList

    Public Sub New(ByVal StatusBar As Bar)
        Try
            mStatusBar = StatusBar

            mStatusPanel = New LabelItem
            mStatusBar.Items.Add(mStatusPanel)

            mCoordsPanel = New LabelItem
            ' BeginGroup starts a new group on the bar, setting the coordinates apart from the
            ' status text.
            mCoordsPanel.BeginGroup = True
            mCoordsPanel.PaddingLeft = 3
            mStatusBar.Items.Add(mCoordsPanel)

            iList = New ImageList
            iList.TransparentColor = System.Drawing.Color.White
            iList.ImageSize = New Size(12, 12)
            ' Each swatch is a solid fill of a new 24-bit bitmap. White is also the list's
            ' TransparentColor, so index 0 shows as blank.
            Dim tmpBMP As New Bitmap(12, 12, Imaging.PixelFormat.Format24bppRgb)
            Dim tmpGR As Graphics = Graphics.FromImage(tmpBMP)
            tmpGR.Clear(Color.White)
            tmpGR.Dispose()
            iList.Images.Add(tmpBMP)
            tmpBMP = New Bitmap(12, 12, Imaging.PixelFormat.Format24bppRgb)
            tmpGR = Graphics.FromImage(tmpBMP)
            tmpGR.Clear(Color.Green)
            tmpGR.Dispose()
            iList.Images.Add(tmpBMP)
            tmpBMP = New Bitmap(12, 12, Imaging.PixelFormat.Format24bppRgb)
            tmpGR = Graphics.FromImage(tmpBMP)
            tmpGR.Clear(Color.Red)
            tmpGR.Dispose()
            iList.Images.Add(tmpBMP)

            mStatusBar.Images = iList

            mRedIndicator = New LabelItem
            With mRedIndicator
                .Size = New System.Drawing.Size(12, 12)
                ' Both indicators start blank until Refresh runs.
                .ImageIndex = 0
            End With
            mRedIndicator.BeginGroup = True
            mStatusBar.Items.Add(mRedIndicator)

            mLinkIndicator = New LabelItem
            With mLinkIndicator
                .Size = New System.Drawing.Size(12, 12)
                .ImageIndex = 0
            End With
            mStatusBar.Items.Add(mLinkIndicator)

            mStatusBar.PaddingBottom = 3
            mStatusBar.PaddingTop = 3
            mStatusBar.PaddingLeft = 3
            ResizeAll()
        Catch ex As Exception
            HandleError(True, ex, "", "StatusBarHandler.New")
        End Try
    End Sub

    Public Property Visible() As Boolean
        Get
            Return mVisible
        End Get
        Set(ByVal NewValue As Boolean)
            mVisible = NewValue
            mStatusBar.Visible = mVisible
        End Set
    End Property
    Public Property Status() As String
        Get
            Return mStatusPanel.Text
        End Get
        Set(ByVal NewValue As String)
            mStatusPanel.Text = NewValue
        End Set
    End Property
    Public WriteOnly Property Coords() As String
        Set(ByVal NewValue As String)
            ' Ignored while coordinates are off, so the panel keeps its last text.
            If mCoordsOn Then mCoordsPanel.Text = NewValue
        End Set
    End Property

    Public WriteOnly Property RedlineIndicatorOn() As Boolean
        Set(ByVal NewValue As Boolean)
            mRedlineIndicatorOn = NewValue
        End Set
    End Property

    Public WriteOnly Property LinkIndicatorOn() As Boolean
        Set(ByVal NewValue As Boolean)
            mLinkIndicatorOn = NewValue
        End Set
    End Property

    Public Property DisplayCoordinates() As Boolean
        Get
            Return mCoordsOn
        End Get
        Set(ByVal NewValue As Boolean)
            ' Layout is redone only when the value really changes.
            If mCoordsOn <> NewValue Then
                mCoordsOn = NewValue
                ResizeAll()
            End If
        End Set
    End Property

    Public Sub Refresh()
        Dim LastStep As String = ""
        Try
            ' LastStep records progress so that an error message names the step that failed.
            If mRedlineIndicatorOn Then
                LastStep = "setting mRedIndicator.Tooltip"
                mRedIndicator.Tooltip = "Redline file is displayed."
            Else
                mRedIndicator.Tooltip = ""
            End If
            If mLinkIndicatorOn Then
                LastStep = "setting mLinkIndicator.Tooltip"
                mLinkIndicator.Tooltip = "Link file is displayed."
            Else
                mLinkIndicator.Tooltip = ""
            End If
            LastStep = "before mRedIndicator.Image"
            ' Layout is suspended around the image swaps, and DoEvents lets the bar repaint at
            ' once.
            mStatusBar.SuspendLayout()
            If mRedlineIndicatorOn Then
                mRedIndicator.Image = iList.Images.Item(2)
            Else
                mRedIndicator.Image = iList.Images.Item(0)
            End If
            LastStep = "before mLinkIndicator.Image"
            If mLinkIndicatorOn Then
                mLinkIndicator.Image = iList.Images.Item(1)
            Else
                mLinkIndicator.Image = iList.Images.Item(0)
            End If
            mStatusBar.ResumeLayout()
            Application.DoEvents()
        Catch ex As Exception
            HandleError(True, ex, "", "StatusBarHandler.Refresh: " + LastStep)
        End Try
    End Sub

    Public Sub ResizeAll()
        Try
            If mCoordsOn Then
                mCoordsPanel.Width = 160
                ' Example: for a bar 800 wide with coordinates on, the status label gets
                ' 800-160-50 = 590; with them off, it gets 750. The 50 pixels are left for the
                ' indicators.
                mStatusPanel.Width = mStatusBar.Width - mCoordsPanel.Width - 50
                mCoordsPanel.Visible = True
            Else
                mCoordsPanel.Visible = False
                mStatusPanel.Width = mStatusBar.Width - 50
            End If
            mStatusBar.RecalcLayout()
        Catch ex As Exception
            HandleError(True, ex, "", "StatusBarHandler.ResizeAll")
        End Try
    End Sub

End Class
