' Shows a preview picture of a link's target file while the cursor is on a link in a drawing
' window, taking the picture from a catalog database that is opened read-only for each lookup and
' closed again. CursorIsOnLink resolves the target path, fetches the bitmap through
' GetBitMapFromDB, sizes a PictureBox to it and places it beside the link's rectangle with
' GetOptimumPlacementPoint, or at the cursor when no position is found; CursorIsOffLink hides it.
' The catalog object and the box exist only when the constructor leaves HadError False. The box is
' re-parented to the window's panel on each show.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports PictureDBLibrary
Public Class LinkRollOverClass

    ''' <summary>
    ''' Supplies the panel hosting each channel's window and converts drawing rectangles to pixel
    ''' rectangles.
    ''' </summary>
    Private mFLWindClass As GalriNexWindowCollection
    Private mDisplayLinkOnRollover As Boolean = True
    Private mBitmapDBPath As String
    Private mBitmapDBName As String
    Private mCBObj As PictureClass
    ''' <summary>
    ''' Set by each open in CursorIsOnLink; GetBitMapFromDB reads it, so lookups only happen between
    ''' that open and the close.
    ''' </summary>
    Private mBitMapDBIsOpen As Boolean = False
    Private mPreviewPanel As PictureBox
    Private mHadError As Boolean = False

    ''' <summary>
    ''' Result of one catalog lookup; Cataloged is True only when a bitmap came back.
    ''' </summary>
    Private Structure BITMAP_RECORD
        Dim Bitmap As Bitmap
        Dim Cataloged As Boolean
        Dim OutOfDate As Boolean
        Dim FileTypeSupported As Boolean
    End Structure

    Public Structure Preview_Object
        Dim Left As Integer
        Dim Top As Integer
        Dim Width As Integer
        Dim Height As Integer
        Dim IsExpanded As Boolean
    End Structure

    ''' <summary>
    ''' Needs an existing folder holding norvevia.dbf. Otherwise HadError is True and neither the
    ''' catalog object nor the preview box is created, so callers must check HadError before using
    ''' this object.
    ''' </summary>
    Public Sub New(ByVal FLWindClass As GalriNexWindowCollection, ByVal BitmapDBPath As String)
        mFLWindClass = FLWindClass
        mBitmapDBPath = BitmapDBPath
        ' The file checked and later opened is this name plus ".dbf" in mBitmapDBPath.
        mBitmapDBName = "norvevia"

        'confirm that dbpath and dbname are valid
        Dim CanContinue As Boolean = False
        If mBitmapDBPath <> "" AndAlso IO.Directory.Exists(mBitmapDBPath) Then
            ' Adds a trailing backslash so the file name can be appended, e.g. "C:\cat" becomes
            ' "C:\cat\norvevia.dbf".
            If Not mBitmapDBPath.EndsWith("\") Then
                mBitmapDBPath &= "\"
            End If
            If IO.File.Exists(mBitmapDBPath & mBitmapDBName & ".dbf") Then
                CanContinue = True
            End If
        End If

        If Not CanContinue Then
            mHadError = True
            Exit Sub
        End If

        'initialise the catalog object for retrieving bitmaps
        mCBObj = New PictureClass
        ' A nonzero error number right after creation counts as failure, and the preview box is
        ' then never created.
        If mCBObj.GetLastError.Number <> 0 Then
            mHadError = True
            Exit Sub
        End If

        mPreviewPanel = New System.Windows.Forms.PictureBox
        With mPreviewPanel
            .BorderStyle = BorderStyle.Fixed3D
            ' Starts hidden and without a parent; it is attached and shown on the first cataloged
            ' link.
            .Visible = False
        End With
    End Sub

    Public ReadOnly Property HadError() As Boolean
        Get
            Return mHadError
        End Get
    End Property

    Public Property DisplayLinkOnRollover() As Boolean
        Get
            Return mDisplayLinkOnRollover
        End Get
        Set(ByVal Value As Boolean)
            mDisplayLinkOnRollover = Value
        End Set
    End Property

    Public Sub CursorIsOnLink(ByVal Channel As Integer)
        Try
            ' With rollover display off, nothing is looked up or shown.
            If Not mDisplayLinkOnRollover Then Exit Sub

            Dim sLinkTarget As String
            Dim sDwgPath As String
            Dim lLinkHandle As Integer
            Dim s As New System.Text.StringBuilder(256)
            Dim bmprec As BITMAP_RECORD

            Dim ParentPanel As System.Windows.Forms.Panel = mFLWindClass.GetParentPanelForThisWindow(Channel)
            If IsNothing(ParentPanel) Then Exit Sub
            Dim origin As Point

            lLinkHandle = GetLinkHandle(Channel)
            ' Link data item 6 is read as the target file path.
            GetLinkData(Channel, lLinkHandle, 6, s)
            sLinkTarget = s.ToString
            If sLinkTarget <> "" Then
                If VB.Left(sLinkTarget, 2) = ".\" Then
                    'get path of current drawing
                    GetDwgName(Channel, s)
                    sDwgPath = s.ToString
                    If sDwgPath <> "" Then
                        ' Example: target ".\sub\a.dwg" and drawing "C:\proj\plan.dwg" give
                        ' "C:\proj" & "\sub\a.dwg" = "C:\proj\sub\a.dwg"; with no drawing name the
                        ' relative path is passed on unchanged.
                        sLinkTarget = IO.Path.GetDirectoryName(sDwgPath) & VB.Right(sLinkTarget, sLinkTarget.Length - 1)
                    End If
                End If
                mBitMapDBIsOpen = mCBObj.OpenPictureDatabase(mBitmapDBPath, mBitmapDBName, PictureClass.Access.Read_Only)
                If mBitMapDBIsOpen Then
                    bmprec = GetBitMapFromDB(sLinkTarget)
                    mCBObj.CloseDatabase()
                    ' When the lookup fails inside GetBitMapFromDB the default record has
                    ' Cataloged False, so nothing is shown.
                    If bmprec.Cataloged Then
                        'get the preview panel ready to take the bitmap
                        mPreviewPanel.Width = bmprec.Bitmap.Width
                        mPreviewPanel.Height = bmprec.Bitmap.Height

                        ' Link data item 12 is read as comma-separated coordinates; at least four
                        ' values are needed, extra ones are ignored, and a non-numeric value
                        ' throws and is caught below.
                        If GetLinkData(Channel, lLinkHandle, 12, s) > 0 Then
                            Dim sTuple As String = s.ToString
                            Dim wx1 As Double, wy1 As Double, wx2 As Double, wy2 As Double
                            GetWindowCoords(Channel, wx1, wy1, wx2, wy2)

                            Dim sList() As String = sTuple.Split(",")
                            If sList.Length > 3 Then
                                Dim ul_x As Double = CDbl(sList(0))
                                Dim ul_y As Double = CDbl(sList(1))
                                Dim lr_x As Double = CDbl(sList(2))
                                Dim lr_y As Double = CDbl(sList(3))
                                'convert world coords to screen pixel coords
                                PlaceRectangle(Channel, ul_x, ul_y, lr_x, lr_y, 2)
                                origin = GetOptimumPlacementPoint(ParentPanel.Bounds, mPreviewPanel.Bounds, mFLWindClass.FLRectToPixelRect(Channel, ul_x, ul_y, lr_x, lr_y))
                            End If
                        End If

                        ' The origin stays (0,0) when no rectangle was read, and also when
                        ' placement yields exactly (0,0); either way the box goes to the cursor
                        ' position in panel coordinates.
                        If origin.X = 0 And origin.Y = 0 Then
                            origin = ParentPanel.PointToClient(New Point(System.Windows.Forms.Cursor.Position.X, System.Windows.Forms.Cursor.Position.Y))
                        End If

                        With mPreviewPanel
                            .Location = origin
                            ' The previous image is disposed after the swap, unless it is the same
                            ' object now shown.
                            Dim oldImage As Image = .Image
                            .Image = bmprec.Bitmap
                            If oldImage IsNot Nothing AndAlso oldImage IsNot bmprec.Bitmap Then oldImage.Dispose()
                            .Parent = ParentPanel
                            .Visible = True
                            ' Lets the box paint at once instead of waiting for the caller's
                            ' message loop.
                            System.Windows.Forms.Application.DoEvents()
                        End With
                    End If
                End If
            End If
        Catch ex As Exception
            HandleError(True, ex, "", "LinkRollOverClass.CursorIsOnLink")
        End Try
    End Sub

    Public Sub CursorIsOffLink(ByVal Channel As Integer)
        ' Only hides the box; its image and parent remain until the next show replaces them.
        mPreviewPanel.Visible = False
    End Sub

    Private Function GetBitMapFromDB(ByVal FileName As String) As BITMAP_RECORD
        Try
            Dim bmprec As BITMAP_RECORD
            bmprec.Cataloged = False
            bmprec.FileTypeSupported = True
            bmprec.OutOfDate = False

            'get file timestamp
            Dim sTimeStamp As String = System.IO.File.GetLastWriteTime(FileName).ToShortDateString
            'format file path and name
            Dim sTargetFilePath As String = IO.Path.GetDirectoryName(FileName)
            ' The catalog call takes the folder and the bare file name separately.
            FileName = IO.Path.GetFileName(FileName)

            If mBitMapDBIsOpen Then
                ' Cleared first so that GetLastError afterwards reflects only this lookup.
                mCBObj.ClearErrors()
                bmprec.Bitmap = mCBObj.GetBitmapForThisFile(sTargetFilePath, FileName, sTimeStamp)
                If Not bmprec.Bitmap Is Nothing Then
                    bmprec.Cataloged = True
                End If
                ' An out-of-date result is flagged separately; Cataloged depends only on whether a
                ' bitmap was returned.
                If mCBObj.GetLastError.Number = PictureClass.ERR_NUMBER.Out_Of_Date Then
                    bmprec.OutOfDate = True
                End If
            End If
            Return bmprec

        Catch ex As Exception
            HandleError(True, ex, "", "LinkRollOverClass.GetBitMapFromDB")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Strict comparisons, so an exact fit takes the other side. Example: main 800x600, child
    ''' 200x150, rect left 700, right 750, top 100, bottom 500. 800-700=100 is not greater than 200,
    ''' so X=700-200=500; 600-500=100 is not greater than 150, so Y=100.
    ''' </summary>
    Public Function GetOptimumPlacementPoint(ByVal MainWindowRect As Rectangle, ByVal ChildWindowRect As Rectangle, ByVal RectToAttachTo As Rectangle) As Point
        Dim p As New Point(0, 0)

        ' Right of the rectangle's left edge is used only if the remaining width is strictly
        ' greater than the box width, otherwise the box ends at that edge.
        If (MainWindowRect.Width - RectToAttachTo.Left) > ChildWindowRect.Width Then
            'there is room to the right of the white structure
            p.X = RectToAttachTo.Left
        Else
            p.X = RectToAttachTo.Left - ChildWindowRect.Width
        End If

        ' Below the rectangle if the remaining height strictly exceeds the box height, otherwise
        ' the box's top aligns with the rectangle's top.
        If (MainWindowRect.Height - RectToAttachTo.Bottom) > ChildWindowRect.Height Then
            'there is room to the bottom of the white structure
            p.Y = RectToAttachTo.Bottom
        Else
            p.Y = RectToAttachTo.Top
        End If

        Return p
    End Function
End Class
