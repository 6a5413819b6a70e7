Option Strict On
Option Explicit On

Public Class String_Buffer


    '********************************************************************************************************
    '   String_Buffer Class Version 1.0.0 (Read-only)
    '
    '   Function: Provide a "String Pointer" class object to allow temporary loading of strings for
    '       parsing purposes.
    '
    '   Constructor: New(Buffer As String)
    '   Properties:
    '       Position As Integer (Read/Write) - Gets/Sets the Current position pointer in the Buffer
    '
    '   Methods:
    '       ReadLine() As String         - Returns the next cr-lf delimmited substring in Buffer
    '                                       Advances the Position property past delimiter
    '
    '********************************************************************************************************


    Private mBuffer As String
    ''' <summary>
    ''' One-based cursor to match InStr; each Substring call subtracts one to get a zero-based
    ''' index.
    ''' </summary>
    Private mCurPtr As Integer

    Public Sub New(ByVal Buffer As String)
        mBuffer = Buffer
        mCurPtr = 1
    End Sub

    Public Property Position() As Integer
        '   Function: Gets/sets the cursor position within the current data block. note that this is
        '   the absolute byte position within the original buffer

        '   Use: To position the read/write pointer to the desired read/write location, use syntax:
        '   object.Position, value as integer

        '   Updates: 1.0.0 - 1/29/1999 - Original Version

        Get
            Position = mCurPtr
        End Get
        Set(ByVal pos As Integer)
            mCurPtr = pos
        End Set
    End Property

    Public Function ReadLine() As String
        Try
            ' Example: for "ab" & vbCrLf & "cd" from position 1, InStr returns 3, the line is
            ' "ab", and the cursor moves to 5.
            Dim sl As Integer = InStr(mCurPtr, mBuffer, vbCrLf)
            If sl > 0 Then
                Dim s As String = mBuffer.Substring(mCurPtr - 1, sl - mCurPtr)
                ' Step past both characters of the CR-LF pair.
                mCurPtr = sl + 2
                Return (s)
            End If
            ' No delimiter is left, so return the rest of the buffer without moving the cursor.
            Return (mBuffer.Substring(mCurPtr - 1, mBuffer.Length - mCurPtr + 1))
        Catch ex As Exception
            ' An out-of-range Position lands here and yields an empty string.
            HandleError(True, ex, , "String_Buffer.ReadLine")
            Return ("")
        End Try
    End Function

End Class
