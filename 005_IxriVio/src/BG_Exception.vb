Public Class BG_Exception
    Inherits BG_COLOR_ITEM

    Private mExtension As String       ' The extension type (sldprt,idw, etc ...)

    Sub New(ByVal Extension As String, ByVal RGBStr As String)

        ' This is for extracting from the XML file.  The color comes from the RGBStr; if it matches
        ' one of the predefined colors, that index is used, otherwise the index is set to 99 (custom).

        mExtension = Extension
        mColorIndex = 0

        ' An empty or Nothing RGBStr, or one without exactly three comma parts, leaves index 0
        ' with Color.Black.
        If Not RGBStr = "" Then
            Dim RValue, GValue, BValue As Integer, RArray() As String
            RArray = RGBStr.Split(",")

            If UBound(RArray) = 2 Then

                ' Each part converts implicitly to Integer; text that is not a number, or a value
                ' outside 0 to 255, throws here or in FromArgb.
                RValue = RArray.GetValue(0)
                GValue = RArray.GetValue(1)
                BValue = RArray.GetValue(2)
                mColor = Color.FromArgb(RValue, GValue, BValue)

                ' Set the ColorIndex to the matching predefined index. The ToString returns the Color index name,
                ' or RGB values if custom.

                If mColor.Equals(ColorFromName(ColorName.Black)) Then
                    mColorIndex = ColorName.Black
                ElseIf mColor.Equals(ColorFromName(ColorName.White)) Then
                    mColorIndex = ColorName.White
                ElseIf mColor.Equals(ColorFromName(ColorName.InventorGray)) Then
                    mColorIndex = ColorName.InventorGray
                ElseIf mColor.Equals(ColorFromName(ColorName.SolidWorksGray)) Then
                    mColorIndex = ColorName.SolidWorksGray
                ElseIf mColor.Equals(ColorFromName(ColorName.AutoCadDarkGray)) Then
                    mColorIndex = ColorName.AutoCadDarkGray
                ElseIf mColor.Equals(ColorFromName(ColorName.Dark_VisualStudio)) Then
                    mColorIndex = ColorName.Dark_VisualStudio
                Else
                    mColorIndex = ColorName.Custom
                End If

            Else
                mColor = Color.Black
            End If

        Else
            mColor = Color.Black
        End If

    End Sub

    ''' <summary>
    ''' Index and colour are stored as given and are not checked against each other.
    ''' </summary>
    Sub New(ByVal Extension As String, ByVal ColorIndex As Integer, ByVal BGColor As Color)
        mExtension = Extension
        mColorIndex = ColorIndex
        mColor = BGColor
    End Sub

    Public Property Extension() As String
        Get
            Return mExtension
        End Get
        Set(value As String)
            mExtension = value
        End Set
    End Property


    Public ReadOnly Property RGBString As String
        Get
            ' This returns the RGB values of the background.  The ToString function returns the color
            ' name, or "Custom" with its RGB values for a custom background.
            If mColor.IsEmpty Then
                Return "0,0,0"
            Else
                ' Alpha is not written, so the string always holds the three parts the first
                ' constructor expects.
                Return mColor.R.ToString & "," & mColor.G.ToString & "," & mColor.B.ToString
            End If

        End Get
    End Property

End Class
