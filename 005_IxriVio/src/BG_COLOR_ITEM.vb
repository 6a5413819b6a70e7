''' <summary>
''' Holds a background colour as either one of six predefined colours or a custom RGB value, keeping
''' an index and a Color together. Setting the index through ColorIndex or ColorIndexName looks up
''' the predefined Color via ColorFromName, while index 99 (Custom) leaves whatever Color is already
''' stored. GetColorList supplies the index values, and toString turns the current index into a
''' display name, with RGB figures for a custom colour.
''' </summary>
Public Class BG_COLOR_ITEM

    Enum ColorName
        Black
        White
        InventorGray
        SolidWorksGray
        AutoCadDarkGray
        Dark_VisualStudio
        Custom = 99
    End Enum
    Sub New()

    End Sub

    ''' <summary>
    ''' Starts from an empty array and grows it by one element per enum value, so the result is 0
    ''' through 5 followed by 99.
    ''' </summary>
    Shared Function GetColorList() As Integer()


        Dim rv(-1) As Integer

        Dim v As Array = System.Enum.GetValues(GetType(ColorName))
        For Each o As Integer In v
            ReDim Preserve rv(UBound(rv) + 1)
            rv(UBound(rv)) = o
        Next

        Return rv

    End Function

    Friend mColor As Color   ' Color of Background
    Friend mColorIndex As Integer    ' Index into predefined list - Value of 99 indicates color in mColor

    Property Color As Color
        Get
            Return mColor
        End Get
        Set(value As Color)
            mColor = value
        End Set
    End Property

    Property ColorIndex As Integer
        Get
            Return mColorIndex
        End Get
        Set(value As Integer)
            mColorIndex = value
            ' Only predefined indices replace the stored colour, so 99 or above keeps the custom
            ' value; for example, index 3 yields RGB 230,230,219.
            If mColorIndex < 99 Then mColor = ColorFromName(mColorIndex)
        End Set
    End Property


    Property ColorIndexName As ColorName
        Get
            Return CType(mColorIndex, ColorName)
        End Get
        Set(value As ColorName)
            mColorIndex = value
            If mColorIndex < ColorName.Custom Then mColor = ColorFromName(value)
        End Set
    End Property

    Friend Function ColorFromName(ByVal FLBGIndex As ColorName) As Color

        Select Case FLBGIndex

            Case ColorName.Black
                Return Color.FromArgb(0, 0, 0)
            Case ColorName.White
                Return Color.FromArgb(255, 255, 255)
            Case ColorName.InventorGray
                Return Color.FromArgb(237, 237, 214)
            Case ColorName.SolidWorksGray
                Return Color.FromArgb(230, 230, 219)
            Case ColorName.AutoCadDarkGray
                Return Color.FromArgb(33, 40, 48)
            Case ColorName.Dark_VisualStudio
                Return Color.FromArgb(30, 30, 30)
            Case Else
                ' Custom and unknown indices get Nothing, which is an empty Color rather than
                ' black.
                Return Nothing
        End Select

    End Function

    Public Overrides Function toString() As String


        Select Case mColorIndex
            Case ColorName.Black
                Return "Black"
            Case ColorName.White
                Return "White"
            Case ColorName.InventorGray
                Return "Inventor Gray"
            Case ColorName.SolidWorksGray
                Return "SolidWorks Gray"
            Case ColorName.AutoCadDarkGray
                Return "AutoCAD Dark Gray"
            Case ColorName.Dark_VisualStudio
                Return "Dark-Visual Studio"

            Case ColorName.Custom
                Return "Custom RGB(" & mColor.R.ToString & "," & mColor.G.ToString & "," & mColor.B.ToString & ")"
            ' 100 is not a ColorName member, and any other unlisted index gives an empty string.
            Case 100
                Return "More..."
            Case Else
                Return ""
        End Select

    End Function


End Class
