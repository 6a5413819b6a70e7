Imports NorveVia
Imports PictureDBLibrary
Imports NorveVia.Tests.Ground

''' <summary>
''' The jobs of NorveVia, run as its window (or its command line) runs them, on small DXF folders.
''' One collection: the program's state is one per process.
''' </summary>
<Collection("NorveVia")>
Public Class CatalogTests

    Private Shared Sub Setting(ByVal Name As String, ByVal Value As String)
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Root & "config")
        Dim s As New AppSettings(True)
        s.IsGalriNex = True
        s.WriteString(Name, Value)
    End Sub

    ''' <summary>Adds the folder as ItemForm's OK does, then presses Catalog Now.</summary>
    Private Shared Sub CatalogFolder(ByVal Folder As String, ByVal RebuildAll As Boolean)
        OnUI(Sub()
                 Module1.AddThisDirectoryToList(Folder, True, True, "")
                 Module1.frmMain.optRebuildAll.Checked = RebuildAll
                 Module1.frmMain.optIncremental.Checked = Not RebuildAll
                 Module1.frmMain.btnCatalogNow.PerformClick()
             End Sub)
        WaitFor(Function() Shown.Contains("Catalog Completed."), "Catalog Completed")
    End Sub

    <Fact>
    Public Sub CatalogNowStoresAThumbnailOfEachDrawing()
        NoCatalog()
        Setting("CB_ExcludedExtensions", "bak")
        Dim dir = NewFolder("cat")
        WriteDxf(dir & "/a.dxf", {"HELLO", "WORLD", "HELLO"})
        WriteDxf(dir & "/sub/b.dxf", {}, "A-101")
        File.WriteAllText(dir & "/empty.dxf", "")
        File.WriteAllText(dir & "/a.red", "redline")
        File.WriteAllText(dir & "/a.bak", "backup")
        Start()
        CatalogFolder(dir, True)
        CloseWindow()

        Dim text As String = Nothing
        Dim a = Thumbnail(dir & "/a.dxf", text)
        Assert.NotNull(a)
        Assert.Equal(New Size(160, 120), a.Size)
        Assert.Equal(" HELLO WORLD ", text)
        Assert.NotNull(Thumbnail(dir & "/sub/b.dxf", text))
        Assert.Equal(" A-101 ", text)
        For Each skipped In {"empty.dxf", "a.red", "a.bak"}
            Assert.Null(Thumbnail(dir & "/" & skipped, text))
        Next
        Assert.Equal(7, FolderRecords()(dir).Settings)
    End Sub

End Class
