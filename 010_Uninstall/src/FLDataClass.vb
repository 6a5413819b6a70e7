Imports System.Threading

Public Class FLDataClass

    ''' <summary>
    ''' Defines the structure of the DEMO_EXPIRE_DATE_STRUCT defined in Win16\WINAPI.H
    ''' </summary>
    Public Structure EXPIRE_DATESTRUCT
        Dim Yr As Short
        Dim Mon As Short
        Dim Day As Short
        Dim unused As Short
    End Structure

    Private mNetworkCountType As Integer      ' 0 = old network type license; 1 = distributed license
    Private mDemoSignature As Integer
    Private mDemoExpireDate As EXPIRE_DATESTRUCT
    Private mSignature As String
    Private mSerialNumber As Integer
    Private mNetUserCount As Integer
    Private mPermissionKeys() As Integer
    Private mIsFLProfessional As Integer      ' (0 - False, 1 = True)
    Private mAllowME10 As Integer             ' not used in V1.0 (1 = true)
    Private mAllowINSO As Integer             ' not used in V1.0 (1 = true)
    Private mAllowDGN As Integer              ' is always false V1.0
    Private mRedPermission As Short           ' not used V_1.0
    Private mLinkPermission As Short          ' not used V_1.0

    ''' <summary>
    ''' Read only property for determine if the installed License is an MTC/PTC License
    ''' </summary>
    Public ReadOnly Property IsDistributedNetwork() As Boolean
        Get
            ' Only the value 1 counts as distributed; any other value reads as the old network
            ' type.
            If mNetworkCountType = 1 Then
                IsDistributedNetwork = True
            Else
                IsDistributedNetwork = False
            End If
        End Get
    End Property

    ''' <summary>
    ''' Read only property for determine if the installed License is a Network License
    ''' </summary>
    Public ReadOnly Property IsNetwork() As Boolean
        Get
            If mNetUserCount > 0 Then
                IsNetwork = True
            Else
                IsNetwork = False
            End If
        End Get
    End Property

    ''' <summary>
    ''' Read only property for determine the ProducType as a string
    ''' </summary>
    Public ReadOnly Property ProductTypeForInstall() As String
        Get
            ' A serial number of -2 marks a demo and is checked first, so a demo is never reported
            ' as single or network whatever its user count.
            If mSerialNumber = -2 Then
                ProductTypeForInstall = "fldemo"
            Else
                If mNetUserCount = 0 Then
                    ProductTypeForInstall = "flsingle"
                Else
                    ProductTypeForInstall = "flnetwork"
                End If
            End If
        End Get
    End Property

    ''' <summary>
    ''' Read only property for retrieving the current License's Checksum
    ''' </summary>
    Public ReadOnly Property Signature() As String
        Get
            Return mSignature
        End Get
    End Property

    ''' <summary>
    '''Read only property for retrieving the current License's Serial Number
    ''' </summary>
    Public ReadOnly Property SerialNumber() As Integer
        Get
            Return mSerialNumber
        End Get
    End Property

    ''' <summary>
    ''' Read only property for retrieving the current License's User Count
    ''' </summary>
    Public ReadOnly Property UserCount() As Integer
        Get
            Return mNetUserCount
        End Get
    End Property

    ''' <summary>
    '''Read only property for if the installed License is a Professional License
    ''' </summary>
    Public ReadOnly Property IsProfessional() As Boolean
        Get
            If mIsFLProfessional = 1 Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property
    ''' <summary>
    ''' Function for Reading the License Data from flkey4.dat and _set the propery values
    ''' </summary>
    Public Function ReadFLData(ByVal FLDataFile As String, Optional ByVal TryCount As Integer = 0) As Boolean

        Dim oFile As System.IO.FileStream = Nothing
        Dim oFileSize As Integer
        Dim oBinaryReader As System.IO.BinaryReader = Nothing

        If System.IO.File.Exists(FLDataFile) Then
            Try
                ' Counted before opening, so the first call with the default 0 is attempt 1.
                TryCount += 1
                ' Only shares read access, so the open fails while another process holds the file
                ' for writing; those failures go through the retry path.
                oFile = System.IO.File.Open(FLDataFile, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)

                oBinaryReader = New System.IO.BinaryReader(oFile)

                ' The licence record is the last 156 bytes of the file: 4+4 (type, demo signature)
                ' + 8 (date) + 24 (signature chars, one byte each) + 4+4 (serial, users) + 88 (22
                ' keys) + 16 (four flags) + 4 (two shorts) = 156. A file shorter than that gives a
                ' negative position, which throws and is retried like a lock.
                oFileSize = oFile.Length - 156
                oFile.Position = oFileSize

                ' Fields must be read in exactly this order and width; any change shifts every
                ' later field.
                mNetworkCountType = oBinaryReader.ReadInt32
                mDemoSignature = oBinaryReader.ReadInt32

                mDemoExpireDate.Yr = oBinaryReader.ReadInt16
                mDemoExpireDate.Mon = oBinaryReader.ReadInt16
                mDemoExpireDate.Day = oBinaryReader.ReadInt16
                mDemoExpireDate.unused = oBinaryReader.ReadInt16

                mSignature = oBinaryReader.ReadChars(24)
                ' Keeps only the text before the first null terminator of the fixed 24-character
                ' field.
                mSignature = Left$(mSignature, InStr(mSignature, vbNullChar) - 1)

                mSerialNumber = oBinaryReader.ReadInt32
                mNetUserCount = oBinaryReader.ReadInt32

                ReDim mPermissionKeys(22)

                'Read the Permission keys
                For i As Integer = 0 To 21

                    mPermissionKeys(i) = oBinaryReader.ReadInt32

                Next

                mIsFLProfessional = oBinaryReader.ReadInt32
                mAllowME10 = oBinaryReader.ReadInt32
                mAllowINSO = oBinaryReader.ReadInt32
                mAllowDGN = oBinaryReader.ReadInt32
                mRedPermission = oBinaryReader.ReadInt16
                mLinkPermission = oBinaryReader.ReadInt16

                oBinaryReader.Close()
                oFile.Close()

                ReadFLData = True

            Catch ex As Exception

                Dim retryResult As Boolean = False

                ' Retries at most 10 attempts in all, with one-second pauses between them (about
                ' nine seconds of waiting at most); the tenth failure returns False.
                If TryCount < 10 Then

                    Thread.Sleep(1000)
                    retryResult = ReadFLData(FLDataFile, TryCount)

                End If

                If Not oBinaryReader Is Nothing Then
                    oBinaryReader.Close()
                End If
                If Not oFile Is Nothing Then
                    oFile.Close()
                End If

                ReadFLData = retryResult
            End Try
        Else
            MsgBox(FLDataFile & " does not exist!")
            ReadFLData = False
        End If

    End Function

End Class
