' Intercepts keyboard messages application-wide before any control sees them, as an IMessageFilter
' that takes effect only once registered with the application's message loop. PreFilterMessage
' looks only at key-down and key-up messages. F5, F11, F12 and certain Ctrl combinations become
' KeyDown/KeyUp events through HandleKeyEvent and are swallowed. Navigation keys aimed at the main
' form are sent straight to their window. Ctrl+Alt+D and Ctrl+Alt+L run built-in debug toggling
' and log deletion on key up. Every other message returns False, so normal dispatch continues.
Option Explicit On
Imports System.Runtime.InteropServices

Public Class MessageFilterClass
    Implements IMessageFilter

    Private Const WM_KEYDOWN As Integer = &H100
    Private Const WM_KEYUP As Integer = &H101

    ''' <summary>
    ''' Raised only for keys routed through HandleKeyEvent, with the held modifier flags already
    ''' merged into the key data.
    ''' </summary>
    Public Event KeyDown(ByVal e As KeyEventArgs)
    Public Event KeyUp(ByVal e As KeyEventArgs)
    Const cSet = CharSet.Unicode

    <DllImport("user32.dll", EntryPoint:="SendMessage", CharSet:=cSet)> _
    Private Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal Msg As Int32, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As Int32
    End Function

    Const eSpell = False
    ''' <summary>
    ''' Returning True removes the message from dispatch; returning False lets the target control
    ''' receive it as usual.
    ''' </summary>
    Public Function PreFilterMessage(ByRef m As System.Windows.Forms.Message) As Boolean Implements System.Windows.Forms.IMessageFilter.PreFilterMessage
        Try
            If m.Msg = WM_KEYDOWN Or m.Msg = WM_KEYUP Then ' Ignore other messages
                ' Keeps the low 16 bits of WParam, so the value compares directly against Keys
                ' enum members.
                Dim VirtualKeyCode As Integer = m.WParam.ToInt32 And &HFFFF ' The standard arg containing the vkey and extended key flags
                Select Case VirtualKeyCode
                    Case Keys.F5, Keys.F11, Keys.F12
                        DebugOutput("PreFilterMessage: " & VirtualKeyCode.ToString)
                        HandleKeyEvent(VirtualKeyCode, m.Msg)
                        Return True

                    Case Keys.Enter, Keys.Up, Keys.Down, Keys.Left, Keys.Right
                        If Form.ActiveForm Is Module1.frmMain Then
                            ' SendMessage calls the window procedure directly rather than posting
                            ' to the queue, so this filter does not see the message a second time.
                            ' Returning True stops the original from also being dispatched.
                            SendMessage(m.HWnd, m.Msg, m.WParam, m.LParam)
                            Return True
                        Else
                            Return False
                        End If

                    ' Ctrl+Alt+D toggles IsDebug on key up only, so one press flips it once. The
                    ' message itself still falls through to Return False.
                    Case Keys.D
                        If m.Msg = WM_KEYUP Then
                            If (Control.ModifierKeys And Keys.Alt) AndAlso (Control.ModifierKeys And Keys.Control) Then
                                If IsDebug Then
                                    MsgboxA("Exiting debug mode.", Nothing, MsgBoxStyle.OkOnly)
                                    IsDebug = False
                                    Try
                                        ' Failures from FLSetDebugLoggingMode are swallowed so the
                                        ' toggle and the notifications below still happen.
                                        FLSetDebugLoggingMode(0)
                                    Catch ex As Exception
                                    End Try
                                Else
                                    MsgboxA("Entering debug mode.", Nothing, MsgBoxStyle.OkOnly)
                                    IsDebug = True
                                    Try
                                        FLSetDebugLoggingMode(&HFF)
                                    Catch ex As Exception
                                    End Try
                                    DebugOutput("clear")
                                    DebugOutput("******  Entering debug from CTRL+ALT+D ***********")
                                End If
                                ' Copies the new flag into whichever of these objects currently
                                ' exist.
                                If RedlineEntitiesObj IsNot Nothing Then RedlineEntitiesObj.IsDebug = IsDebug
                                If SymbolObj IsNot Nothing Then SymbolObj.InDebugMode = IsDebug
                            End If
                        End If

                    Case Keys.L
                        If m.Msg = WM_KEYUP Then
                            If (Control.ModifierKeys And Keys.Alt) AndAlso (Control.ModifierKeys And Keys.Control) Then
                                If MsgboxA("Delete log files?", "Delete Log files", MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = DialogResult.Yes Then
                                    ' Deletes every .log file in gVars.LogFolder. A file that
                                    ' cannot be deleted is reported, and the loop continues with
                                    ' the rest.
                                    For Each s As String In System.IO.Directory.GetFiles(gVars.LogFolder, "*.log")
                                        Try
                                            System.IO.File.Delete(s)
                                        Catch ex As Exception
                                            HandleError(True, Nothing, "Could not delete: " & s, "MessageFilterClass.PreFilterMessage")
                                        End Try
                                    Next
                                End If
                            End If
                        End If

                    Case Keys.V
                        If (Control.ModifierKeys And Keys.Control) Then
                            DebugOutput("PreFilterMessage: " & VirtualKeyCode.ToString)
                            ' In AcornFindDrawingMode, Ctrl+V is left to reach the focused control
                            ' normally instead of being raised as an event.
                            If gVars.AcornFindDrawingMode Then Return False
                            HandleKeyEvent(VirtualKeyCode, m.Msg)
                            Return True
                        End If

                    Case &H42, &H46, &H49, &H50, &H52, &H54
                        ' Without Ctrl held, these keys fall through to Return False and are
                        ' dispatched normally.
                        If (Control.ModifierKeys And Keys.Control) Then
                            DebugOutput("PreFilterMessage: " & VirtualKeyCode.ToString)
                            HandleKeyEvent(VirtualKeyCode, m.Msg)
                            Return True
                        End If

                End Select
            End If
            Return False
        Catch ex As Exception
            ' Any exception is reported and the message is let through rather than swallowed.
            HandleError(True, ex, "", "MessageFilterClass.PreFilterMessage")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Builds full key data from the virtual key and the modifiers held at this moment. For
    ''' example, Ctrl+V gives Keys.V Or Keys.Control (&amp;H56 Or &amp;H20000), so the resulting
    ''' KeyEventArgs has KeyCode V and Control True. EventType selects which event fires; any other
    ''' message type raises nothing.
    ''' </summary>
    Private Sub HandleKeyEvent(ByVal KeyData As Integer, ByVal EventType As Integer)
        If Control.ModifierKeys And Keys.Alt Then KeyData = KeyData Or CInt(Keys.Alt)
        If Control.ModifierKeys And Keys.Control Then KeyData = KeyData Or CInt(Keys.Control)
        If Control.ModifierKeys And Keys.Shift Then KeyData = KeyData Or CInt(Keys.Shift)
        Dim kea As New KeyEventArgs(KeyData)
        If EventType = WM_KEYDOWN Then RaiseEvent KeyDown(kea)
        If EventType = WM_KEYUP Then RaiseEvent KeyUp(kea)
    End Sub

End Class
