' Keeps the redline entity toolbar and the style pickers in step with the drawing engine.
' RefreshRedlineEntityToolBar asks GetRedEntityProperties for one property code at a time, using
' the current selection ("-1") or the empty selector when nothing is selected. It turns each
' return code into the selected value, visibility or enabled state of one toolbar item. With
' nothing selected, visibility follows the active tool read through GetFLStatus.
' FillEntityToobarInfo and FillLineWidthCombo fill the item lists beforehand, and IsUpdatingTools
' is raised while items are changed and cleared again in each Finally.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Drawing
Partial Module Tools
  ''' <summary>
  ''' Queries one property per toolbar item in a fixed order and reuses one StringBuilder, so
  ''' DataString.Length is reset to 0 before each query to keep old text out of the next result.
  ''' </summary>
  Public Sub RefreshRedlineEntityToolBar()

    If gVars.RedlineEditIsOn = False Then Exit Sub
    With frmMain.DotNetBarManager1
      ' theBar is resolved before the Try because the Finally block calls RecalcSize, ResumeLayout
      ' and RecalcLayout on it.
      Dim theBar As DevComponents.DotNetBar.Bar = .Bars("RedEntity")
      Dim NumSelected As Integer
      Dim DataString As System.Text.StringBuilder = New System.Text.StringBuilder(256)
      Dim EntitySelector As String
      Dim nval As String = Nothing
      Dim nitem As DevComponents.DotNetBar.TextBoxItem
      Dim ncmb As DevComponents.DotNetBar.ComboBoxItem
      Dim i As Integer
      Dim num As Integer
      Dim Found As Boolean = False
      Dim NoSelections As Boolean = False
      Dim retval As Integer
      Dim FLCurToolState As Integer
      Dim stringArray() As String
      Dim Index As Integer

      Try
        ' An Exit Sub here is still inside the Try, so Finally runs and IsUpdatingTools ends up
        ' False.
        If .Bars("RedEntity").Visible = False Then Exit Sub
        If gVars.RedlineEditIsOn = False Then Exit Sub
        IsUpdatingTools = True

        theBar.SuspendLayout()
        DebugOutput("in RefreshRedlineEntityToolBar")
        ' Any selection switches every later query to the "-1" selector, and the NumSelected > 0
        ' checks below then show items whatever tool is active.
        NumSelected = GetNumSelectedEntities(gChannel)
        If NumSelected > 0 Then
          EntitySelector = "-1"
        Else
          EntitySelector = ""
        End If

        ' Status code 90 is compared against DrawingMode values further down, and 0 there is
        ' treated as no active tool.
        FLCurToolState = GetFLStatus(gChannel, 90)

        ncmb = theBar.Items("ID_RE_Layer")
        ncmb.Enabled = True
        Dim ThisItem As DevComponents.Editors.ComboItem = ncmb.SelectedItem
        DataString.Length = 0
        ' Return codes are read the same way for every property: -5 clears or hides the item, -6
        ' clears it and sets NoSelections, 1 means DataString holds a value, 0 clears, and
        ' anything else is reported through HandleError.
        retval = GetRedEntityProperties(gChannel, EntitySelector, 9, DataString)
        Select Case retval
          Case -5
            ' don't spew errors...
            ncmb.SelectedIndex = -1
          Case -6
            ncmb.SelectedIndex = -1
            NoSelections = True
          Case 0, 1
            Select Case retval
              Case 1
                nval = DataString.ToString
                If nval <> "" Then
                  For i = 0 To ncmb.Items.Count - 1
                    ThisItem = ncmb.Items(i)
                    If ThisItem.Text = nval Then
                      ' If the matching item is already selected, assigning SelectedIndex again is
                      ' skipped so selection-change handling does not run for an unchanged value.
                      If ThisItem Is ncmb.SelectedItem Then Exit For
                      ncmb.SelectedIndex = i
                      Exit For
                    End If
                  Next
                Else
                  ncmb.SelectedIndex = -1
                End If
                ncmb.Visible = True
              Case Else
                ncmb.SelectedIndex = -1
            End Select
          Case Else
            ncmb.SelectedIndex = -1
            HandleError(True, Nothing, "Error on GetRedEntityProperties(9), retVal=" & retval, "RefreshRedlineEntityToolBar")
        End Select

        DataString.Length = 0

        ncmb = theBar.Items("ID_RE_Color")
        ncmb.Enabled = True
        ' nval still holds the layer text when the layer query returned 1, and is Nothing
        ' otherwise. For example, a returned layer "Markup" is passed on to SetByLayerColor.
        SetByLayerColor(ncmb, nval)

        retval = GetRedEntityProperties(gChannel, EntitySelector, 2, DataString)
        Select Case retval
          Case -5
            ncmb.Visible = False
          Case -6
            ncmb.SelectedIndex = -1
            NoSelections = True
          Case 0, 1
            Select Case retval
              Case 1
                nval = DataString.ToString
                ' CInt throws on non-numeric text, which jumps to the outer Catch and skips every
                ' item after this one. A value over 255, for example 300, only clears the
                ' selection.
                num = CInt(nval)
                If num > 255 Then
                  ncmb.SelectedIndex = -1
                Else
                  For i = 0 To ncmb.Items.Count - 1
                    ThisItem = ncmb.Items(i)
                    ' Colour entries are matched by the numeric Tag, not the text. A number up to
                    ' 255 with no matching entry is added through AddColorToColorCombo.
                    If CInt(ThisItem.Tag) = num Then
                      If ThisItem Is ncmb.SelectedItem Then 'don't fire selectionchanged if the item is the same
                      Else
                        ncmb.SelectedIndex = i
                      End If
                      Found = True
                      Exit For
                    End If
                  Next
                  If Not Found Then
                    AddColorToColorCombo(num, "", "", True)
                  End If
                End If
                ncmb.Visible = True
              Case Else
                ncmb.SelectedIndex = -1
            End Select
          Case Else
            ncmb.Visible = False
            HandleError(True, Nothing, "Error on GetRedEntityProperties(2), retVal=" & retval, "RefreshRedlineEntityToolBar")
        End Select
        DataString.Length = 0

        nitem = theBar.Items("ID_RE_TextHeight")
        nitem.Enabled = True
        retval = GetRedEntityProperties(gChannel, EntitySelector, 4, DataString)
        Select Case retval
          Case -5
            nitem.Visible = False
          Case -6
            nitem.Text = ""
            NoSelections = True
          Case 0, 1
            Select Case retval
              Case 1
                nval = DataString.ToString
                ' The text is cut to five characters, so "12.34567" shows as "12.34".
                nitem.Text = Left(nval, 5)
                ' Exit Select leaves only the inner Select Case retval, so the tool-based
                ' visibility below applies only when nothing is selected.
                If NumSelected > 0 Then
                  nitem.Visible = True
                  Exit Select
                End If

                Select Case FLCurToolState
                  Case DrawingMode.R_Leader, DrawingMode.R_Note
                    nitem.Visible = True
                  Case Else
                    nitem.Visible = False
                End Select
              Case Else
                nitem.Visible = False
            End Select
          Case Else
            nitem.Visible = False
            HandleError(True, Nothing, "Error on GetRedEntityProperties(4), retVal=" & retval, "RefreshRedlineEntityToolBar")
        End Select

        ncmb = theBar.Items("ID_RE_FontStyle")
        DataString.Length = 0
        ncmb.Enabled = True
        retval = GetRedEntityProperties(gChannel, EntitySelector, 5, DataString)
        Select Case retval
          Case -5
            ncmb.SelectedIndex = -1
            ncmb.Visible = False
          Case -6
            ncmb.SelectedIndex = -1
            NoSelections = True
          Case 0, 1
            Select Case retval
              Case 1
                nval = DataString.ToString
                ' Parsed as (nval = "") = False, so this is the non-empty case.
                If nval = "" = False Then
                  For i = 0 To ncmb.Items.Count - 1
                    ThisItem = ncmb.Items(i)
                    If ThisItem.Text = nval Then
                      If ThisItem Is ncmb.SelectedItem Then 'don't fire selectionchanged if the item is the same
                      Else
                        ncmb.SelectedIndex = i
                      End If
                      Exit For
                    End If
                  Next
                Else
                  ncmb.SelectedIndex = -1
                End If
                If NumSelected > 0 Then
                  ncmb.Visible = True
                  Exit Select
                End If
                Select Case FLCurToolState
                  Case DrawingMode.R_Leader, DrawingMode.R_Note
                    ncmb.Visible = True
                  Case Else
                    ncmb.Visible = False
                End Select
              Case Else
                ncmb.SelectedIndex = -1
                ncmb.Visible = False
            End Select
          Case Else
            ncmb.SelectedIndex = -1
            ncmb.Visible = False
            HandleError(True, Nothing, "Error on GetRedEntityProperties(5), retVal=" & retval, "RefreshRedlineEntityToolBar")
        End Select

        ncmb = theBar.Items("ID_RE_LineStyle")
        ' Line style and scale share the code 6 query. Scale is hidden or shown with line style,
        ' and gets its text only from the code 8 query that runs after a result of 1.
        nitem = theBar.Items("ID_RE_Scale")
        DataString.Length = 0

        ncmb.Enabled = True
        nitem.Enabled = True

        retval = GetRedEntityProperties(gChannel, EntitySelector, 6, DataString)
        Select Case retval
          Case -5
            ncmb.Visible = False
            nitem.Visible = False
          Case -6
            ncmb.SelectedIndex = -1
            NoSelections = True
            nitem.Text = ""
          Case 0, 1
            Select Case retval
              Case 1
                nval = DataString.ToString
                If nval <> "" Then
                  For i = 0 To ncmb.Items.Count - 1
                    ThisItem = ncmb.Items(i)
                    If ThisItem.Text = nval Then
                      If ThisItem Is ncmb.SelectedItem Then 'don't fire selectionchanged if the item is the same
                      Else
                        ncmb.SelectedIndex = i
                      End If
                      Exit For
                    End If
                  Next
                Else
                  ncmb.SelectedIndex = -1
                End If

                If NumSelected > 0 Then
                  ncmb.Visible = True
                  nitem.Visible = True
                Else

                  Select Case FLCurToolState
                    ' Without a selection, line style and scale are offered only with no tool or
                    ' one of these drawing tools.
                    Case 0, DrawingMode.R_Line, DrawingMode.R_Box, DrawingMode.R_Circle, DrawingMode.R_Arc_CSE, DrawingMode.R_Pline, DrawingMode.R_Cloud, DrawingMode.R_Sketch, DrawingMode.R_Arc_3P, DrawingMode.R_Arc_SER
                      ncmb.Visible = True
                      nitem.Visible = True
                    Case Else
                      ncmb.Visible = False
                      nitem.Visible = False
                  End Select
                End If

                DataString.Length = 0
                ' Here any positive result is accepted, not just 1. Otherwise scale keeps its
                ' earlier text.
                If GetRedEntityProperties(gChannel, EntitySelector, 8, DataString) > 0 Then
                  nval = DataString.ToString
                  nitem.Text = nval
                End If
              Case Else
                ncmb.Visible = False
                nitem.Visible = False
            End Select
          Case Else
            ncmb.Visible = False
            nitem.Visible = False
            HandleError(True, Nothing, "Error on GetRedEntityProperties(6), retVal=" & retval, "RefreshRedlineEntityToolBar")
        End Select

        ncmb = theBar.Items("ID_RE_LineWidth")
        DataString.Length = 0
        retval = GetRedEntityProperties(gChannel, EntitySelector, 7, DataString)
        Select Case retval
          Case -5
            ncmb.Visible = False
          Case -6
            ncmb.SelectedIndex = -1
            NoSelections = True
          Case 0, 1
            Select Case retval
              Case 1
                nval = DataString.ToString
                DebugOutput("RefreshRedlineEntityToolBar: ID_RE_LineWidth: DataString = " & nval)
                ncmb.ComboBoxEx.Text = nval
                ' The combo Tag holds the numeric width. Val turns "0.025" into 0.025, and
                ' non-numeric text into 0.
                ncmb.Tag = Val(nval)
                If NumSelected > 0 Then
                  ncmb.Visible = True
                  Exit Select
                End If
                Select Case FLCurToolState
                  Case 0, DrawingMode.R_Line, DrawingMode.R_Box, DrawingMode.R_Circle, DrawingMode.R_Arc_CSE, DrawingMode.R_Pline, DrawingMode.R_Cloud, DrawingMode.R_Sketch, DrawingMode.R_Arc_3P, DrawingMode.R_Arc_SER
                    ncmb.Visible = True
                  Case Else
                    ncmb.Visible = False
                End Select
              Case Else
                ncmb.Visible = False
            End Select
          Case Else
            ncmb.Visible = False
            HandleError(True, Nothing, "Error on GetRedEntityProperties(7), retVal=" & retval, "RefreshRedlineEntityToolBar")
        End Select

        ncmb = theBar.Items("ID_RE_FillType")

        ' With a selection the fill type comes from property 11. Otherwise it is worked out from
        ' status codes 41, 32 and 33.
        If NumSelected > 0 Then
          DataString.Length = 0
          retval = GetRedEntityProperties(gChannel, EntitySelector, 11, DataString)
          Select Case retval
            Case -5
              ncmb.Enabled = False
            Case -6
              ncmb.SelectedIndex = -1
              NoSelections = True
            Case 0, 1
              Select Case retval
                Case 1
                  nval = DataString.ToString
                  If nval <> "" Then
                    ' Fill names map to combo positions 0, 1 and 2, and any other text falls back
                    ' to position 0.
                    Select Case nval
                      Case "No Fill"
                        Index = 0
                      Case "Solid"
                        Index = 1
                      Case "Highlight"
                        Index = 2
                      Case Else
                        Index = 0
                    End Select
                    If ncmb.SelectedIndex <> Index Then ncmb.SelectedIndex = Index
                  Else
                    ncmb.SelectedIndex = -1
                  End If
                  ncmb.Enabled = True
                Case Else
                  ncmb.Enabled = False
              End Select
            Case Else
              ncmb.Enabled = False
              HandleError(True, Nothing, "Error on GetRedEntityProperties(11), retVal=" & retval, "RefreshRedlineEntityToolBar")
          End Select

        Else
          ' Order of precedence: status 41 = 0 gives index 0; otherwise status 32 = 1 gives 2;
          ' otherwise status 33 = 1 gives 1; otherwise 0. For example, 41 non-zero, 32 = 0 and 33
          ' = 1 select index 1.
          If GetFLStatus(gChannel, 41) = 0 Then
            ncmb.SelectedIndex = 0
          Else
            If GetFLStatus(gChannel, 32) = 1 Then
              ncmb.SelectedIndex = 2
            Else
              If GetFLStatus(gChannel, 33) = 1 Then
                ncmb.SelectedIndex = 1
              Else
                ncmb.SelectedIndex = 0
              End If
            End If
          End If

          Select Case FLCurToolState
            ' Without a selection, fill type is editable only with no tool or the box, circle,
            ' pline and cloud tools.
            Case 0, DrawingMode.R_Box, DrawingMode.R_Circle, DrawingMode.R_Pline, DrawingMode.R_Cloud '0 = no tool
              ncmb.Enabled = True
            Case Else
              ncmb.Enabled = False
          End Select
        End If

        ncmb = theBar.Items("ID_RE_Rotation")
        DataString.Length = 0

        retval = GetRedEntityProperties(gChannel, EntitySelector, 14, DataString)
        Select Case retval
          Case -5
            ncmb.Visible = False
          Case -6
            ncmb.SelectedIndex = -1
            NoSelections = True
          Case 0, 1
            Select Case retval
              Case 1
                nval = DataString.ToString
                ' A zero fraction is dropped: "45.0" splits into "45" and "0", and Val("0") is 0,
                ' so "45" is shown. "45.5" and text with two dots stay unchanged.
                stringArray = nval.Split(New [Char]() {"."})
                If stringArray.Length = 2 Then
                  If Val(stringArray(1)) = 0 Then
                    nval = stringArray(0)
                  End If
                End If
                ncmb.ComboBoxEx.Text = nval
                If NumSelected > 0 Then
                  ncmb.Visible = True
                  Exit Select
                End If

                Select Case FLCurToolState
                  Case DrawingMode.R_Leader, DrawingMode.R_Note
                    ' Leader and note tools allow typed rotation, while tool state 30 restricts
                    ' the combo to its list entries.
                    ncmb.DropDownStyle = ComboBoxStyle.DropDown
                    ncmb.Visible = True
                  Case 30 'FL STAMP!
                    ncmb.DropDownStyle = ComboBoxStyle.DropDownList
                    ncmb.Visible = True
                  Case Else
                    ncmb.Visible = False
                End Select
              Case Else
                ncmb.Visible = False
            End Select
          Case Else
            ncmb.Visible = False
            HandleError(True, Nothing, "Error on GetRedEntityProperties(14), retVal=" & retval, "RefreshRedlineEntityToolBar")
        End Select

        'what a mess!  force toolbar to redraw...
        theBar.WrapItemsFloat = False
        theBar.HideFloatingInactive = False
        ' When both rotation and line width end up hidden, rotation is shown disabled, so at least
        ' one item stays in that position on the bar.
        With theBar.Items("ID_RE_Rotation")
          If .Visible = False And theBar.Items("ID_RE_LineWidth").Visible = False Then
            .Visible = True
            .Enabled = False
          End If
        End With
        ' The same placeholder rule covers the text group. If line style and font style are both
        ' hidden, line style and text height are shown disabled and scale is hidden.
        With theBar.Items("ID_RE_LineStyle")
          If .Visible = False And theBar.Items("ID_RE_FontStyle").Visible = False Then
            .Visible = True
            .Enabled = False
            With theBar.Items("ID_RE_Scale")
              .Visible = False
            End With
            With theBar.Items("ID_RE_TextHeight")
              .Visible = True
              .Enabled = False
            End With
          End If
        End With

        ' Any -6 result above leads here. The one-time flag is set before the prompt, so the
        ' dialog and error report appear only while the flag is still clear, and never for
        ' FTP-site files.
        If NoSelections And Not IsFTPSite(gVars.CurrentFile) AndAlso Not OneTimeErrorsThrown.RGLFileCannotBeFound Then
          OneTimeErrorsThrown.RGLFileCannotBeFound = True
          Dim Prompt As String = "Could not find the specified Redline Options Path!" & vbCrLf & "Would you like to set the correct path now?"
          If MsgboxA(Prompt, "Missing Options File", MsgBoxStyle.YesNo + MsgBoxStyle.Question) = Windows.Forms.DialogResult.Yes Then
            Dim aForm As OptionsForm = New OptionsForm
            ' The Tag value is handed to OptionsForm before ShowDialog.
            aForm.Tag = "tbRedLink"
            aForm.ShowDialog()
          End If
          HandleError(False, Nothing, "Error: RGL file cannot be found", "RefreshRedlineEntityToolBar")
        End If
        ' Pending window messages are processed before Finally recalculates the bar.
        Application.DoEvents()
      Catch ex As Exception
        HandleError(True, ex, "", "RefreshRedlineEntityToolBar")
      Finally
        ' Runs on every exit, including the early exits and exceptions, so layout resumes and
        ' IsUpdatingTools is cleared.
        theBar.RecalcSize()
        theBar.ResumeLayout()
        theBar.RecalcLayout()
        IsUpdatingTools = False
      End Try
    End With
  End Sub
  ''' <summary>
  ''' Fills the item lists that RefreshRedlineEntityToolBar later selects from. Only the colour
  ''' combo is asked to refresh its current value right away.
  ''' </summary>
  Public Sub FillEntityToobarInfo()
    If gVars.RedlineEditIsOn = False Or gVars.RedlineEditIsOn = False Then Exit Sub
    DebugOutput("in FillEntityToobarInfo")
    FillColorCombo(True)
    FillLineStyleCombo(False)
    FillFontStyleCombo(False)
    FillLayerCombo(False)
    FillLineWidthCombo(False)
  End Sub
  ''' <summary>
  ''' Builds the line width choices from the current view scale, so each entry is a drawing-unit
  ''' width matching a number of screen pixels.
  ''' </summary>
  Public Sub FillLineWidthCombo(ByVal RefreshNow As Boolean)
    Dim aItem As DevComponents.Editors.ComboItem
    Dim cmb As DevComponents.DotNetBar.ComboBoxItem

    If gVars.RedlineEditIsOn = False Then Exit Sub
    DebugOutput("in FillLineWidthCombo")
    Dim PropResult As Integer
    Dim value As Single
    Dim UnitsPerPixel As Single
    Dim uppLeftX As Double
    Dim uppLeftY As Double
    Dim lowRightX As Double
    Dim lowRightY As Double
    Dim maxWidth As Integer
    Dim numTicks As Integer
    Dim DataString As System.Text.StringBuilder = New System.Text.StringBuilder(100)
    Dim dstr As String

    Try
      IsUpdatingTools = True

      cmb = frmMain.DotNetBarManager1.GetItem("ID_RE_LineWidth")

      GetWindowCoords(gChannel, uppLeftX, uppLeftY, lowRightX, lowRightY)

      ' UnitsPerPixel first holds the view's horizontal extent in drawing units. A zero extent
      ' exits through Finally before the list is cleared, so the old entries stay.
      UnitsPerPixel = Math.Abs(lowRightX - uppLeftX)
      DebugOutput("UnitsPerPixel: " & UnitsPerPixel)
      If UnitsPerPixel = 0 Then Exit Sub
      maxWidth = FL_Wind_Collection.WindowWidth(gChannel)
      ' For example, an extent of 100 units over a window 800 pixels wide gives 0.125 units per
      ' pixel.
      UnitsPerPixel = UnitsPerPixel / maxWidth


      cmb.Items.Clear()
      cmb.DropDownStyle = ComboBoxStyle.DropDown

      ' The first entry is always zero width, with Tag 0 and the one-tick bitmap.
      aItem = New DevComponents.Editors.ComboItem()
      aItem.Text = "0.000"
      aItem.Tag = 0

      aItem.Image = GetLineThicknessBitmap(1)

      cmb.Items.Add(aItem)

      numTicks = 2
      ' numTicks runs 2, 4, 6, 8, 10, adding five entries. Each width is units per pixel times
      ' ticks times 1.15, so at 0.125 two ticks give 0.2875.
      While Not (numTicks > 10)

        value = UnitsPerPixel * (numTicks * 1.15)

        value = Math.Round(value, 4)
        dstr = Trim(CStr(value))
        ' One leading zero is removed, so "0.2875" is shown as ".2875". Tag keeps the numeric
        ' value, and widths of 1 or more are unaffected.
        If Left(dstr, 1) = "0" Then
          dstr = Right(dstr, Len(dstr) - 1)
        End If

        aItem = New DevComponents.Editors.ComboItem()
        aItem.Text = dstr
        aItem.Tag = value

        aItem.Image = GetLineThicknessBitmap(numTicks)

        cmb.Items.Add(aItem)

        numTicks += 2

      End While

      If RefreshNow Then
        ' Reads width property 7 with the empty selector, shows at most five characters or
        ' "0.000", and keeps the numeric value in the combo Tag.
        PropResult = GetRedEntityProperties(gChannel, "", 7, DataString)
        If PropResult > 0 Then
          cmb.ComboBoxEx.Text = Left(DataString.ToString, 5)
        Else
          cmb.ComboBoxEx.Text = "0.000"
        End If
        cmb.Tag = Val(cmb.ComboBoxEx.Text)
      End If

    Catch ex As Exception
      HandleError(True, ex, "", "FillLineWidthCombo")
    Finally
      IsUpdatingTools = False
    End Try
  End Sub
  ''' <summary>
  ''' Lists the base names of the .fis files in the settings folder after a "Select One" entry,
  ''' which stays selected. mInFillInterfaceStyleCombo is raised for the whole fill and cleared in
  ''' Finally, even on the early exit when the item is not found.
  ''' </summary>
  Public Sub FillInterfaceStyleCombo()
    Try
      mInFillInterfaceStyleCombo = True
      Dim cmbStyles As DevComponents.DotNetBar.ComboBoxItem = frmMain.DotNetBarManager1.GetItem("cboInterfaceStyle")
      If cmbStyles Is Nothing Then Exit Sub
      cmbStyles.Items.Clear()
      ' A missing or unreadable folder throws here, and the Catch reports it through HandleError.
      Dim themes() As String = System.IO.Directory.GetFiles(gVars.AppSettingsFolder, "*.fis")
      cmbStyles.Items.Add("Select One")
      Dim Theme As String
      For Each Theme In themes
        cmbStyles.Items.Add(System.IO.Path.GetFileNameWithoutExtension(Theme))
      Next
      cmbStyles.SelectedIndex = 0
      ' The tint is applied only when it differs from its type's default value.
      If gVars.ThemeTint <> Nothing Then
        frmMain.StyleManager1.ManagerColorTint = gVars.ThemeTint
      End If
    Catch ex As Exception
      HandleError(True, ex, "", "FillInterfaceStyleCombo")
    Finally
      mInFillInterfaceStyleCombo = False
    End Try
  End Sub
  ''' <summary>
  ''' Lists a fixed set of nine DotNetBar styles by name, selects the entry whose text matches the
  ''' saved theme, and applies that theme to the style manager. mInFillThemeCombo is set during the
  ''' fill and cleared in Finally.
  ''' </summary>
  Public Sub FillThemeCombo()
    Try
      mInFillThemeCombo = True
      Dim cmbStyles As DevComponents.DotNetBar.ComboBoxItem = frmMain.DotNetBarManager1.GetItem("cboThemes")
      If cmbStyles Is Nothing Then Exit Sub
      cmbStyles.Items.Clear()
      cmbStyles.Items.Add(DevComponents.DotNetBar.eStyle.Office2007VistaGlass.ToString)
      cmbStyles.Items.Add(DevComponents.DotNetBar.eStyle.Office2007Blue.ToString)
      cmbStyles.Items.Add(DevComponents.DotNetBar.eStyle.Office2007Silver.ToString)
      cmbStyles.Items.Add(DevComponents.DotNetBar.eStyle.Office2007Black.ToString)
      cmbStyles.Items.Add(DevComponents.DotNetBar.eStyle.OfficeXP.ToString)
      cmbStyles.Items.Add(DevComponents.DotNetBar.eStyle.VisualStudio2005.ToString)
      cmbStyles.Items.Add(DevComponents.DotNetBar.eStyle.Office2003.ToString)
      cmbStyles.Items.Add(DevComponents.DotNetBar.eStyle.Office2010Black.ToString)
      cmbStyles.Items.Add(DevComponents.DotNetBar.eStyle.Office2010Blue.ToString)

      ' Selection works by string, so the saved theme's ToString must equal one of the names added
      ' above to be shown as selected.
      cmbStyles.SelectedItem = gVars.Theme.ToString
      frmMain.StyleManager1.ManagerStyle = gVars.Theme
      If gVars.ThemeTint <> Nothing Then
        frmMain.StyleManager1.ManagerColorTint = gVars.ThemeTint
      End If
    Catch ex As Exception
      HandleError(True, ex, "", "FillThemeCombo")
    Finally
      mInFillThemeCombo = False
    End Try
  End Sub
End Module
