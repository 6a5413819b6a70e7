' Creates a picture catalogue, adds two pictures and a folder record, and reads them back.
' Usage: PictureDBExample [folder]   (default: a new folder under the temp folder)
Module Example
    Sub Main(ByVal args() As String)
        ' Without an argument the catalogue goes in a fixed folder under the temp path, so each
        ' run reuses the same place.
        Dim folder As String = If(args.Length > 0, args(0), Path.Combine(Path.GetTempPath(), "PictureDBExample"))
        Directory.CreateDirectory(folder)
        ' Removes a previous run's table, memo and index files so the catalogue is created fresh.
        ' File.Delete does nothing for an absent file, so a first run passes too.
        For Each ext As String In {".dbf", ".dbt", ".mdx"}
            File.Delete(Path.Combine(folder, "Catalog" & ext))
        Next
        Dim db As New PictureClass
        Console.WriteLine("CreatePictureDatabase: " & db.CreatePictureDatabase(folder, "Catalog"))
        Console.WriteLine("OpenPictureDatabase: " & db.OpenPictureDatabase(folder, "Catalog", PictureClass.Access.None))
        Console.WriteLine("Revision: " & db.GetRevisionString())

        ' One date string is stored with each picture and passed back unchanged to the lookups
        ' below, so they can match it.
        Dim today As String = Date.Today.ToShortDateString
        For Each pic As String In {"Plan.dwg", "Section.dxf"}
            Dim info As New PictureClass.PictureInfo
            info.FileName = pic
            info.Path = folder
            info.FileDate = today
            info.BitmapType = "BMP"
            info.BitmapSize = New Size(160, 120)
            info.BitmapColor = 7
            info.SearchText = "drawing " & pic
            ' The thumbnail is made at the same 160x120 size recorded in BitmapSize.
            Console.WriteLine("AddPictureRecord " & pic & ": " & db.AddPictureRecord(info, Thumbnail(info.BitmapSize)))
        Next
        Dim fi As New PictureClass.FolderInfo
        fi.Folder = folder
        fi.Settings = 1
        fi.BitmapSize = New Size(160, 120)
        fi.BitmapColor = 7
        Console.WriteLine("AddFolderRecord: " & db.AddFolderRecord(fi))
        ' Closed before it is reopened read-only, so the reads below go through a fresh open.
        db.CloseDatabase()

        db.OpenPictureDatabase(folder, "Catalog", PictureClass.Access.Read_Only)
        For Each pic As String In {"Plan.dwg", "Section.dxf"}
            Dim bmp As Bitmap = db.GetBitmapForThisFile(folder, pic, today)
            Console.WriteLine(pic & ": bitmap " & If(bmp Is Nothing, "none", bmp.Width & "x" & bmp.Height) &
                              ", current " & db.BitmapIsCurrent(pic, folder, today, New Size(160, 120), 7) &
                              ", search text """ & db.GetSearchTextForThisFile(folder, pic, today) & """")
        Next
        Dim f As PictureClass.FolderInfo = db.GetFirstFolderRecord()
        ' A FolderInfo whose Folder is Nothing ends the loop, so the first and next calls must
        ' return one once no record is left.
        Do While f.Folder IsNot Nothing
            Console.WriteLine("Folder " & f.Folder & ": updated " & f.DateUpdated & ", settings " & f.Settings &
                              ", size " & f.BitmapSize.Width & "," & f.BitmapSize.Height & ", colour " & f.BitmapColor)
            f = db.GetNextFolderRecord()
        Loop
        db.CloseDatabase()
        Console.WriteLine("Catalogue in " & folder)
    End Sub

    ' A blank thumbnail as BMP bytes.
    Function Thumbnail(ByVal sz As Size) As Byte()
        ' A new Bitmap holds only zeroed pixels, and ToArray returns the whole stream whatever its
        ' position, so this gives a complete BMP file of that size.
        Using bmp As New Bitmap(sz.Width, sz.Height), ms As New MemoryStream
            bmp.Save(ms, Imaging.ImageFormat.Bmp)
            Return ms.ToArray
        End Using
    End Function
End Module
