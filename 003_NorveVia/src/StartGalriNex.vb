''' <summary>
''' Opens a GalriNex drawing window inside a parent control and returns its channel number, or 0 on
''' failure. The steps run in a fixed order: read the parent's handle, load the engine DLL, log in,
''' then call OpenDwgWindow starting at channel 1. The module's public fields hold state shared with
''' other code, and FindAndLoadGalriNexEngine stores the library handle in FLEngineHndl.
''' </summary>
Module StartGalriNex
    Public CB_Delegate As EventCallBack
    Public Channel As Integer
    Public GalriNexVersion As Integer
    Public FLEngineHndl As IntPtr
    Public GalriNexDir As String

    Public Function OpenGalriNexWindow(ByVal ParentObj As Object, ByVal X As Integer, ByVal Y As Integer, ByVal W As Integer, ByVal H As Integer) As Integer
        Dim hWind As IntPtr
        Dim ReturnCode As IntPtr
        Try
            ' Late binding: any object with a Handle member works, and a missing member lands in
            ' the Catch.
            hWind = ParentObj.Handle
        Catch Ex As Exception
            MsgBoxA("The object you are trying to attach GalriNex to does not have a window handle property ('hWind')!", MsgBoxStyle.OkOnly)
            OpenGalriNexWindow = 0 'Failure
            Exit Function
        End Try

        If Not FindAndLoadGalriNexEngine() Then Return 0

        If Not Login(Login_UserName, Login_Password) Then
            If Not InSilentMode Then MsgBoxA("Login Failed!", MsgBoxStyle.OkOnly)
            LogObj.LogProgress("Could not open a GalriNex window, error code: " & ReturnCode.ToString, False)
            Return 0
        End If

        Dim ChannelNo As Int32 = 1
        ReturnCode = OpenDwgWindow(hWind, ChannelNo, X, Y, W, H)
        ' A result of 2 starts a scan from channel 2 upward. For example, if channel 3 returns 40,
        ' the loop exits with ChannelNo 3. Count caps the scan at 500 tries.
        If ReturnCode.ToInt64 = 2 Then
            Dim Count As Integer = 1
            Do
                ChannelNo += 1
                ReturnCode = OpenDwgWindow(hWind, ChannelNo, X, Y, W, H)
                If ReturnCode.ToInt64 > 32 Then Exit Do
                Count += 1
                If Count > 500 Then Exit Do
            Loop
        End If

        ' Results of 32 or below count as failure, including when the scan hits its cap.
        If ReturnCode.ToInt64 <= 32 Then
            LogObj.HandleError(True, "Could not open a GalriNex window, error code: " & ReturnCode.ToString, "OpenGalriNexWindow")
            Return 0
        End If

        Return ChannelNo
    End Function

    Public Function FindAndLoadGalriNexEngine() As Boolean
        Dim RetVal As Boolean = False

        ' The engine DLL is loaded from this assembly's own folder, not from GalriNexDir.
        FLEngineHndl = LoadLibrary(IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "\flengine.dll")
        ' LoadLibrary returns zero when it fails, and FLEngineHndl keeps that value either way.
        If FLEngineHndl = IntPtr.Zero Then
            MsgBoxA("Failed to load the GalriNex Engine!", MsgBoxStyle.OkOnly)
        Else
            RetVal = True
        End If

        Return RetVal
    End Function
End Module
