' Embeds a numbered drawing window, opened through Declare_APIs, inside a WinForms panel or form,
' and converts rectangles between that window's coordinate space and client pixels. A caller opens
' the window with one of the OpenGalriNexWindow overloads, which record the host and delegate to
' OpenOnHandle to pick a channel. UpdateExtents must then run to cache the current coordinate
' extents and the pixel size of the drawing area. FLRectToPixelRect scales with those cached
' values, so it needs UpdateExtents to have run after every pan, zoom or resize.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports DevComponents.AdvTree

Public Class GalriNexWindow
    Dim mChannel As Integer
    Dim mParentForm As Form
    Dim mParentHandle As IntPtr
    Dim mFLHandle As IntPtr
    Dim mParentPanel As Panel
    Dim mIsUsed As Boolean
    Dim mParentTab As DevComponents.DotNetBar.DockContainerItem
    ''' <summary>
    ''' Holds 1 to 32 for a code returned by OpenDwgWindow, 99 after an exception, and keeps its old
    ''' value after a successful open.
    ''' </summary>
    Dim mWindowOpenError As Integer     'how did the last attempt to open a window work out?
    Dim mIsClosing As Boolean = False
    Dim mIsCompare As Boolean = False

    Private Structure EXTENTS_STRUCT
        Dim X1 As Double
        Dim Y1 As Double
        Dim X2 As Double
        Dim Y2 As Double
    End Structure

    ''' <summary>
    ''' Cached by UpdateExtents and read by FLRectToPixelRect; stays all zero until UpdateExtents
    ''' first runs.
    ''' </summary>
    Dim mCurWindowExtents As EXTENTS_STRUCT

    ''' <summary>
    ''' Pixel size of the drawing area, derived in UpdateExtents from the panel size minus scroll
    ''' bar, gauge and tab allowances.
    ''' </summary>
    Dim mFLWindowHeight As Integer
    Dim mFLWindowWidth As Integer

    Public ReadOnly Property ParentHandle() As IntPtr
        Get
            Return mParentHandle
        End Get
    End Property

    Public Property IsCompare() As Boolean
        Get
            Return mIsCompare
        End Get
        Set(value As Boolean)
            mIsCompare = value
        End Set
    End Property

    Public Property IsClosing() As Boolean
        Get
            Return mIsClosing
        End Get
        Set(ByVal value As Boolean)
            mIsClosing = value
        End Set
    End Property

    Public ReadOnly Property WindowOpenError() As Integer
        Get
            Return mWindowOpenError
        End Get
    End Property

    Public ReadOnly Property Channel() As Integer
        Get
            Return mChannel
        End Get
    End Property

    Public ReadOnly Property FLWindowHandle() As IntPtr
        Get
            ' Returns the window parent of the stored handle rather than the handle itself.
            Return Declare_APIs.GetParent(mFLHandle)
        End Get
    End Property

    Public Property ParentForm() As Form
        Get
            Return mParentForm
        End Get
        Set(ByVal value As Form)
            mParentForm = value
        End Set
    End Property

    Public Property ParentPanel() As Panel
        Get
            Return mParentPanel
        End Get
        Set(ByVal value As Panel)
            mParentPanel = value
        End Set
    End Property

    Public Property ParentTab() As DevComponents.DotNetBar.DockContainerItem
        Get
            Return mParentTab
        End Get
        Set(ByVal value As DevComponents.DotNetBar.DockContainerItem)
            mParentTab = value
        End Set
    End Property

    Public Property IsUsed() As Boolean
        Get
            Return mIsUsed
        End Get
        Set(ByVal value As Boolean)
            mIsUsed = value
        End Set
    End Property

    Public Function OpenGalriNexWindow(ByVal ThisPanel As Panel, ByVal X As Integer, ByVal Y As Integer, ByVal W As Integer, ByVal H As Integer) As Integer
        Try
            ' Clearing the form marks the panel as the host; UpdateExtents later reads its size
            ' through mParentPanel.
            mParentForm = Nothing
            mParentPanel = ThisPanel
            mParentHandle = ThisPanel.Handle
            Return OpenOnHandle(mParentHandle, X, Y, W, H)
        Catch ex As Exception
            Module1.HandleError(True, ex, "", "GalriNexWindowCollection.OpenGalriNexWindow")
            mWindowOpenError = 99
        End Try
        Return 0
    End Function

    Public Function OpenGalriNexWindow(ByVal ThisForm As Form, ByVal X As Integer, ByVal Y As Integer, ByVal W As Integer, ByVal H As Integer) As Integer
        Try
            ' The panel field is left unchanged here, so UpdateExtents still reads whatever panel
            ' was set before, or fails if none was.
            mParentForm = ThisForm
            mParentHandle = ThisForm.Handle
            Return OpenOnHandle(mParentHandle, X, Y, W, H)
        Catch ex As Exception
            Module1.HandleError(True, ex, "", "GalriNexWindowCollection.OpenGalriNexWindow")
            mWindowOpenError = 99
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Returns the channel number on success, -10 when the open fails with code 10, and 0 for any
    ''' other failure or an exception.
    ''' </summary>
    Private Function OpenOnHandle(ByVal hWind As IntPtr, ByVal X As Integer, ByVal Y As Integer, ByVal W As Integer, ByVal H As Integer) As Integer
        Dim ChanNum As Integer
        Dim ChanHwnd As System.IntPtr
        Dim NumAttempts As Integer
        Try
            ChanNum = 1
            ChanHwnd = Declare_APIs.OpenDwgWindow(hWind, ChanNum, X, Y, W, H)
            If ChanHwnd.ToInt64 = 2 Then
                'There is a window open already for this channel. Find a free channel
                For NumAttempts = 1 To 100
                    ' Tries channels 2 through 101 in turn. A result from 3 to 32 does not end the
                    ' loop, so only the last attempt's result is judged below.
                    ChanNum = ChanNum + 1
                    ChanHwnd = Declare_APIs.OpenDwgWindow(hWind, ChanNum, X, Y, W, H)
                    ' Example: channel 1 returns 2, channel 2 returns a handle value such as 5000,
                    ' the loop exits, and 2 is returned and stored.
                    If ChanHwnd.ToInt64 > 32 Or ChanHwnd.ToInt64 < 0 Then
                        Exit For
                    End If
                Next NumAttempts

            End If

            ' Results from 1 to 32 are error codes and are kept in WindowOpenError. If all 100
            ' retries return 2, the code stored is 2.
            If ChanHwnd.ToInt64 > 0 And ChanHwnd.ToInt64 <= 32 Then
                Module1.HandleError(False, Nothing, "Could not open a window, error code: " & ChanHwnd.ToString, "GalriNexWindowCollection.mOpenGalriNexWindow")
                mWindowOpenError = ChanHwnd.ToInt32

                If ChanHwnd.ToInt64 = 10 Then
                    Return -10  'No room to open a new window
                Else
                    Return 0    'general error
                End If

            End If

            ' A result of zero or below is not in the error range, so it is stored as the handle
            ' like any valid one.
            mFLHandle = ChanHwnd
            mChannel = ChanNum
            Return ChanNum
        Catch ex As Exception
            Module1.HandleError(True, ex, "", "GalriNexWindowCollection.mOpenGalriNexWindow")
            mWindowOpenError = 99
        End Try

        Return 0
    End Function

    Public Sub UpdateExtents()
        Dim X1 As Double
        Dim Y1 As Double
        Dim X2 As Double
        Dim Y2 As Double
        Try

            ' Channel is 0 until an open has succeeded.
            Call Declare_APIs.GetWindowCoords(Channel, X1, Y1, X2, Y2)
            mCurWindowExtents.X1 = X1
            mCurWindowExtents.Y1 = Y1
            mCurWindowExtents.X2 = X2
            mCurWindowExtents.Y2 = Y2

            Dim HasScrollBars As Integer = Declare_APIs.GetFLStatus(Channel, STATUSTYPE.SCROLLBARS_ON)
            Dim HasLayoutTabs As Integer = Declare_APIs.GetFLStatus(Channel, STATUSTYPE.LAYOUT_TABS_ON)
            Dim HasGasGauge As Integer = Declare_APIs.GetFLStatus(Channel, STATUSTYPE.GASGAUGE_ON)

            'Figure out the pixel dimensions of the FL Window
            mFLWindowHeight = mParentPanel.Height
            ' Example: a 600 by 400 panel with scroll bars and a gas gauge gives width
            ' 600-16-8=576 and height 400-16=384.
            mFLWindowWidth = mParentPanel.Width

            ' Each status reads as present only when it equals 1. Scroll bars take 16 pixels off both
            ' height and width.
            If HasScrollBars = 1 Then
                mFLWindowHeight = mParentPanel.Height - 16
                mFLWindowWidth = mParentPanel.Width - 16
            End If

            If HasGasGauge = 1 Then
                'A gas gauge takes 8 pixels off the width.
                mFLWindowWidth = mFLWindowWidth - 8
            End If

            If HasLayoutTabs = 1 Then
                ' Resets the height to panel height minus 16 whether or not scroll bars were found.
                mFLWindowHeight = mParentPanel.Height - 16
            End If


        Catch ex As Exception
            Module1.HandleError(True, ex, "", "GalriNexWindowCollection.UpdateExtents")
        End Try

    End Sub

    ''' <summary>
    ''' Multiplies the offset from the cached extents by pixels per unit on each axis. The branch
    ''' depends only on which input corner is larger, not on the direction of the window extents.
    ''' </summary>
    Public Function FLRectToPixelRect(ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double) As Rectangle
        Dim FLExtentX As Double
        Dim FLExtentY As Double

        Dim UnitsPerPixel As Double

        Dim rt As New Rectangle(0, 0, 0, 0)
        Try

            'Get the pixel to FL unit conversion
            'Find the vertical.
            If Y2 > Y1 Then
                ' Example: extents Y1=0 and Y2=200 with a height of 400 give 2 pixels per unit, so
                ' Y1=50 and Y2=80 give Y=100 and Height=60.
                FLExtentY = mCurWindowExtents.Y2 - mCurWindowExtents.Y1
                UnitsPerPixel = mFLWindowHeight / FLExtentY
                rt.Y = CInt((Y1 - mCurWindowExtents.Y1) * (UnitsPerPixel))
                rt.Height = CInt((Y2 - Y1) * UnitsPerPixel)
            Else
                ' Example: extents Y1=100 and Y2=0 with a height of 400 give 4 per unit, so Y1=80
                ' and Y2=60 give Y=min(80,160)=80 and Height=80. Equal Y1 and Y2 also land here
                ' and give a height of 0.
                FLExtentY = mCurWindowExtents.Y1 - mCurWindowExtents.Y2
                UnitsPerPixel = mFLWindowHeight / FLExtentY
                rt.Y = CInt(Math.Min((mCurWindowExtents.Y1 - Y1) * UnitsPerPixel, (mCurWindowExtents.Y1 - Y2) * UnitsPerPixel))
                rt.Height = CInt(Math.Abs((Y1 - Y2) * UnitsPerPixel))
            End If

            'Find the X
            If X2 > X1 Then
                FLExtentX = mCurWindowExtents.X2 - mCurWindowExtents.X1
                UnitsPerPixel = mFLWindowWidth / FLExtentX
                ' Example: extents 0 to 100 across 500 pixels give 5 per unit, so X1=10 and X2=30
                ' give X=50 and Width=100.
                rt.X = CInt((X1 - mCurWindowExtents.X1) * UnitsPerPixel)
                rt.Width = CInt((X2 - X1) * UnitsPerPixel)
            Else
                FLExtentX = mCurWindowExtents.X1 - mCurWindowExtents.X2
                UnitsPerPixel = mFLWindowWidth / FLExtentX
                rt.X = CInt(Math.Min((mCurWindowExtents.X1 - X1) * UnitsPerPixel, (mCurWindowExtents.X1 - X2) * UnitsPerPixel))
                rt.Width = CInt(Math.Abs((X1 - X2) * UnitsPerPixel))
            End If

            Return rt

        Catch ex As Exception
            Module1.HandleError(True, ex, "", "GalriNexWindowCollection.FLRectToPixelRect")
            Return rt
        End Try

    End Function

    Sub New()

    End Sub


End Class
