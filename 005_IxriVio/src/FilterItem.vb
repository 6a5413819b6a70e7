''' <summary>
''' Holds one filter's description, extension and names; the constructor sets DisplayDesc, so
''' ToString returns Desc until DisplayDesc is cleared, then DisplayInINI.
''' </summary>
Public Class FilterItem
    Public Desc As String
    Public Ext As String
    Public DisplayInINI As String
    Public FilterName As String
    Public DisplayDesc As Boolean

    Public Sub New()
        DisplayDesc = True
    End Sub
    Public Overrides Function ToString() As String
        If DisplayDesc Then
            Return Desc
        Else
            Return DisplayInINI
        End If
    End Function
End Class
