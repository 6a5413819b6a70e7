' Runs a modal dialog that asks the user to check for product updates before reporting a problem,
' and drives the update check behind it. CreateForm builds the dialog and stores its form, header
' label and buttons in module fields. GetUpdates, HasSubscription and the handlers all read and
' write those same fields, so CreateForm must run before any code that touches lblHeader or
' btnUpdates. The update check fetches an initial page to learn the update site, then queries that
' site with the product's serial and version. It reads the answer from "<NAME=value>" tags, and
' depending on the result it starts the maintenance executable or explains on the dialog why it
' did not.
Imports DevComponents.DotNetBar

Module ReportProblems

    ''' <summary>
    ''' Host and page of the first request made by GetUpdateSiteInfo; that page names the real
    ''' update site in its UPDPAGE tag.
    ''' </summary>
    Private InitialHTTPSite As String = "www.brightfieldsoftware.example"
    Private InitialPage As String = "Productupdate.htm"

    ''' <summary>
    ''' Reassigned by every CreateForm call, so they always refer to the most recently built dialog.
    ''' </summary>
    Private WithEvents btnUpdates As ButtonX
    Private WithEvents btnReport As ButtonX
    Private WithEvents btnCancel As ButtonX
    Private lblHeader As Label
    ''' <summary>
    ''' Set by ReportAProblem, or by GetUpdates when it is called from the menu; the click handlers
    ''' hide this form to end its ShowDialog.
    ''' </summary>
    Private thisForm As Form

    ''' <summary>
    ''' ShowDialog blocks until a handler hides the form, and the form is then closed and disposed.
    ''' The disposed instance stays in thisForm, but it is not visible, so a later GetUpdates call
    ''' builds a new one.
    ''' </summary>
    Public Sub ReportAProblem()
        thisForm = CreateForm()
        thisForm.ShowDialog()
        thisForm.Close()
        thisForm.Dispose()
    End Sub

    ''' <summary>
    ''' Lays out three buttons in a row and sizes the client area to fit them. Left edges are 25,
    ''' 175 and 325, so the width is 325 + 130 + 30 = 485 and the height is 100 + 40 + 10 = 150.
    ''' </summary>
    Private Function CreateForm() As Form
        Dim frmProblem As New Office2007Form
        Dim ButtonTop As Integer = 100
        Dim ButtonLeft As Integer = 25
        Dim ButtonWidth As Integer = 130
        Dim ButtonHeight As Integer = 40

        Try

            Dim panel As New PanelEx()
            panel.CanvasColor = System.Drawing.SystemColors.Control
            panel.ColorSchemeStyle = eDotNetBarStyle.StyleManagerControlled
            panel.Dock = System.Windows.Forms.DockStyle.Fill
            With panel.Style
                .BackColor1.ColorSchemePart = eColorSchemePart.PanelBackground
                .Border = eBorderType.SingleLine
                .BorderColor.ColorSchemePart = eColorSchemePart.PanelBorder
                .ForeColor.ColorSchemePart = eColorSchemePart.PanelText
                .GradientAngle = 90
            End With
            frmProblem.Controls.Add(panel)

            btnUpdates = New ButtonX
            With btnUpdates
                .ColorTable = eButtonColor.Office2007WithBackground
                .Style = eDotNetBarStyle.StyleManagerControlled
                .Text = "Check for Updates..."
                .Top = ButtonTop
                .Left = ButtonLeft
                .Height = ButtonHeight
                .Width = ButtonWidth
            End With
            panel.Controls.Add(btnUpdates)
            AddHandler btnUpdates.Click, AddressOf btnUpdates_Click

            ' Each button moves right by its width plus a 20-pixel gap. The final ButtonLeft value
            ' is what sizes the form below.
            ButtonLeft += ButtonWidth + 20

            btnReport = New ButtonX
            With btnReport
                .ColorTable = eButtonColor.Office2007WithBackground
                .Style = eDotNetBarStyle.StyleManagerControlled
                .Text = "Updates Didn't Help..."
                .Top = ButtonTop
                .Left = ButtonLeft
                .Height = ButtonHeight
                .Width = ButtonWidth
            End With
            panel.Controls.Add(btnReport)
            AddHandler btnReport.Click, AddressOf btnReport_Click


            ButtonLeft += ButtonWidth + 20
            btnCancel = New ButtonX
            With btnCancel
                .ColorTable = eButtonColor.Office2007WithBackground
                .Style = eDotNetBarStyle.StyleManagerControlled
                .Text = "Cancel"
                .Top = ButtonTop
                .Left = ButtonLeft
                .Height = ButtonHeight
                .Width = ButtonWidth
            End With
            panel.Controls.Add(btnCancel)
            AddHandler btnCancel.Click, AddressOf btnCancel_Click

            With frmProblem
                ' Uses the last button's ButtonLeft, so the form is sized only after all three
                ' buttons are placed.
                .ClientSize = New System.Drawing.Size(ButtonLeft + ButtonWidth + 30, ButtonTop + ButtonHeight + 10)
                .Text = "Check for Updates"
                .Icon = Module1.frmMain.Icon
                .MaximizeBox = False
                .MinimizeBox = False
                .StartPosition = FormStartPosition.CenterScreen
                .EnableGlass = gVars.UseWindowsGlassForForms
            End With

            ' The label is created after ClientSize is set because its width is derived from it:
            ' 485 - 2*15 = 455. Its height is 100 - 2*10 = 80, which keeps it above the buttons.
            lblHeader = New Label
            With lblHeader
                .Text = "Before reporting a problem, please update your copy of " & _
                    "GalriNex with the latest DLL's from the Brightfield Software website.  " & _
                    "Many times this will fix your problem."
                .Left = 15
                .Top = 10
                .Width = frmProblem.ClientSize.Width - (.Left * 2)
                .Height = ButtonTop - (.Top * 2)
            End With
            panel.Controls.Add(lblHeader)

            Return frmProblem

        Catch ex As Exception
            ' On failure the partly built form is still returned, so callers always get a form
            ' object.
            HandleError(True, ex, "", "ReportAProblem.CreateForm")
            Return frmProblem
        End Try
    End Function

    Private Sub btnUpdates_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        GetUpdates()
    End Sub

    ''' <summary>
    ''' Turns HasSubscription's code into an action. 1 launches the maintenance executable. 0
    ''' disables the update button and appends advice to the header. Any other value is treated as a
    ''' connection problem and the executable is launched anyway.
    ''' </summary>
    Public Sub GetUpdates()
        ' Exceptions handled directly here to present the proper message to the user (in case the Internet connection 
        '   is not working)
        Dim ErrorStr As String = ""
        Dim NeedToLaunchEXE As Boolean
        Dim HasSubscriptionResult As Integer
        ' From the Help menu no dialog is open: its label and buttons are built for the answer.
        Dim FromMenu As Boolean = thisForm Is Nothing OrElse Not thisForm.Visible

        Try
            ' HasSubscription and the branches below write to lblHeader and btnUpdates, so a
            ' dialog must exist even when none is on screen.
            If FromMenu Then thisForm = CreateForm()

            HasSubscriptionResult = HasSubscription()
            DebugOutput("HasSubscription returned: " & CStr(HasSubscriptionResult))

            Select Case HasSubscriptionResult
                Case 1
                    ' Has Subscription - launch maintenance
                    DebugOutput("btnUpdates_Click: Has Subscription - launch maintenance")
                    NeedToLaunchEXE = True

                Case 0
                    ' Does not have subscription - display error information
                    DebugOutput("btnUpdates_Click: does not have subscription")
                    ' ErrorStr is still empty here, so the header gets two line breaks and then
                    ' the advice.
                    ErrorStr &= vbCrLf & vbCrLf & "You may still use the 'Updates Didn't Help' button to report " & _
                        "your issue and we will address it as soon as we can."
                    ' lblHeader and btnUpdates belong to the dialog built by CreateForm; called
                    ' from the menu, the answer is shown in a message box as well.
                    lblHeader.Text &= ErrorStr
                    btnUpdates.Enabled = False
                    ' Called from the menu, the dialog is never shown, so the updated header text
                    ' is only seen through this message box.
                    If FromMenu Then MsgboxA(lblHeader.Text, Nothing, MsgBoxStyle.OkOnly)

                Case Else
                    ' We could not connect to the server or another error occurred
                    '     Just launch the maintenance exe
                    DebugOutput("btnUpdates_Click: Failed to connect - launching exe anyway")
                    NeedToLaunchEXE = True
            End Select

            ' Check if we want to continue to launch the Maintenance exe
            If NeedToLaunchEXE Then

                DebugOutput("NeedToLaunchEXE = true")

                ' The executable is expected in the application folder given by gVars.AppPath.
                Dim exeToStart As String = System.IO.Path.Combine(gVars.AppPath, "fl_maint.exe")
                If System.IO.File.Exists(exeToStart) Then
                    ' We found the maintenance exe and will proceed to launch it
                    DebugOutput("btnUpdates_Click: Found maint exe and launching now")

                    ' Hide this window as the maintenance window will be shown now
                    If thisForm IsNot Nothing Then thisForm.Hide()

                    Try
                        ' A failure to start is reported here, because the dialog is already hidden.
                        Call Process.Start(exeToStart, "ADMIN")
                    Catch ex As Exception
                        MsgboxA("Could not start the Maintenance Utility!", Nothing, MsgBoxStyle.OkOnly)
                        DebugOutput("btnUpdates_Click: Could not start the Maintenance Utility!")
                    End Try

                Else
                    ' We could not find the maintenance exe for some reason
                    MsgboxA("Could not find the Maintenance Utility!", Nothing, MsgBoxStyle.OkOnly)
                    DebugOutput("btnUpdates_Click: Could not find the Maintenance Utility!")
                    ErrorStr = "You may still use the 'Updates Didn't Help' button " & _
                        "to report your issue and we will address it as soon as we can."
                    ' Unlike the no-subscription case, no line breaks are prepended here.
                    lblHeader.Text &= ErrorStr
                    btnUpdates.Enabled = False
                    Exit Sub
                End If
            End If

            ' Lets pending window messages, such as the hide above, be processed before returning
            ' to the caller.
            Call Application.DoEvents()

        Catch ex As Exception
            HandleError(True, ex, "", "ReportAProblem.GetUpdates")

        End Try

    End Sub

    ''' <summary>
    ''' The report form is shown modally, and only after it is dismissed is this dialog hidden,
    ''' which ends ReportAProblem's ShowDialog.
    ''' </summary>
    Private Sub btnReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim frm2 As New ReportProblemForm()

        frm2.ShowDialog()
        frm2.Dispose()

        ' Hide this window as the e-mail form will be shown now
        thisForm.Hide()

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Setting DialogResult on a modal form also ends its ShowDialog call.
        thisForm.DialogResult = Windows.Forms.DialogResult.Cancel
        thisForm.Hide()
    End Sub

    ''' <summary>
    ''' Return codes: 1 means the VLIST tag was present. 0 means the server error number was -1, -3
    ''' or -4. Otherwise the code is the server's own error number, -100 for an error page with no
    ''' ERROR tag, -101 for a failed query, -102 when the update site could not be found, or -999
    ''' for an exception. Most failure paths also overwrite lblHeader.Text.
    ''' </summary>
    Private Function HasSubscription() As Integer
        Dim PostData As String
        Dim UpdateSite As String
        Dim ProductKey As String
        Dim UpdateResult As Boolean
        Dim strPageContent As String
        Dim ErrorNumber As Integer
        Dim ErrorStr As String
        Dim ReturnCode As Integer
        Dim ErrorMsg As String = ""

        ' Expects 1 = Has subscription, 0 = Does not, -1 = failure

        DebugOutput("in HasSubscription")

        UpdateSite = ""
        strPageContent = ""

        Try
            UpdateResult = GetUpdateSiteInfo(UpdateSite)

            If UpdateResult Then

                DebugOutput("after GetUpdateSiteInfo")

                ' A zero network user count selects the single-user key. Otherwise
                ' NetworkCountType 1 selects the distributed network key and any other value
                ' selects the plain network key.
                If FLData.NetUserCount = 0 Then
                    ProductKey = "FLSingle"
                Else
                    ' leave here in case we ever have more than two network products (ie: Workgroup/Department)
                    If FLData.NetworkCountType = 1 Then
                        ProductKey = "FLDistNetwork"
                    Else
                        ProductKey = "FLNetwork"
                    End If
                End If
                ' A query string of serial number, version, product key and the professional flag,
                ' sent to the update site with the GET method.
                PostData = "SN=" & FLData.SerialNumber.ToString & _
                            "&V=" & gVars.Version.ToString & _
                            "&P=" & ProductKey & _
                            "&Pro=" & FLData.IsFLProfessional.ToString

                UpdateResult = EasyHttp.Send(UpdateSite, strPageContent, PostData, EasyHttp.HTTPMethod.HTTP_GET, "")
                If UpdateResult Then
                    DebugOutput("HasSubscription: Got update page")
                    ' These update handlers just return the latest version available for the given OS.
                    ' We can't interpret this page's value so we will just get the VLIST tag.
                    If GetPageTag("VLIST", strPageContent) = "" Then
                        GetStandardErrorInfo(strPageContent, ErrorNumber, ErrorStr)
                        ' No usable ERROR tag, so the page is treated as a plain HTTP error page
                        ' and its title supplies the message.
                        If ErrorStr = "" Then
                            ErrorStr = GetErrorFromPage(strPageContent)
                            MsgBox(ErrorStr, MsgBoxStyle.Critical, gVars.AppTitle)
                            HandleError(False, Nothing, ErrorStr, "ReportAProblem.HasSubscription")
                            lblHeader.Text = ErrorStr
                            ReturnCode = -100
                            GoTo ExitPoint
                        End If

                        Select Case ErrorNumber
                            Case -1, -3, -4
                                ' We are not a member
                                lblHeader.Text = ErrorStr
                                DebugOutput("HasSubscription: Not a member")
                                ReturnCode = 0
                                GoTo ExitPoint
                            Case Else
                                ErrorMsg = "Could not retrieve data from the server! (error No: " & CStr(ErrorNumber) & ")" & vbCrLf & vbCrLf & _
                                    "Please try again later."
                                MsgBox(ErrorMsg, MsgBoxStyle.Critical, gVars.AppTitle)
                                HandleError(False, Nothing, ErrorMsg, "ReportAProblem.HasSubscription")
                                lblHeader.Text = ErrorMsg
                                ReturnCode = ErrorNumber
                                GoTo ExitPoint
                        End Select
                    End If

                    ' We have a subscription!
                    ReturnCode = 1
                    GoTo ExitPoint

                Else
                    ErrorMsg = "Could not retrieve data from the server!" & vbCrLf & vbCrLf & _
                        "Please try again later."
                    MsgBox(ErrorMsg, MsgBoxStyle.Critical, gVars.AppTitle)
                    HandleError(False, Nothing, ErrorMsg, "ReportAProblem.HasSubscription")
                    lblHeader.Text = ErrorMsg
                    ReturnCode = -101
                    GoTo ExitPoint
                End If
            Else
                DebugOutput("GetUpdateSiteInfo failed")
                ' We failed (once) to get updates - launch anyway - Failed here is
                '    usually DNS or something else like that
                ReturnCode = -102
                GoTo ExitPoint
            End If
        Catch ex As Exception
            HandleError(True, ex, "", "ReportAProblem.HasSubscription")
            ReturnCode = -999
            GoTo ExitPoint
        End Try

ExitPoint:
        Return ReturnCode

    End Function
    ''' <summary>
    ''' Splits the ERROR tag on "|". "&lt;ERROR=5|Bad key&gt;" gives ErrorNo 5 and ErrorStr "Bad
    ''' key". "&lt;ERROR=No Access&gt;" is not numeric and has no second part, so it becomes
    ''' ErrorStr with ErrorNo left at 0. With no ERROR tag at all, both outputs keep their reset
    ''' values.
    ''' </summary>
    Private Sub GetStandardErrorInfo(ByVal PageContent As String, ByRef ErrorNo As Integer, ByRef ErrorStr As String)

        ' This function's purpose is to normalize any error information
        '   returned from the upload server.

        ' Errors: <ERROR=99|ErrorStr> where 99 is the Error No 
        '                                   and ErrorStr is a string explanation
        ' No access: ERROR=No Access is returned, we set the error to -1
        ' Everything OK: If no ERROR= line at all, ErrorNo is set to "0".

        Dim Temp As String
        Dim SplitContents() As String
        Dim ErrorVal As String = ""

        ' Outputs are reset first, so every early exit leaves them at 0 and "".
        ErrorNo = 0
        ErrorStr = ""

        Try
            Temp = GetPageTag("ERROR", PageContent)

            If Temp = "" Then Exit Sub

            ' We have an error of some type
            SplitContents = Temp.Split("|"c)

            If SplitContents.Length > 0 Then
                ErrorVal = SplitContents(0)
                ' A value with three or more "|" parts leaves ErrorStr empty from this step.
                If SplitContents.Length = 2 Then ErrorStr = SplitContents(1)
            End If

            If ErrorVal <> "" And Not IsNumeric(ErrorVal) And ErrorStr = "" Then
                ErrorStr = ErrorVal
            ElseIf ErrorVal <> "" Then
                ' Val reads leading digits, so "12abc" gives 12.
                ErrorNo = CInt(Val(ErrorVal))
            End If


        Catch ex As Exception
            HandleError(False, ex, "", "ReportAProblem.GetStandardErrorInfo")
        End Try
    End Sub

    ''' <summary>
    ''' Takes the text between "&lt;title&gt;" and the next "&lt;", then keeps what follows the word
    ''' "Error" (case-insensitive). For "HTTP Error 407", "Error" starts at 6, so pos1 becomes 10.
    ''' Right takes 14 - 10 = 4 characters, giving " 407", which trims to "407" and is then replaced
    ''' by the proxy message. With no title the result is "".
    ''' </summary>
    Private Function GetErrorFromPage(ByVal Pagebuffer As String) As String

        Dim pos1 As Integer
        Dim i As Integer
        Dim j As Integer
        Dim cha As String
        Dim StrVal As String = ""

        Try

            pos1 = InStr(1, Pagebuffer, "<title>", CompareMethod.Text)
            If pos1 > 0 Then
                ' Seven is the length of "<title>", so reading starts at the first character of
                ' the title text.
                j = pos1 + 7
                For i = j To Len(Pagebuffer)
                    cha = Mid(Pagebuffer, i, 1)
                    If cha = "<" Then Exit For
                    StrVal &= cha
                Next i
                pos1 = InStr(1, StrVal, "Error", CompareMethod.Text)
                If pos1 > 0 Then
                    ' Adding 4 places pos1 on the last letter of "Error", so Right keeps only the
                    ' characters after the word.
                    pos1 += 4
                    StrVal = Trim(Right(StrVal, Len(StrVal) - pos1))
                End If
            End If

            If StrVal = "407" Then
                StrVal = "Http Error 407: Proxy Authentication Required"
            End If

            Return StrVal

        Catch ex As Exception
            HandleError(False, ex, "", "ReportAProblem.GetErrorFromPage")
            Return StrVal
        End Try

    End Function

    ''' <summary>
    ''' UpdateSite is changed only on success, when the initial page carries a non-empty UPDPAGE
    ''' tag. Every failure path returns False and leaves it untouched.
    ''' </summary>
    Public Function GetUpdateSiteInfo(ByRef UpdateSite As String) As Boolean
        ' Goes online and gets the update site location from the web site.

        Dim strPageContent As String
        Dim SiteVal As String

        strPageContent = ""

        Try
            DebugOutput("in GetUpdateSiteInfo, UpdateSite = " & UpdateSite)

            If EasyHttp.Send(InitialHTTPSite & "/" & InitialPage, strPageContent, "", EasyHttp.HTTPMethod.HTTP_GET, "") Then

                SiteVal = GetPageTag("UPDPAGE", strPageContent)
                If SiteVal <> "" Then
                    UpdateSite = SiteVal
                    DebugOutput("UpdateSite = " & UpdateSite)
                    Return True
                Else
                    HandleError(True, Nothing, "Unable to interpret initial Update page!", "ReportAProblem.GetUpdateSiteInfo")
                    Return False
                End If
            Else
                HandleError(False, Nothing, "Unable to find initial Update page!", "ReportAProblem.GetUpdateSiteInfo")
                Return False
            End If
        Catch ex As Exception
            ' Only an exception produces the connection advice; a failed Send returns False with a
            ' shorter message.
            Dim Msg As String

            Msg = "Unable to contact the BrightfieldSoftware server." & vbCrLf & vbCrLf
            Msg &= "Make sure that you have a connection to the Internet.  If you have a connection, "
            Msg &= "you may wish to try again in at a later time, in case there was either a temporary loss of "
            Msg &= "connection to our server or our server was temporarily down for service."

            HandleError(False, Nothing, Msg, "ReportAProblem.GetUpdateSiteInfo")

            Return False
        End Try

    End Function

    ''' <summary>
    ''' Returns the text between "&lt;NAME=" and the next "&gt;", so "&lt;UPDPAGE=abc&gt;" gives
    ''' "abc". The search is case-sensitive. A missing tag gives "".
    ''' </summary>
    Private Function GetPageTag(ByVal TagName As String, ByVal Pagebuffer As String) As String

        Dim pos1 As Integer
        Dim pos2 As Integer
        Dim StrVal As String = ""

        Try
            TagName = "<" & TagName & "="
            pos1 = InStr(1, Pagebuffer, TagName, CompareMethod.Binary)
            If pos1 <= 0 Then
                ' Didn't find tag!
                Return StrVal
            End If
            pos1 += Len(TagName)

            ' If no ">" follows, pos2 is 0 and Mid gets a negative length. That throws, and the
            ' Catch below returns "".
            pos2 = InStr(pos1, Pagebuffer, ">", CompareMethod.Binary)
            StrVal = Mid$(Pagebuffer, pos1, pos2 - pos1)

            ' Assigning to the function name sets the return value that the function exits with.
            GetPageTag = StrVal

        Catch ex As Exception
            HandleError(False, ex, "", "ReportAProblem.GetPageTag")
            Return ""
        End Try

    End Function

End Module
