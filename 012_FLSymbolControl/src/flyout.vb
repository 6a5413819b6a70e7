''' <summary>
''' Settings panel for an FLSymbolControl. Its handlers copy the user's choices of rotation,
''' placement mode, original colors and scale factor straight onto the parent control. The
''' constructor that takes a parent stores it and fills the rotation list, and the handlers below
''' read both. The background is painted as a linear gradient from BackColor1 to BackColor2 at
''' GradientAngle, which the caller sets before showing the form. The OK button and the
''' configuration label close the form by setting DialogResult.
''' </summary>
Public Class flyout

#Region "Fields"
    Private mBackColor1 As Color
    Private mBackColor2 As Color
    Private mGradientAngle As Single
    Private mParentControl As FLSymbolControl
#End Region
#Region "Constructors"
    Public Sub New(ByVal ParentControl As FLSymbolControl)
        MyBase.New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        mParentControl = ParentControl
        'load the rotation combo box
        Me.cboRotation.Items.Clear()
        ' The list order 0, 90, 180, 270 must match the Select Case in
        ' cboRotation_SelectedIndexChanged, which maps by index. If the items were reordered, a
        ' choice would apply the wrong rotation.
        Me.cboRotation.Items.Add(0)
        Me.cboRotation.Items.Add(90)
        Me.cboRotation.Items.Add(180)
        Me.cboRotation.Items.Add(270)
    End Sub

    Public Sub New()
        MyBase.New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub
#End Region
#Region "Properties"
    Public Property BackColor1() As Color
        Get
            Return mBackColor1
        End Get
        Set(ByVal Value As Color)
            mBackColor1 = Value
        End Set
    End Property

    Public Property BackColor2() As Color
        Get
            Return mBackColor2
        End Get
        Set(ByVal Value As Color)
            mBackColor2 = Value
        End Set
    End Property

    Public Property GradientAngle() As Single
        Get
            Return mGradientAngle
        End Get
        Set(ByVal Value As Single)
            mGradientAngle = Value
        End Set
    End Property
#End Region

    Private Sub flyout_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' This is checked again on every activation, so the configuration label follows the
        ' parent's current refresh state each time the form comes forward.
        If mParentControl.RefreshIsSuspended Then
            lblConfiguration.Enabled = False
        Else
            lblConfiguration.Enabled = True
        End If
    End Sub

    Private Sub flyout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

    Private Sub flyout_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.MouseLeave
    End Sub


    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Empty text resets the factor to 1. Text such as "1.5" becomes 1.5. Text that does not
        ' parse returns before DialogResult is set, so the form stays open for correction.
        If Me.txtScaleFactor.Text = "" Then
            mParentControl.SymbolScaleFactor = 1
        Else
            Dim factor As Single
            If Not Single.TryParse(Me.txtScaleFactor.Text, factor) Then Return
            mParentControl.SymbolScaleFactor = factor
        End If
        ' Ending with DialogResult keeps the form and its entered values for the next showing.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub


    Private Sub flyout_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Try
            ' The brush rectangle is one pixel smaller than the client area in each direction: a
            ' 200 by 100 client area gives a 199 by 99 rectangle. A zero-size rectangle makes
            ' LinearGradientBrush throw, so tiny sizes are skipped.
            If Me.Width > 1 And Me.Height > 1 Then
                Dim backBrushRect As Rectangle = New Rectangle(0, 0, Me.ClientRectangle.Width() - 1, Me.ClientRectangle.Height() - 1)
                Using backBrush As System.Drawing.Drawing2D.LinearGradientBrush = New System.Drawing.Drawing2D.LinearGradientBrush(backBrushRect, mBackColor1, mBackColor2, mGradientAngle)
                    e.Graphics.FillRectangle(backBrush, backBrushRect)
                End Using
            End If
        Catch ex As Exception
            ' Any painting error is shown in a message box instead of propagating out of the Paint
            ' event.
            MsgBox(ex.ToString)
        End Try
    End Sub

    Private Sub flyout_Invalidated(ByVal sender As Object, ByVal e As System.Windows.Forms.InvalidateEventArgs) Handles MyBase.Invalidated
    End Sub

    Private Sub Label2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblScaleFactor.Click
    End Sub

    Private Sub Label1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label1.Click

    End Sub

    Private Sub Label3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblConfiguration.Click
        ' The form is marked Cancel and hidden before the parent is notified. The parent's
        ' configuration step therefore runs with this panel already out of the way.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Hide()
        mParentControl.NotifyOfConfig()
    End Sub

    Private Sub cboRotation_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboRotation.SelectedIndexChanged
        ' The index is -1 when nothing is selected. That matches no case, so the parent's rotation
        ' is left as it was.
        Select Case cboRotation.SelectedIndex
            Case 0
                mParentControl.SymbolRotation = rotation.Degrees_0
            Case 1
                mParentControl.SymbolRotation = rotation.Degrees_90
            Case 2
                mParentControl.SymbolRotation = rotation.Degrees_180
            Case 3
                mParentControl.SymbolRotation = rotation.Degrees_270
        End Select
    End Sub

    Private Sub rdoPlaceOriginalSize_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoPlaceOriginalSize.CheckedChanged
        mParentControl.SymbolPlacementMode = PlacementMode.FixedSize
    End Sub

    Private Sub rdoDrawBoundingBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoDrawBoundingBox.CheckedChanged
        mParentControl.SymbolPlacementMode = PlacementMode.DrawBoundingBox
    End Sub


    Private Sub chkUseOriginalColors_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUseOriginalColors.CheckedChanged
        ' The checked state is passed straight through, so unchecking turns original colors off
        ' again.
        mParentControl.SymbolOriginalColors = chkUseOriginalColors.Checked
    End Sub

End Class
