''' <summary>
''' What the AppSettings class (built from 004's file) takes from its program: the folder it loads
''' fltools.dll from, and the error report.
''' </summary>
Module AppSettingsHost

    Public ReadOnly Property AppPath() As String
        Get
            Return IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
        End Get
    End Property

    Public Sub HandleError(ByVal DisplayMsg As Boolean, ByVal ex As Exception, ByVal DisplayStr As String, ByVal Procedure As String)
        If LogObj Is Nothing Then
            If DisplayMsg Then MsgBoxA(ex.Message)
        Else
            LogObj.HandleError(DisplayMsg, ex, DisplayStr, Procedure)
        End If
    End Sub

End Module
