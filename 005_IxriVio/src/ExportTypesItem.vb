''' <summary>
''' Holds one export choice: a label returned by ToString, a file extension, and a filter keyword
''' that is matched case-insensitively to "toraster" or "tovector" to set the raster and vector
''' flags.
''' </summary>
Public Class ExportTypesItem
    Private mDisplayStr As String
    Private mExt As String
    Private mFilter As String

    ''' <summary>
    ''' Parameters arrive as label, filter, extension, which differs from the order the fields are
    ''' stored in.
    ''' </summary>
    Sub New(ByVal DisplayStr As String, ByVal Filter As String, ByVal Ext As String)
        mDisplayStr = DisplayStr
        mExt = Ext
        mFilter = Filter
    End Sub

    Public Property DisplayStr() As String
        Get
            DisplayStr = mDisplayStr
        End Get
        Set(ByVal value As String)
            mDisplayStr = value
        End Set
    End Property

    Public Property Ext() As String
        Get
            Ext = mExt
        End Get
        Set(ByVal value As String)
            mExt = value
        End Set
    End Property

    Public ReadOnly Property IsRaster() As Boolean
        Get
            ' Any other filter value, including Nothing, makes both IsRaster and IsVector False.
            If LCase(mFilter) = "toraster" Then
                IsRaster = True
            Else
                IsRaster = False
            End If
        End Get
    End Property

    Public ReadOnly Property IsVector() As Boolean
        Get
            If LCase(mFilter) = "tovector" Then
                IsVector = True
            Else
                IsVector = False
            End If
        End Get
    End Property

    Public Overrides Function ToString() As String
        ToString = mDisplayStr
    End Function
End Class
