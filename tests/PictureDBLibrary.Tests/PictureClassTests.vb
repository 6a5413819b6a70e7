' Each test works on a catalogue in its own temporary folder and reopens it to see what was written.
Public Class PictureClassTests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets a unique folder from a new GUID, so tests never share catalogue
    ''' files.
    ''' </summary>
    Private ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "pictdb-" & Guid.NewGuid.ToString("N"))
    ''' <summary>
    ''' Uses the current culture's short-date format. This is the same string Picture stores by
    ''' default and the tests pass as the current date.
    ''' </summary>
    Private ReadOnly Today As String = Date.Today.ToShortDateString
    Private ReadOnly Db As New PictureClass

    Public Sub New()
        Directory.CreateDirectory(Folder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The catalogue is closed before its folder is deleted, because open files could stop the
        ' deletion.
        Db.CloseDatabase()
        Directory.Delete(Folder, True)
    End Sub

    Private Function CreateAndOpen() As PictureClass
        Assert.True(Db.CreatePictureDatabase(Folder, "cat"))
        Assert.True(Db.OpenPictureDatabase(Folder, "cat", PictureClass.Access.None))
        Return Db
    End Function

    ' Closes and opens the catalogue again, so reads come from the files.
    Private Sub Reopen(Optional ByVal mode As PictureClass.Access = PictureClass.Access.None)
        Db.CloseDatabase()
        Assert.True(Db.OpenPictureDatabase(Folder, "cat", mode))
    End Sub

    ''' <summary>
    ''' Path and date can be overridden, and the search text follows from the name. For example,
    ''' "b.dxf" gives "text of b.dxf", which is read back at 435.
    ''' </summary>
    Private Function Picture(ByVal name As String, Optional ByVal fileDate As String = Nothing, Optional ByVal path As String = Nothing) As PictureClass.PictureInfo
        Dim info As New PictureClass.PictureInfo
        info.FileName = name
        info.Path = If(path, Folder)
        info.FileDate = If(fileDate, Today)
        info.BitmapType = "BMP"
        ' A size of 16x12 and colour 3 match the Thumbnail bitmap and the values BitmapIsCurrent
        ' is asked to match at 426.
        info.BitmapSize = New Size(16, 12)
        info.BitmapColor = 3
        info.SearchText = "text of " & name
        Return info
    End Function

    Private Shared Function Thumbnail() As Byte()
        Using bmp As New Bitmap(16, 12), ms As New MemoryStream
            bmp.Save(ms, Imaging.ImageFormat.Bmp)
            Return ms.ToArray
        End Using
    End Function

    Private Function RecordCount() As Integer
        ' In a dBase header, bytes 4 to 7 hold the record count as an Int32. The count includes
        ' the revision record, so it is 1 straight after a create.
        Return BitConverter.ToInt32(File.ReadAllBytes(Path.Combine(Folder, "cat.dbf")), 4)
    End Function

    <Fact>
    Public Sub CreateMakesTableWithFieldsAndRevisionRecord()
        Assert.True(Db.CreatePictureDatabase(Folder, "cat"))
        For Each ext As String In {".dbf", ".dbt", ".mdx"}
            Assert.True(File.Exists(Path.Combine(Folder, "cat" & ext)), ext)
        Next
        Dim hdr() As Byte = File.ReadAllBytes(Path.Combine(Folder, "cat.dbf"))
        Dim fields As New List(Of String)
        ' Bytes 8 and 9 hold the header length. Field descriptors are 32 bytes each from offset
        ' 32, followed by one terminator byte. With nine fields the length is 32+9*32+1=321, so i
        ' runs 32, 64 ... 288, which is nine descriptors.
        For i As Integer = 32 To BitConverter.ToUInt16(hdr, 8) - 2 Step 32
            ' Each entry is the null-padded 11-byte name, the type letter at offset 11 and the
            ' length at offset 16, such as FILE_NAME:C100.
            fields.Add(Text.Encoding.ASCII.GetString(hdr, i, 11).TrimEnd(ChrW(0)) & ":" & ChrW(hdr(i + 11)) & hdr(i + 16))
        Next
        Assert.Equal("FILE_NAME:C100 FILE_PATH:C250 FILE_DATE:C10 BMAP_TYPE:C4 BITMAP:M10 SETTING_1:N6 BMAP_SIZE:C7 BMAP_COLOR:N3 SEARCH_TXT:M10", String.Join(" ", fields))
        Assert.True(Db.OpenPictureDatabase(Folder, "cat", PictureClass.Access.Read_Only))
        Assert.Equal("1.0", Db.GetRevisionString())
        ' Safety is on: a second create over the same table fails and leaves it as it was.
        Db.CloseDatabase()
        Assert.False(Db.CreatePictureDatabase(Folder, "cat"))
        ' The count is still 1, so the failed create wrote nothing.
        Assert.Equal(1, RecordCount())
    End Sub

    <Fact>
    Public Sub OpenAndCloseInEachModeAndMissingTableAnswersFalse()
        Assert.True(Db.CreatePictureDatabase(Folder, "cat"))
        For Each mode As PictureClass.Access In {PictureClass.Access.None, PictureClass.Access.ReadWrite, PictureClass.Access.Read_Only}
            Assert.True(Db.OpenPictureDatabase(Folder, "cat", mode), mode.ToString)
            Assert.Equal("1.0", Db.GetRevisionString())
            Db.CloseDatabase()
            ' Once the catalogue is closed, the revision string is empty.
            Assert.Equal("", Db.GetRevisionString())
        Next
        Assert.False(Db.OpenPictureDatabase(Folder, "nothere", PictureClass.Access.None))
    End Sub

    <Fact>
    Public Sub SecondOpenFailsWhileTableIsHeldExclusively()
        Assert.True(Db.CreatePictureDatabase(Folder, "cat"))
        Dim other As New PictureClass
        Assert.True(Db.OpenPictureDatabase(Folder, "cat", PictureClass.Access.ReadWrite))
        ' While Db holds the table in ReadWrite mode, another open fails even in None mode.
        Assert.False(other.OpenPictureDatabase(Folder, "cat", PictureClass.Access.None))
        Reopen(PictureClass.Access.None)
        ' After Db reopens in None mode, a second None open succeeds, so None opens can share the
        ' table.
        Assert.True(other.OpenPictureDatabase(Folder, "cat", PictureClass.Access.None))
        other.CloseDatabase()
    End Sub

    <Fact>
    Public Sub AddingSameFileAndFolderAgainUpdatesTheRecord()
        CreateAndOpen()
        Assert.True(Db.AddPictureRecord(Picture("A.dwg", "01/02/2020"), Thumbnail()))
        Reopen()
        ' Differs only in case from A.dwg in the same folder, so it updates that record with
        ' today's date instead of adding one.
        Assert.True(Db.AddPictureRecord(Picture("a.DWG"), Thumbnail()))
        Assert.True(Db.AddPictureRecord(Picture("a.dwg", path:=Path.Combine(Folder, "sub")), Thumbnail()))
        Reopen()
        ' Three records: the revision record, a.dwg in Folder and a.dwg in sub.
        Assert.Equal(3, RecordCount())
        ' Size.Empty is accepted against the stored 16x12; only the new date counts as current.
        Assert.True(Db.BitmapIsCurrent("A.dwg", Folder, Today, Size.Empty))
        Assert.False(Db.BitmapIsCurrent("A.dwg", Folder, "01/02/2020", Size.Empty))
    End Sub

    <Fact>
    Public Sub CurrencyBitmapAndSearchTextReadBack()
        CreateAndOpen()
        Assert.True(Db.AddPictureRecord(Picture("b.dxf"), Thumbnail()))
        Assert.True(Db.AddPictureRecord(Picture("empty.dxf"), Nothing))
        Reopen(PictureClass.Access.Read_Only)
        Assert.True(Db.BitmapIsCurrent("b.dxf", Folder, Today, New Size(16, 12), 3))
        ' A different size or colour makes the stored bitmap not current.
        Assert.False(Db.BitmapIsCurrent("b.dxf", Folder, Today, New Size(160, 120)))
        Assert.False(Db.BitmapIsCurrent("b.dxf", Folder, Today, Size.Empty, 4))
        Assert.False(Db.BitmapIsCurrent("b.dxf", Path.Combine(Folder, "other"), Today, Size.Empty))

        Db.ClearErrors()
        ' The lookup finds b.dxf even though the name is given as B.dxf.
        Dim bmp As Bitmap = Db.GetBitmapForThisFile(Folder, "B.dxf", Today)
        Assert.Equal(New Size(16, 12), bmp.Size)
        Assert.Equal(PictureClass.ERR_NUMBER.eNoError, Db.GetLastError.Number)
        Assert.Equal("text of b.dxf", Db.GetSearchTextForThisFile(Folder, "b.dxf", Today))

        ' A stale record still gives its bitmap, flagged out of date.
        Assert.NotNull(Db.GetBitmapForThisFile(Folder, "b.dxf", "01/02/2020"))
        Assert.Equal(PictureClass.ERR_NUMBER.eBitmapOutOfDate, Db.GetLastError.Number)
        Db.ClearErrors()
        ' The record exists but has no thumbnail, so the lookup gives Nothing with
        ' BITMAP_NOT_FOUND, which differs from the missing record at 443.
        Assert.Null(Db.GetBitmapForThisFile(Folder, "empty.dxf", Today))
        Assert.Equal(PictureClass.ERR_NUMBER.BITMAP_NOT_FOUND, Db.GetLastError.Number)
        Assert.Null(Db.GetBitmapForThisFile(Folder, "none.dxf", Today))
        Assert.Equal(PictureClass.ERR_NUMBER.NO_MATCHING_RECORD, Db.GetLastError.Number)
    End Sub

    <Fact>
    Public Sub FolderRecordsAreFoundListedAndReset()
        CreateAndOpen()
        Dim fi As New PictureClass.FolderInfo
        ' Both paths are stored in lower case without a trailing backslash, as the listing at 476
        ' shows.
        For Each f As String In {"C:\Pics", "C:\Other\"}
            fi.Folder = f
            fi.Settings = 5
            fi.BitmapSize = New Size(160, 120)
            fi.BitmapColor = 2
            Assert.True(Db.AddFolderRecord(fi))
        Next
        ' Matches the first folder despite the different case and trailing backslash, so it
        ' updates that record and keeps the same fi fields, including 160x120.
        fi.Folder = "c:\pics\"
        fi.Settings = 9
        Assert.True(Db.AddFolderRecord(fi))
        Reopen()
        Dim found As New PictureClass.FolderInfo
        ' Found with an upper-case name and a trailing backslash, giving the updated Settings
        ' value of 9.
        Assert.True(Db.FolderHasBeenCataloged("C:\PICS\", found))
        Assert.Equal(9, found.Settings)
        Assert.Equal(New Size(160, 120), found.BitmapSize)
        Assert.False(Db.FolderHasBeenCataloged("c:\none", found))

        ' Sets Settings to 0 on every folder record.
        Assert.True(Db.ResetFolderStatus())
        Reopen()
        Dim listed As New List(Of String)
        Dim rec As PictureClass.FolderInfo = Db.GetFirstFolderRecord()
        Do While rec.Folder IsNot Nothing
            listed.Add(rec.Folder & "=" & rec.Settings)
            rec = Db.GetNextFolderRecord()
        Loop
        ' Folders come back in the order they were first added, all reset to 0.
        Assert.Equal({"c:\pics=0", "c:\other=0"}, listed.ToArray)
        ' The revision record plus two folders; the third AddFolderRecord updated a record instead
        ' of adding one.
        Assert.Equal(3, RecordCount())
    End Sub

    <Fact>
    Public Sub FailedCallIsReportedUntilCleared()
        Assert.Null(Db.GetBitmapForThisFile(Folder, "a.dwg", Today))
        ' The catalogue was never opened, so the call fails with FILE_NOT_OPEN.
        Assert.Equal(PictureClass.ERR_NUMBER.FILE_NOT_OPEN, Db.GetLastError.Number)
        Assert.False(Db.ResetFolderStatus())
        Assert.Equal("File is not open", Db.GetLastError.Desc)
        Db.ClearErrors()
        ' The error stays set until ClearErrors resets it to eNoError.
        Assert.Equal(PictureClass.ERR_NUMBER.eNoError, Db.GetLastError.Number)
    End Sub
End Class
