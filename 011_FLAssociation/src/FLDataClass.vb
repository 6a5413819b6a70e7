''' <summary>
''' Reads product and user-count fields from a fixed-size record at the end of fldata.dll, or
''' fldbdata.dll when IsDbms is set, in the folder given by CurFolder, and exposes them as read-only
''' properties. Each getter compares CurFolder with the folder last read successfully and calls
''' mReadFLData only when the two differ, so the file is read once per folder and the result is kept
''' in mCurFLData. Set IsDbms and CurFolder before reading any property: while CurFolder is still
''' empty it equals the empty last-read folder, so nothing is read and zero defaults come back.
''' </summary>
Public Class FLDataClass
    ''' <summary>
    ''' Four 16-bit fields, taking 8 bytes of the record, read in this order.
    ''' </summary>
    Private Structure EXPIRE_DATESTRUCT
        Public Yr As Short           'Short = Int16
        Public Mon As Short
        Public Day As Short
        Public unused As Short
    End Structure

    ''' <summary>
    ''' The field order follows the read order in mReadFLData; PermissionKeys is sized when it is
    ''' read.
    ''' </summary>
    Private Structure FLDATASTRUCT
        Public NetworkCountType As Integer
        Public DemoSignature As Integer
        Public DemoExpireDate As EXPIRE_DATESTRUCT
        Public Signature As String    'String(24)
        Public SerialNumber As Integer
        Public NetUserCount As Integer
        Public PermissionKeys() As Integer
        Public IsFLProfessional As Integer
        Public AllowME10 As Integer
        Public AllowINSO As Integer
        Public AllowDGN As Integer
        Public RedPermission As Short
        Public LinkPermission As Short
    End Structure


    Private mIsDbms As Boolean
    Private mCurFolder As String = ""
    ''' <summary>
    ''' Folder whose file was last read successfully; it is cleared on failure so the next property
    ''' access tries again. Only the folder is compared, so changing IsDbms alone does not cause a
    ''' new read.
    ''' </summary>
    Private mLastFolderRead As String = ""
    ''' <summary>
    ''' Fields are assigned one at a time, so a read that fails partway leaves a mix of new and
    ''' earlier values.
    ''' </summary>
    Private mCurFLData As FLDATASTRUCT

    Public Property IsDbms As Boolean
        Get
            Return mIsDbms
        End Get
        Set(value As Boolean)
            mIsDbms = value
        End Set
    End Property
    Public ReadOnly Property IsNetworkVersion As Boolean
        Get
            If (Me.mCurFolder = Me.mLastFolderRead) = False Then
                mReadFLData()
            End If
            ' Any positive user count means network; zero or a negative count means single.
            If Me.mCurFLData.NetUserCount > 0 Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property
    Public ReadOnly Property IsProfessional As Boolean
        Get
            If (Me.mCurFolder = Me.mLastFolderRead) = False Then
                mReadFLData()
            End If
            If Me.mCurFLData.IsFLProfessional = 1 Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property
    Public ReadOnly Property AllowDGN As Boolean
        Get
            If (Me.mCurFolder = Me.mLastFolderRead) = False Then
                mReadFLData()
            End If
            If Me.mCurFLData.AllowDGN = 1 Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property
    Public ReadOnly Property Signature As String
        Get
            If (Me.mCurFolder = Me.mLastFolderRead) = False Then
                mReadFLData()
            End If
            Return Me.mCurFLData.Signature
        End Get
    End Property
    Public ReadOnly Property VersionStr As String
        Get
            If (Me.mCurFolder = Me.mLastFolderRead) = False Then
                mReadFLData()
            End If
            ' The last character of the signature is used for the DBMS file and the last two
            ' otherwise; Right returns the whole string when it is shorter than that.
            If Me.mIsDbms Then
                Return Right(mCurFLData.Signature, 1)
            Else
                Return Right(mCurFLData.Signature, 2)
            End If
        End Get
    End Property
    Public ReadOnly Property ProductType As String
        Get
            If (Me.mCurFolder = Me.mLastFolderRead) = False Then
                mReadFLData()
            End If
            If Me.mIsDbms Then
                ' A user count of 0 gives Single first; otherwise a NetworkCountType of 1 gives
                ' DistNetwork and any other value gives plain Network.
                If mCurFLData.NetUserCount = 0 Then
                    Return "DBMSSingle"
                ElseIf mCurFLData.NetworkCountType = 1 Then
                    Return "DBMSDistNetwork"
                Else
                    Return "DBMSNetwork"
                End If
            Else
                If mCurFLData.NetUserCount = 0 Then
                    Return "FLSingle"
                ElseIf mCurFLData.NetworkCountType = 1 Then
                    Return "FLDistNetwork"
                Else
                    Return "FLNetwork"
                End If
            End If
        End Get
    End Property
    Public ReadOnly Property UserCount As Integer
        Get
            If (Me.mCurFolder = Me.mLastFolderRead) = False Then
                mReadFLData()
            End If
            Return Me.mCurFLData.NetUserCount
        End Get
    End Property
    Public ReadOnly Property SerialNumber As Integer
        Get
            If (Me.mCurFolder = Me.mLastFolderRead) = False Then
                mReadFLData()
            End If
            Return Me.mCurFLData.SerialNumber
        End Get
    End Property

    Public Property CurFolder As String
        Get
            Return mCurFolder
        End Get
        Set(value As String)
            mCurFolder = value
            ' The trailing backslash lets file names be appended directly, so C:\App becomes
            ' C:\App\ and the file C:\App\fldata.dll.
            If Not mCurFolder.EndsWith("\") Then
                mCurFolder = mCurFolder & "\"
            End If
        End Set
    End Property


    ''' <summary>
    ''' Opens the file for reading, allowing other readers, and reads the record field by field into
    ''' mCurFLData. On an exception it waits one second and tries again, up to 10 attempts in all,
    ''' counted through TryCount.
    ''' </summary>
    Private Function mReadFLData(Optional ByVal TryCount As Integer = 0) As Boolean
        Dim BinReader As IO.BinaryReader = Nothing
        Dim FileStr As IO.FileStream = Nothing
        Dim DllFilename As String
        Dim ByteCount As Integer
        Dim Ct As Integer

        If mIsDbms Then
            DllFilename = mCurFolder & "fldbdata.dll"
        Else
            DllFilename = mCurFolder & "fldata.dll"
        End If

        ' A missing file shows a message and returns without retrying, leaving mLastFolderRead
        ' unchanged.
        If IO.File.Exists(DllFilename) = False Then
            MsgBox(DllFilename & " does not exist!")
            Return False
        End If

        Try
            TryCount = TryCount + 1
            DebugOutput("ReadFLData: TryCount = " & TryCount)
            FileStr = IO.File.Open(DllFilename, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)
            BinReader = New System.IO.BinaryReader(FileStr)

            ' The record is 156 bytes: 4+4, then 8 for the date, 24 for the signature when each
            ' character is one byte, 4+4, 88 for the 22 keys, then 16 for four integers and 4 for
            ' two shorts.
            ByteCount = FileStr.Length - 156
            FileStr.Position = ByteCount

            mCurFLData.NetworkCountType = BinReader.ReadInt32()
            mCurFLData.DemoSignature = BinReader.ReadInt32()
            mCurFLData.DemoExpireDate.Yr = BinReader.ReadInt16()
            mCurFLData.DemoExpireDate.Mon = BinReader.ReadInt16()
            mCurFLData.DemoExpireDate.Day = BinReader.ReadInt16()
            mCurFLData.DemoExpireDate.unused = BinReader.ReadInt16()
            mCurFLData.Signature = New String(BinReader.ReadChars(24))
            ' Cuts the signature at its first null character. With no null in the 24 characters,
            ' InStr gives 0 and Left gets -1, which raises an exception handled by the Catch
            ' below.
            mCurFLData.Signature = Left(mCurFLData.Signature, InStr(mCurFLData.Signature, vbNullChar) - 1)
            mCurFLData.SerialNumber = BinReader.ReadInt32()
            mCurFLData.NetUserCount = BinReader.ReadInt32()
            ' 22 keys are read into slots 0 to 21.
            ReDim mCurFLData.PermissionKeys(22)
            For Ct = 0 To 21
                mCurFLData.PermissionKeys(Ct) = BinReader.ReadInt32()
            Next
            mCurFLData.IsFLProfessional = BinReader.ReadInt32()
            mCurFLData.AllowME10 = BinReader.ReadInt32()
            mCurFLData.AllowINSO = BinReader.ReadInt32()
            mCurFLData.AllowDGN = BinReader.ReadInt32()
            mCurFLData.RedPermission = BinReader.ReadInt16()
            mCurFLData.LinkPermission = BinReader.ReadInt16()

            BinReader.Close()
            FileStr.Close()

            mLastFolderRead = mCurFolder
            Return True
        Catch ex As Exception
            DebugOutput("ReadFLData: error = " & ex.ToString())
            ' Retries by calling itself with the running count, so the nested call adds its own
            ' attempt, sleep and cleanup.
            If TryCount < 10 Then
                System.Threading.Thread.Sleep(1000)
                mReadFLData(TryCount)
            End If
            If BinReader IsNot Nothing Then
                BinReader.Close()
            End If
            If FileStr IsNot Nothing Then
                FileStr.Close()
            End If
            mLastFolderRead = ""
            Return False
        End Try
    End Function
End Class
