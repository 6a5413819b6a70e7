''' <summary>
''' Loads sixteen 16x16 icons from the resources of the module whose instance handle is passed to
''' the constructor, and keeps them in an ImageList keyed by FolderType names. The constructor pairs
''' each FLToolsID resource with the FolderType of the same suffix. It wraps the handle that
''' LoadImage returns with Icon.FromHandle, adds it under that name, and then destroys the handle.
''' FolderImage reads an icon back by the same name string, so a FolderType's numeric value plays no
''' part in the lookup. ENTIRENETWORK, MICROSOFTWINDOWSNETWORK and WORKGROUP have no icon loaded.
''' </summary>
Public Class FolderImageClass
    ''' <summary>
    ''' Filled once in the constructor, with keys that are FolderType member names such as "CDROM".
    ''' </summary>
    Private mImageList As ImageList

    ''' <summary>
    ''' The ANSI entry point is bound by its exact name, and ResourceID goes in as an integer
    ''' resource identifier rather than a string name.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("user32.dll", CharSet:=System.Runtime.InteropServices.CharSet.Ansi, SetLastError:=True, ExactSpelling:=True, EntryPoint:="LoadImageA")> _
    Private Shared Function LoadImage(ByVal Hinstance As System.IntPtr, ByVal ResourceID As Integer, ByVal type As Integer, ByVal width As Integer, ByVal height As Integer, ByVal load As Integer) As System.IntPtr
    End Function
    ''' <summary>
    ''' Releases an icon handle that LoadImage returned, once that icon has been added to the list.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("user32.dll", SetLastError:=True)> _
    Private Shared Function DestroyIcon(ByVal hIcon As System.IntPtr) As Boolean
    End Function
    ''' <summary>
    ''' FLToolsInstance is the module searched for the icon resources, and every load asks for 16x16
    ''' pixels with flags 0.
    ''' </summary>
    Public Sub New(ByVal FLToolsInstance As IntPtr)

        Dim rtnPtr As IntPtr
        Dim iconwidth As Integer = 16
        Dim iconheight As Integer = 16
        Try
            Me.mImageList = New ImageList
            ' Type 1 is IMAGE_ICON; in the same way, FolderType.CDROM later ends up stored under
            ' the key "CDROM" from resource IDI_CDROM = 222.
            rtnPtr = LoadImage(FLToolsInstance, FLToolsID.IDI_DESKTOP, 1, iconwidth, iconheight, 0)
            Me.mImageList.Images.Add(FolderType.DESKTOP.ToString, System.Drawing.Icon.FromHandle(rtnPtr))
            ' The handle is destroyed only after the Add, because destroying it first would leave
            ' Icon.FromHandle wrapping a freed handle; every load below repeats this
            ' add-then-destroy order.
            DestroyIcon(rtnPtr)
            rtnPtr = LoadImage(FLToolsInstance, FLToolsID.IDI_HARDDRIVE, 1, iconwidth, iconheight, 0)
            Me.mImageList.Images.Add(FolderType.HARDDRIVE.ToString, System.Drawing.Icon.FromHandle(rtnPtr))
            DestroyIcon(rtnPtr)
            rtnPtr = LoadImage(FLToolsInstance, FLToolsID.IDI_FOLDEROPEN, 1, iconwidth, iconheight, 0)
            Me.mImageList.Images.Add(FolderType.FOLDEROPEN.ToString, System.Drawing.Icon.FromHandle(rtnPtr))
            DestroyIcon(rtnPtr)
            rtnPtr = LoadImage(FLToolsInstance, FLToolsID.IDI_FOLDERCLOSED, 1, iconwidth, iconheight, 0)
            Me.mImageList.Images.Add(FolderType.FOLDERCLOSED.ToString, System.Drawing.Icon.FromHandle(rtnPtr))
            DestroyIcon(rtnPtr)
            rtnPtr = LoadImage(FLToolsInstance, FLToolsID.IDI_CDROM, 1, iconwidth, iconheight, 0)
            Me.mImageList.Images.Add(FolderType.CDROM.ToString, System.Drawing.Icon.FromHandle(rtnPtr))
            DestroyIcon(rtnPtr)
            rtnPtr = LoadImage(FLToolsInstance, FLToolsID.IDI_FLOPPYDRIVE, 1, iconwidth, iconheight, 0)
            Me.mImageList.Images.Add(FolderType.FLOPPYDRIVE.ToString, System.Drawing.Icon.FromHandle(rtnPtr))
            DestroyIcon(rtnPtr)
            rtnPtr = LoadImage(FLToolsInstance, FLToolsID.IDI_MYDOCUMENTS, 1, iconwidth, iconheight, 0)
            Me.mImageList.Images.Add(FolderType.MYDOCUMENTS.ToString, System.Drawing.Icon.FromHandle(rtnPtr))
            DestroyIcon(rtnPtr)
            rtnPtr = LoadImage(FLToolsInstance, FLToolsID.IDI_MAPPEDDRIVE, 1, iconwidth, iconheight, 0)
            Me.mImageList.Images.Add(FolderType.MAPPEDDRIVE.ToString, System.Drawing.Icon.FromHandle(rtnPtr))
            DestroyIcon(rtnPtr)
            rtnPtr = LoadImage(FLToolsInstance, FLToolsID.IDI_MYNETWORKPLACES, 1, iconwidth, iconheight, 0)
            Me.mImageList.Images.Add(FolderType.MYNETWORKPLACES.ToString, System.Drawing.Icon.FromHandle(rtnPtr))
            DestroyIcon(rtnPtr)
            rtnPtr = LoadImage(FLToolsInstance, FLToolsID.IDI_SHARE, 1, iconwidth, iconheight, 0)
            Me.mImageList.Images.Add(FolderType.SHARE.ToString, System.Drawing.Icon.FromHandle(rtnPtr))
            DestroyIcon(rtnPtr)
            rtnPtr = LoadImage(FLToolsInstance, FLToolsID.IDI_REMOVEABLE, 1, iconwidth, iconheight, 0)
            Me.mImageList.Images.Add(FolderType.REMOVEABLE.ToString, System.Drawing.Icon.FromHandle(rtnPtr))
            DestroyIcon(rtnPtr)
            rtnPtr = LoadImage(FLToolsInstance, FLToolsID.IDI_RAMDISK, 1, iconwidth, iconheight, 0)
            Me.mImageList.Images.Add(FolderType.RAMDISK.ToString, System.Drawing.Icon.FromHandle(rtnPtr))
            DestroyIcon(rtnPtr)
            rtnPtr = LoadImage(FLToolsInstance, FLToolsID.IDI_MYCOMPUTER, 1, iconwidth, iconheight, 0)
            Me.mImageList.Images.Add(FolderType.MYCOMPUTER.ToString, System.Drawing.Icon.FromHandle(rtnPtr))
            DestroyIcon(rtnPtr)
            rtnPtr = LoadImage(FLToolsInstance, FLToolsID.IDI_NETWORKSERVER, 1, iconwidth, iconheight, 0)
            Me.mImageList.Images.Add(FolderType.NETWORKSERVER.ToString, System.Drawing.Icon.FromHandle(rtnPtr))
            DestroyIcon(rtnPtr)
            rtnPtr = LoadImage(FLToolsInstance, FLToolsID.IDI_NETWORKSERVERSHARE, 1, iconwidth, iconheight, 0)
            Me.mImageList.Images.Add(FolderType.NETWORKSERVERSHARE.ToString, System.Drawing.Icon.FromHandle(rtnPtr))
            DestroyIcon(rtnPtr)
            rtnPtr = LoadImage(FLToolsInstance, FLToolsID.IDI_FTPFOLDER, 1, iconwidth, iconheight, 0)
            Me.mImageList.Images.Add(FolderType.FTPFOLDER.ToString, System.Drawing.Icon.FromHandle(rtnPtr))
            DestroyIcon(rtnPtr)


        Catch ex As Exception
            ' A failure part way stops the remaining loads, and the icons added before it stay in
            ' the list.
            HandleError(True, ex, , "FolderImageClass.New")

        End Try

    End Sub
    ''' <summary>
    ''' Resource identifiers passed to LoadImage, whose names pair with FolderType members by
    ''' suffix.
    ''' </summary>
    Private Enum FLToolsID
        IDI_DESKTOP = 217
        IDI_HARDDRIVE = 219
        IDI_FOLDEROPEN = 220
        IDI_FOLDERCLOSED = 221
        IDI_CDROM = 222
        IDI_FLOPPYDRIVE = 223
        IDI_MYDOCUMENTS = 224
        IDI_MAPPEDDRIVE = 225
        IDI_MYNETWORKPLACES = 226
        IDI_SHARE = 227
        IDI_REMOVEABLE = 228
        IDI_RAMDISK = 229
        IDI_ENTIRENETWORK = 230
        IDI_MICROSOFTWINDOWSNETWORK = 231
        IDI_MYCOMPUTER = 232
        IDI_WORKGROUP = 233
        IDI_NETWORKSERVER = 234
        IDI_NETWORKSERVERSHARE = 235
        IDI_FTPFOLDER = 236
    End Enum
    ''' <summary>
    ''' The key set for FolderImage, where only the member name matters because it becomes the
    ''' ImageList key.
    ''' </summary>
    Public Enum FolderType
        DESKTOP = 0
        HARDDRIVE = 1
        FOLDEROPEN = 2
        FOLDERCLOSED = 3
        CDROM = 4
        FLOPPYDRIVE = 5
        MYDOCUMENTS = 6
        MAPPEDDRIVE = 7
        MYNETWORKPLACES = 8
        SHARE = 9
        REMOVEABLE = 10
        RAMDISK = 11
        ENTIRENETWORK = 12
        MICROSOFTWINDOWSNETWORK = 13
        MYCOMPUTER = 14
        WORKGROUP = 15
        NETWORKSERVER = 16
        NETWORKSERVERSHARE = 17
        FTPFOLDER = 18
    End Enum
    Public ReadOnly Property FolderImage(ByVal ImageID As FolderType) As Image
        Get
            ' For example, FolderImage(FolderType.SHARE) looks up "SHARE"; a member with no loaded
            ' icon, such as WORKGROUP, matches no key and gets Nothing.
            Return Me.mImageList.Images.Item(ImageID.ToString)
        End Get
    End Property
End Class
