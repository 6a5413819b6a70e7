Imports System.IO
''' <summary>
''' Reads the licence record at the end of fldata.dll, or fldbdata.dll when IsDbms is set, in
''' CurFolder. Each licence getter rereads when CurFolder differs from the last folder read
''' successfully; before CurFolder is set both are empty, so numeric getters return 0 and Signature
''' returns Nothing.
''' </summary>
Public Class FLDataClass
    'this module is designed to read the information in fstlkdat.dll for Galrinex. This file contains
    'a binary structure defined as FLDATA in fstlkadm
    'the module provides a public property to access to information held in the fstlkdat.dll file

    'Note that this file is repeated in INST, INSO, IRC4, IDG4, SCB4, and SCH4 in Galrinex

    ' FLDATA structure
    Private Structure FLDATASTRUCT

        ''   INT     NetworkCountType;   /* LOCAL/GROUP or DISTRIBUTED */
        Public NetworkCountType As Int32
        ''   INT     DemoSignature;      /* NO or YES */
        Public DemoSignature As Int32
        ''   DATESTRUCT  DemoExpireDate;
        Public DemoExpireDate As EXPIRE_DATESTRUCT
        ''   char    Signature[25];      /* length returned by FGetControlNumber */
        Public Signature As String                   ' FGetControlNumber returns 15 characters plus added trailing 'V'
        ''   INT     SerialNumber;       /* stored product serial number */    
        Public SerialNumber As Int32
        ''   INT     NetworkUserCount;   /* Number of network users */
        Public NetUserCount As Int32
        ''   INT FAR  *PermissionKeys;   /* Permission Keys (see FLPERMISSION.H) */    
        Public PermissionKeys() As Int32
        ''   INT     IsFLProfessional;   /* NO or YES */
        Public IsFLProfessional As Int32
        ''   INT     AllowME10;          /* NO or YES */
        Public AllowME10 As Int32
        ''   INT     AllowINSO;          /* NO or YES */
        Public AllowINSO As Int32
        ''   INT     AllowDGN;           /* NO or YES */
        Public AllowDGN As Int32
        ''   SHORT   RedPermission;      /* NO or YES */
        Public RedPermission As Int16
        ''   SHORT   LinkPermission;     /* NO or YES */
        Public LinkPermission As Int16

    End Structure

    ''' <summary>
    ''' Four shorts, 8 bytes, matching the four ReadInt16 calls.
    ''' </summary>
    Private Structure EXPIRE_DATESTRUCT
        Public Yr, Mon, Day As Short
        Public unused As Short
    End Structure

    Private mIsDbms As Boolean

    Private mCurFolder As String = ""
    Private mLastFolderRead As String = ""

    Private mCurFLData As FLDATASTRUCT

    ''' <summary>
    ''' Changing IsDbms alone does not trigger a reread; the cache is keyed on the folder only.
    ''' </summary>
    Public Property IsDbms() As Boolean
        Get
            Return mIsDbms
        End Get
        Set(ByVal value As Boolean)
            mIsDbms = value
        End Set
    End Property

    Public ReadOnly Property IsSingleUser() As Boolean
        Get
            Dim ReturnValue As Boolean

            ' this will read the new info if the current folder is different than last read
            If mCurFolder <> mLastFolderRead Then
                mReadFLData()
            End If

            ' A negative count makes both IsSingleUser and IsNetworkVersion false.
            If mCurFLData.NetUserCount = 0 Then
                ReturnValue = True
            Else
                ReturnValue = False
            End If


            Return (ReturnValue)
        End Get
    End Property
    Public ReadOnly Property IsNetworkVersion() As Boolean
        Get
            Dim ReturnValue As Boolean

            ' this will read the new info if the current folder is different than last read
            If mCurFolder <> mLastFolderRead Then
                mReadFLData()
            End If

            If mCurFLData.NetUserCount > 0 Then
                ReturnValue = True
            Else
                ReturnValue = False
            End If


            Return (ReturnValue)
        End Get
    End Property

    Public ReadOnly Property IsDistributedNetwork() As Boolean
        Get
            Dim ReturnValue As Boolean

            ' this will read the new info if the current folder is different than last read
            If mCurFolder <> mLastFolderRead Then
                mReadFLData()
            End If

            If mCurFLData.NetUserCount > 0 And mCurFLData.NetworkCountType = 1 Then
                ReturnValue = True
            Else
                ReturnValue = False
            End If

            Return (ReturnValue)
        End Get
    End Property
    Public ReadOnly Property IsProfessional() As Boolean
        Get
            Dim ReturnValue As Boolean

            ' this will read the new info if the current folder is different than last read
            If mCurFolder <> mLastFolderRead Then
                mReadFLData()
            End If

            ' Only exactly 1 counts as yes; other nonzero values give False.
            If mCurFLData.IsFLProfessional = 1 Then
                ReturnValue = True
            Else
                ReturnValue = False
            End If

            Return (ReturnValue)
        End Get
    End Property
    Public ReadOnly Property AllowDGN() As Boolean
        Get
            Dim ReturnValue As Boolean

            ' this will read the new info if the current folder is different than last read
            If mCurFolder <> mLastFolderRead Then
                mReadFLData()
            End If

            If mCurFLData.AllowDGN = 1 Then
                ReturnValue = True
            Else
                ReturnValue = False
            End If

            Return (ReturnValue)
        End Get
    End Property
    Public ReadOnly Property Signature() As String
        Get
            ' this will read the new info if the current folder is different than last read
            If mCurFolder <> mLastFolderRead Then
                mReadFLData()
            End If

            Return (mCurFLData.Signature)
        End Get
    End Property

    Public ReadOnly Property VersionStr() As String
        Get
            ' this will read the new info if the current folder is different than last read
            If mCurFolder <> mLastFolderRead Then
                mReadFLData()
            End If
            ' DBMS returns the last character, others the last two; a signature of "ABC12V" gives
            ' "V" or "2V".
            If mIsDbms Then
                Return (Microsoft.VisualBasic.Right(mCurFLData.Signature, 1))
            Else
                'were Fl and FLus since Fl has a signature of 26 ending with a P.
                'or INST/SPS since they have a signature of 25 ending with a V
                Return (Microsoft.VisualBasic.Right(mCurFLData.Signature, 2))
            End If
        End Get
    End Property
    Public ReadOnly Property ProductType() As String
        Get
            ' this will read the new info if the current folder is different than last read
            If mCurFolder <> mLastFolderRead Then
                mReadFLData()
            End If
            If mIsDbms Then
                ' The count is checked first, so NetworkCountType is ignored for single use; any
                ' type other than 1 means a plain network, and a negative count lands there too.
                If mCurFLData.NetUserCount = 0 Then
                    Return ("DBMSSingle")
                ElseIf mCurFLData.NetworkCountType = 1 Then
                    Return ("DBMSDistNetwork")
                Else
                    Return ("DBMSNetwork")
                End If
            Else
                If mCurFLData.NetUserCount = 0 Then
                    Return ("FLSingle")
                ElseIf mCurFLData.NetworkCountType = 1 Then
                    Return ("FLDistNetwork")
                Else
                    Return ("FLNetwork")
                End If
            End If

        End Get
    End Property

    Public ReadOnly Property UserCount() As Integer
        Get
            ' this will read the new info if the current folder is different than last read
            If mCurFolder <> mLastFolderRead Then
                mReadFLData()
            End If

            Return (mCurFLData.NetUserCount)
        End Get
    End Property

    Public ReadOnly Property SerialNumber() As Integer
        Get
            ' this will read the new info if the current folder is different than last read
            If mCurFolder <> mLastFolderRead Then
                mReadFLData()
            End If
            Return (mCurFLData.SerialNumber)
        End Get
    End Property

    Public Property CurFolder() As String
        Get
            Return (mCurFolder)
        End Get
        Set(ByVal value As String)
            mCurFolder = value
            ' The trailing slash lets the file name be appended directly and makes "C:\x" and
            ' "C:\x\" compare equal, so no reread.
            If Not (mCurFolder.EndsWith("\")) Then
                mCurFolder &= "\"
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns True only after every field is read. A missing file shows a message and leaves
    ''' mLastFolderRead unchanged, so each later getter call tries again and shows the message
    ''' again.
    ''' </summary>
    Private Function mReadFLData(Optional ByVal TryCount As Integer = 0) As Boolean
        Dim FLDataFile As String
        Dim mFLDataStream As FileStream = Nothing
        Dim FLDataLen As Int32
        Dim mBinReader As BinaryReader = Nothing

        ' set the file name depending if this is a DBMS file or not
        If mIsDbms Then
            FLDataFile = mCurFolder & "fldbdata.dll"
        Else
            FLDataFile = mCurFolder & "fldata.dll"
        End If


        If File.Exists(FLDataFile) Then
            ' Field sizes 4+4+8+24+4+4+88+16+2+2 add up to the 156 bytes read from the end. A file
            ' shorter than 156 bytes gives a negative Position, which throws and takes the retry
            ' path.
            Try
                TryCount += 1
                DebugOutput("ReadFLData: TryCount = " & TryCount)
                ' The first field in this file is an long/Int32 that contains the *turn of a FLDATA structure
                ' FLDATA is defined in FSTLKADM
                ' we need to determine where the last structure starts and then read the next four bytes to determine
                ' if we have a FL WorkGroup or Distributed version of FL
                mFLDataStream = File.Open(FLDataFile, FileMode.Open, FileAccess.Read, FileShare.Read)
                ' The reader decodes UTF-8, so ReadChars(24) consumes 24 bytes only while the
                ' signature is ASCII. The signature must contain a null, or Left gets -1 and
                ' throws into the retry path. Opening also fails while another process holds the
                ' file for writing.
                mBinReader = New BinaryReader(mFLDataStream)

                ' the FLDATA structure is 156 bytes long and sits at the end of the file
                FLDataLen = mFLDataStream.Length - 156  '4 * 39)

                'set Stream position to the first byte of the *turn integer
                mFLDataStream.Position = FLDataLen

                ' read the first 156 bytes but we are only interested in •the first 4 - *turn
                mCurFLData.NetworkCountType = mBinReader.ReadInt32

                'Demo signature (four bytes)
                mCurFLData.DemoSignature = mBinReader.ReadInt32

                ' demo expiration date (4 X 2 bytes) 
                mCurFLData.DemoExpireDate.Yr = mBinReader.ReadInt16
                mCurFLData.DemoExpireDate.Mon = mBinReader.ReadInt16
                mCurFLData.DemoExpireDate.Day = mBinReader.ReadInt16
                mCurFLData.DemoExpireDate.unused = mBinReader.ReadInt16

                ' signature is a char array of 25 charactrs each one byte
                mCurFLData.Signature = mBinReader.ReadChars(24)

                ' remove the trailing nulls if present
                mCurFLData.Signature = Left(mCurFLData.Signature, InStr(mCurFLData.Signature, ControlChars.NullChar) - 1)

                'SerialNumber (one int32 4 byte)
                mCurFLData.SerialNumber = mBinReader.ReadInt32

                'NetUserCount int32 4 byte)
                mCurFLData.NetUserCount = mBinReader.ReadInt32

                ' init the permission keys as per the way that galrinex does it.
                ReDim mCurFLData.PermissionKeys(22)
                ' PermissionKeys array of 22 Int32's (88 bytes)
                For X As Integer = 0 To 21
                    ' ReDim (22) gives 23 slots; only 0 to 21 are read, 88 bytes, and slot 22
                    ' stays 0.
                    mCurFLData.PermissionKeys(X) = mBinReader.ReadInt32
                Next

                'IsFLProfessional Int32
                mCurFLData.IsFLProfessional = mBinReader.ReadInt32

                ' allowME10 Int32
                mCurFLData.AllowME10 = mBinReader.ReadInt32

                'AllowINSO Int32
                mCurFLData.AllowINSO = mBinReader.ReadInt32

                'AllowDGN Int32
                mCurFLData.AllowDGN = mBinReader.ReadInt32

                'RedPermission Short
                mCurFLData.RedPermission = mBinReader.ReadInt16

                'LinkPermission Short
                mCurFLData.LinkPermission = mBinReader.ReadInt16

                ' Reached only when all fields were read; mLastFolderRead is updated after this,
                ' so a partial read never counts as cached.
                mBinReader.Close()
                mFLDataStream.Close()

                ' set this so that we can compare the read folder after a folder change
                ' we only read the file if the next button was pressed and the next folder is read
                mLastFolderRead = mCurFolder
                Return True
            Catch ex As Exception
                DebugOutput("ReadFLData: error = " & ex.ToString)
                ' TryCount rises before each attempt, giving ten attempts and nine one-second
                ' sleeps, up to about nine seconds blocking the caller.
                If TryCount < 10 Then
                    System.Threading.Thread.Sleep(1000)
                    mReadFLData(TryCount)
                End If
                If mBinReader IsNot Nothing Then
                    mBinReader.Close()
                End If
                If mFLDataStream IsNot Nothing Then
                    mFLDataStream.Close()
                End If
                ' Clearing the cached folder forces the next getter to read again.
                mLastFolderRead = ""
                Return False
            End Try
        Else
            ' File doesn't exists so reset display values so that the user won't update the FL settings
            MsgBox(FLDataFile & " does not exist!")
            Return False
        End If
    End Function

End Class
