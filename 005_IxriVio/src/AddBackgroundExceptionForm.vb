''' <summary>
''' A dialog for picking a background color from a combo box of five preset entries, a dialog-launch
''' entry (ColorIndex 100) and at most one custom entry. The color and its index live in mCurColor
''' and mCurColorIndex, which the two properties expose. Load fills the combo, Activated selects the
''' entry matching the stored index, and SelectedValueChanged writes the chosen entry back into the
''' stored state or opens a ColorDialog. OK and Cancel only set DialogResult and hide the form, so
''' the form and its stored color remain readable afterwards.
''' </summary>
Public Class AddBackgroundExceptionForm

    ''' <summary>
    ''' Holds the selected color, which is set by the combo handler, the color dialog or the
    ''' CurrentColor property.
    ''' </summary>
    Private mCurColor As System.Drawing.Color
    Public Property CurrentColor() As System.Drawing.Color
        Get
            Return mCurColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            mCurColor = value
        End Set
    End Property

    ''' <summary>
    ''' Holds the ColorName value of the selection; Activated reads it to decide which combo entry
    ''' to select.
    ''' </summary>
    Private mCurColorIndex As Integer
    Public Property CurrentColorIndex() As Integer
        Get
            Return mCurColorIndex
        End Get
        Set(ByVal value As Integer)
            mCurColorIndex = value
        End Set
    End Property


    Private Sub AddBackgroundExceptionForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.EnableGlass = gVars.UseWindowsGlassForForms
        Me.Icon = frmMain.Icon


        ' Set the colors
        Call BG_COLOR_ITEM.GetColorList()

        ' The order of the adds matters: Activated uses values 0 to 4 of mCurColorIndex directly
        ' as combo positions, so these five presets must stay first and in this order.
        cboBackgroundColor.Items.Clear()
        Dim cacheItem As BG_COLOR_ITEM

        cacheItem = New BG_COLOR_ITEM
        cacheItem.ColorIndex = BG_COLOR_ITEM.ColorName.Black
        Me.cboBackgroundColor.Items.Add(cacheItem)

        cacheItem = New BG_COLOR_ITEM
        cacheItem.ColorIndex = BG_COLOR_ITEM.ColorName.White
        Me.cboBackgroundColor.Items.Add(cacheItem)

        cacheItem = New BG_COLOR_ITEM
        cacheItem.ColorIndex = BG_COLOR_ITEM.ColorName.InventorGray
        Me.cboBackgroundColor.Items.Add(cacheItem)

        cacheItem = New BG_COLOR_ITEM
        cacheItem.ColorIndex = BG_COLOR_ITEM.ColorName.SolidWorksGray
        Me.cboBackgroundColor.Items.Add(cacheItem)

        cacheItem = New BG_COLOR_ITEM
        cacheItem.ColorIndex = BG_COLOR_ITEM.ColorName.AutoCadDarkGray
        Me.cboBackgroundColor.Items.Add(cacheItem)


        ' Selecting this entry opens the color dialog instead of becoming the selection itself
        ' (see SelectedValueChanged).
        cacheItem = New BG_COLOR_ITEM
        cacheItem.ColorIndex = 100
        Me.cboBackgroundColor.Items.Add(cacheItem)


    End Sub


    ''' <summary>
    ''' Shows a ColorDialog and then reselects the combo entry matching mCurColorIndex, so the combo
    ''' leaves the dialog-launch entry whether or not the user pressed OK.
    ''' </summary>
    Private Sub SetColorFromDialog()

        Dim colorDialog1 As New System.Windows.Forms.ColorDialog()
        Dim index As Integer
        Dim cacheItem As BG_COLOR_ITEM = Nothing

        Try

            If colorDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                ' Rebuilding the color from R, G and B alone makes it fully opaque.
                mCurColor = System.Drawing.Color.FromArgb(CInt(colorDialog1.Color.R), CInt(colorDialog1.Color.G), CInt(colorDialog1.Color.B))
                mCurColorIndex = BG_COLOR_ITEM.ColorName.Custom

                ' Only one Custom entry is kept: an existing one is recolored, otherwise one is
                ' appended.
                Dim found As Boolean = False
                For index = 0 To cboBackgroundColor.Items.Count - 1
                    cacheItem = cboBackgroundColor.Items.Item(index)
                    If cacheItem.ColorIndex = BG_COLOR_ITEM.ColorName.Custom Then
                        found = True
                        Exit For
                    End If
                Next
                If found Then
                    cacheItem.Color = mCurColor

                Else
                    ' add a new item
                    cacheItem = New BG_COLOR_ITEM
                    cacheItem.Color = mCurColor
                    cacheItem.ColorIndex = BG_COLOR_ITEM.ColorName.Custom
                    Me.cboBackgroundColor.Items.Add(cacheItem)
                End If


            End If

            ' After Cancel, mCurColorIndex is unchanged, so this reselects the previous entry.
            For index = 0 To cboBackgroundColor.Items.Count - 1
                cacheItem = cboBackgroundColor.Items.Item(index)
                If cacheItem.ColorIndex = mCurColorIndex Then

                    ' If the entry is already selected, clearing the selection first makes the
                    ' next assignment count as a change, and the cleared state is ignored by the
                    ' early exit in SelectedValueChanged.
                    If Me.cboBackgroundColor.SelectedItem Is cacheItem Then Me.cboBackgroundColor.SelectedIndex = -1
                    Me.cboBackgroundColor.SelectedItem = cacheItem

                    Exit For
                End If
            Next


        Catch ex As Exception
            HandleError(True, ex, "", "frmAddBackgroundException.SetColorFromDialog")
        End Try

    End Sub


    Private InActivate As Boolean

    ''' <summary>
    ''' InActivate is True while this handler runs, including during any selection events it raises.
    ''' </summary>
    Private Sub AddBackgroundExceptionForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated

        Dim cacheItem As BG_COLOR_ITEM

        InActivate = True

        Try
            ' set the combo value
            If mCurColorIndex < 5 And mCurColorIndex > -1 Then
                Me.cboBackgroundColor.SelectedIndex = mCurColorIndex
            ElseIf mCurColorIndex = BG_COLOR_ITEM.ColorName.Custom Then
                ' add the new color to the list (once) and select it.
                cacheItem = Me.cboBackgroundColor.Items.Cast(Of BG_COLOR_ITEM).FirstOrDefault(Function(i) i.ColorIndex = BG_COLOR_ITEM.ColorName.Custom)
                If cacheItem Is Nothing Then
                    cacheItem = New BG_COLOR_ITEM
                    cacheItem.ColorIndex = BG_COLOR_ITEM.ColorName.Custom
                    Me.cboBackgroundColor.Items.Add(cacheItem)
                End If
                ' The entry's color is updated even when it already exists, and Refresh redraws
                ' the combo with the new color.
                cacheItem.Color = mCurColor
                Me.cboBackgroundColor.SelectedItem = cacheItem
                Me.cboBackgroundColor.Refresh()
            End If

        Catch ex As Exception
            HandleError(True, ex, "", "frmAddBackgroundException_Activated")
        End Try

        InActivate = False

    End Sub

    Private Sub cboBackgroundColor_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboBackgroundColor.SelectedIndexChanged

    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub cboBackgroundColor_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboBackgroundColor.SelectedValueChanged

        Try

            ' A cleared selection (-1) is skipped; SetColorFromDialog clears the selection on
            ' purpose before reselecting an entry.
            If Me.cboBackgroundColor.SelectedIndex = -1 Then

                Exit Sub

            End If

            Dim cacheItem As BG_COLOR_ITEM = Me.cboBackgroundColor.Items.Item(cboBackgroundColor.SelectedIndex)

            Select Case cacheItem.ColorIndex

                Case 100
                    Call SetColorFromDialog()

                ' Presets and the Custom entry copy their index and color into the form's state.
                Case Else
                    mCurColorIndex = cacheItem.ColorIndex
                    mCurColor = cacheItem.Color
            End Select

        Catch ex As Exception
            HandleError(True, ex, "", "cboBackgroundColor_SelectedValueChanged")
        End Try

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    Private Sub PanelEx1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PanelEx1.Click


    End Sub
End Class
