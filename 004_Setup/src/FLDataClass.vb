' Reads a fixed block at the end of a data file into license fields and exposes them through
' read-only properties. ReadFLData must succeed before the properties mean anything. Until then
' the numeric fields are 0 and Signature is Nothing, so ProductTypeForInstall reports flsingle. If
' a read fails, the method calls itself after a one-second pause, for up to ten attempts in total.
Option Compare Text
Imports System.IO
Imports System.Runtime.InteropServices

Public Class FLDataClass
    Dim mNetworkCountType As Integer
    Dim mDemoSignature As Integer
    <StructLayout(LayoutKind.Sequential)> _
    Structure EXPIRE_DATESTRUCT
        Dim Yr As Short
        Dim Mon As Short
        Dim Day As Short
        Dim unused As Short
    End Structure
    Dim mDemoExpireDate As EXPIRE_DATESTRUCT
    Dim mSignature As String
    Dim mSerialNumber As Integer
    Dim mNetUserCount As Integer
    Dim mPermissionKeys() As Integer
    Dim mIsFLProfessional As Integer
    Dim mAllowME10 As Integer
    Dim mAllowINSO As Integer
    Dim mAllowDGN As Integer
    Dim mRedPermission As Short
    Dim mLinkPermission As Short
    Public ReadOnly Property IsDistributedNetwork() As Boolean
        Get
            ' Only a value of exactly 1 counts as distributed; every other value reads as False.
            If mNetworkCountType = 1 Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Public ReadOnly Property IsNetwork() As Boolean
        Get
            If mNetUserCount > 0 Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Public ReadOnly Property ProductTypeForInstall() As String
        Get
            ' The demo serial -2 is checked first, so a demo file reports fldemo whatever its user
            ' count.
            If mSerialNumber = -2 Then 'Demo
                Return "fldemo"
            ElseIf mNetUserCount = 0 Then
                Return "flsingle"
            Else
                Return "flnetwork"
            End If
        End Get
    End Property

    Public ReadOnly Property Signature() As String
        Get
            Return mSignature
        End Get
    End Property

    Public ReadOnly Property SerialNumber() As Integer
        Get
            Return mSerialNumber
        End Get
    End Property

    Public ReadOnly Property UserCount() As Integer
        Get
            Return mNetUserCount
        End Get
    End Property

    Public ReadOnly Property IsProfessional() As Boolean
        Get
            If mIsFLProfessional = 1 Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Public Function ReadFLData(ByVal FLDataFile As String, Optional ByVal TryCount As Integer = 0) As Boolean
        If File.Exists(FLDataFile) Then
            Dim dataStream As FileStream = Nothing
            Dim fLDataPos As Integer
            Dim fileReader As BinaryReader = Nothing
            Try
                'Open the file stream
                TryCount += 1
                dataStream = File.Open(FLDataFile, FileMode.Open, FileAccess.Read, FileShare.Read)
                fileReader = New BinaryReader(dataStream)

                ' The block starts 156 bytes before the end of the file. The sizes are 4+4 for the
                ' two leading counts, 8 for the date, 24 for the signature, 4+4 for the serial and
                ' user count, 88 for 22 permission keys, 4+12 for the four flags and 2+2 for the
                ' two permissions. That adds up to 156 when each signature character takes one
                ' byte.
                fLDataPos = CInt(dataStream.Length - 156)
                dataStream.Position = fLDataPos

                ''''new signature
                mNetworkCountType = fileReader.ReadInt32 'fl_data.networkcounttype
                mDemoSignature = fileReader.ReadInt32 'fl_data.demosignature
                mDemoExpireDate.Yr = fileReader.ReadInt16
                mDemoExpireDate.Mon = fileReader.ReadInt16
                mDemoExpireDate.Day = fileReader.ReadInt16
                mDemoExpireDate.unused = fileReader.ReadInt16

                ' BinaryReader decodes characters as UTF-8 by default, so the byte count equals
                ' the character count only for single-byte characters.
                mSignature = New String(fileReader.ReadChars(24))

                ' Keeps only the text before the first null character; for example "ABC" followed
                ' by nulls becomes "ABC".
                mSignature = Microsoft.VisualBasic.Left(mSignature, InStr(mSignature, vbNullChar) - 1)
                mSerialNumber = fileReader.ReadInt32 'fl_data.serialnumber
                mNetUserCount = fileReader.ReadInt32 'fl_data.netusercount

                ReDim mPermissionKeys(22)

                For i As Integer = 0 To 21
                    mPermissionKeys(i) = fileReader.ReadInt32 'fl_data.permissionkey[i]
                Next

                mIsFLProfessional = fileReader.ReadInt32 'fl_data.FLProfessional;

                mAllowME10 = fileReader.ReadInt32 'fl_data.fAllowME10;
                mAllowINSO = fileReader.ReadInt32 'fl_data.fAllowINSO;
                mAllowDGN = fileReader.ReadInt32 'fl_data.fAllowDGN;
                mRedPermission = fileReader.ReadInt16 'fl_data.nRedPermission;
                mLinkPermission = fileReader.ReadInt16 'fl_data.nLinkPermission;

                fileReader.Close()
                dataStream.Close()
                Return True
            Catch ex As Exception
                Dim retryResult As Boolean = False
                ' Attempts run with TryCount 1 through 10. The tenth failure returns False without
                ' waiting again, so a lasting failure takes about nine seconds.
                If TryCount < 10 Then
                    Threading.Thread.Sleep(1000)
                    retryResult = ReadFLData(FLDataFile, TryCount)
                End If

                ' These streams are closed only after the nested retry returns; the nested attempt
                ' opens its own stream.
                If fileReader IsNot Nothing Then fileReader.Close()
                If dataStream IsNot Nothing Then dataStream.Close()
                Return retryResult
            End Try
        Else
            ' A missing file is reported at once and is never retried.
            MsgBox(FLDataFile & " does not exist!")
            Return False
        End If
    End Function
End Class
