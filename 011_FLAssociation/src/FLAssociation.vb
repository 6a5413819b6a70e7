''' <summary>
''' Registers and removes Windows file associations for the GalriNex program through a RegistryClass
''' wrapper, under Software\Classes of the root key chosen by RegistryLocation. Application class
''' keys hold an open command, a default icon and a comma-joined AssocList of extensions. A
''' GalriNex.Application key records the current and previous class names in CurVer and OldVersion,
''' and executable paths are recovered by parsing a class's open command. AddGalriNexAssossiation
''' keeps the values it overwrites under FLSave names, and RemoveGalriNexAssociation, with its two
''' private restore helpers, puts them back. Set RegistryLocation first, because most methods work
''' through the shared regObj and its root.
''' </summary>
Public Class FLAssociation
    Private regObj As RegistryClass
    ''' <summary>
    ''' Filled on first need by AddGalriNexAssossiation from GetCurFLVerEXEPath and then kept for
    ''' this instance; while it is empty the lookup is repeated on the next call.
    ''' </summary>
    Private mCurVerEXEPath As String
    ''' <summary>
    ''' When True, RemoveGalriNexAssociation restores only values that contain the given PathToExe,
    ''' instead of matching the fixed executable names.
    ''' </summary>
    Private mIsDemo As Boolean
    ''' <summary>
    ''' Prefix joined to the class and extension key names, so those keys land under
    ''' Software\Classes of whichever root regObj uses.
    ''' </summary>
    Private mRootPath As String = "Software\Classes\"

    Sub New()
        regObj = New RegistryClass
    End Sub


    Public WriteOnly Property RegistryLocation() As String
        Set(ByVal Value As String)
            ' Any other string, including an empty one, falls back to HKEY_CURRENT_USER.
            Select Case Value
                Case "LOCAL_MACHINE"
                    regObj.RootKey = RegistryClass.REG_KEY.HKEY_LOCAL_MACHINE
                Case "CURRENT_USER"
                    regObj.RootKey = RegistryClass.REG_KEY.HKEY_CURRENT_USER
                Case Else
                    regObj.RootKey = RegistryClass.REG_KEY.HKEY_CURRENT_USER
            End Select
        End Set
    End Property


    Public Property IsDemo() As Boolean
        Get
            Return mIsDemo
        End Get
        Set(ByVal Value As Boolean)
            mIsDemo = Value
        End Set
    End Property


    ''' <summary>
    ''' Returns LOCAL_MACHINE when HKEY_LOCAL_MACHINE already holds a non-empty AssocList for the
    ''' class, and CURRENT_USER otherwise, in the form RegistryLocation accepts. A separate
    ''' RegistryClass is used, so regObj's root is left as it was.
    ''' </summary>
    Public Function FindLastAssociationRegistryEntry(ByVal ClassName As String) As String
        Dim regLM As RegistryClass
        Dim RetVal As String

        regLM = New RegistryClass
        regLM.RootKey = RegistryClass.REG_KEY.HKEY_LOCAL_MACHINE

        If regLM.GetStringValue(mRootPath & ClassName, "AssocList") <> "" Then
            RetVal = "LOCAL_MACHINE"
        Else
            RetVal = "CURRENT_USER"
        End If
        Return RetVal
    End Function


    ''' <summary>
    ''' Writes the display name, an open command that passes the document as a quoted %1, and an
    ''' icon at index 1 of the executable. Returns True after the writes and False on an exception;
    ''' the early Exit Function returns the default False.
    ''' </summary>
    Public Function CreateGalriNexAppClass(ByVal ClassName As String, ByVal PathToExe As String) As Boolean

        Try
            ' Str puts a leading space before a positive number and Trim removes it, so version 9
            ' gives "GalriNex V9". Only this first write is checked for an error.
            regObj.SaveStringValue(mRootPath & ClassName, "", "GalriNex V" & Trim(Str(FLVersion)))
            If regObj.HadError Then
                MsgBox("Could not create class!")
                Exit Function
            End If

            Dim ThisKey, ThisValue As String

            ThisKey = ClassName & "\shell\open\command"
            ' For example, a PathToExe of C:\App\gx.exe gives "C:\App\gx.exe" "%1", so paths that
            ' contain spaces stay whole.
            ThisValue = """" & PathToExe & """ ""%1"""
            regObj.SaveStringValue(mRootPath & ThisKey, "", ThisValue)

            ' The ",1" suffix selects the icon at index 1 inside the executable.
            ThisValue = """" & PathToExe & """,1"
            ThisKey = ClassName & "\DefaultIcon"
            regObj.SaveStringValue(mRootPath & ThisKey, "", ThisValue)
            Return True

        Catch ex As Exception
            Return False
        End Try

    End Function


    Public Sub RemoveOldFLVersionEntry()
        regObj.DeleteValue(mRootPath & "GalriNex.Application", "OldVersion")
    End Sub

    Public Sub RemoveCurrentFLVersionEntry()
        regObj.DeleteValue(mRootPath & "GalriNex.Application", "CurVer")
    End Sub

    Public Sub SetThisFLClassAsCurrent(ByVal FLClassName As String, ByVal RetainOldClass As Boolean)
        Dim OldClass As String

        ' The old name has to be read before CurVer is overwritten below. When there is no current
        ' class, any existing OldVersion is left unchanged.
        If RetainOldClass Then
            OldClass = GetCurFLAppClassName()
            If OldClass <> "" Then
                regObj.SaveStringValue(mRootPath & "GalriNex.Application", "OldVersion", OldClass)
            End If
        End If

        regObj.SaveStringValue(mRootPath & "GalriNex.Application", "CurVer", FLClassName)
    End Sub


    Public Sub DeleteGalriNexAppClass(ByVal FLClassName As String)
        regObj.DeleteKey(mRootPath & FLClassName, True)
    End Sub


    ''' <summary>
    ''' When FLClassName is omitted, the class named by CurVer is used. The array is left empty,
    ''' with an upper bound of -1, when there is no class or no stored list.
    ''' </summary>
    Public Sub GetGalriNexFileAssociationList(ByRef ListOfExtentions() As String, Optional ByVal FLClassName As String = "")
        Dim Assoc As String

        ReDim ListOfExtentions(-1)
        If FLClassName = "" Then
            FLClassName = GetCurFLAppClassName()
            If FLClassName = "" Then
                Exit Sub
            End If
        End If

        Assoc = regObj.GetStringValue(mRootPath & FLClassName, "AssocList")

        If Assoc <> "" Then
            ' The list is stored without dots and comma-separated, as
            ' WriteGalriNexFileAssociationList writes it.
            ListOfExtentions = Assoc.Split(","c)
        End If
    End Sub


    Public Function GetOldFLAppClassName() As String
        Return regObj.GetStringValue(mRootPath & "GalriNex.Application", "OldVersion")
    End Function


    ''' <summary>
    ''' Follows OldVersion to that class's open command and returns the executable part of it. A
    ''' missing class name or command gives an empty string.
    ''' </summary>
    Public Function GetOldFLAppEXEPath() As String
        Dim OldClass As String
        Dim CommandString As String

        OldClass = GetOldFLAppClassName()
        If OldClass <> "" Then
            CommandString = regObj.GetStringValue(mRootPath & OldClass & "\shell\open\command", "")
            If CommandString <> "" Then
                Return mGetPathFromCommandStr(CommandString)
            End If
        End If
        Return ""
    End Function

    Public Function GetCurFLAppClassName() As String
        Return regObj.GetStringValue(mRootPath & "GalriNex.Application", "CurVer")
    End Function

    Public Function GetCurFLVerEXEPath() As String
        Dim AppClass As String
        Dim CommandString As String

        AppClass = GetCurFLAppClassName()
        CommandString = regObj.GetStringValue(mRootPath & AppClass & "\shell\open\command", "")
        If CommandString <> "" Then
            Return mGetPathFromCommandStr(CommandString)
        End If
        Return ""

    End Function


    ''' <summary>
    ''' Strips leading dots and skips empty entries, so {".gx", "", "dwg"} is stored as "gx,dwg". An
    ''' empty or all-blank array stores an empty AssocList. A blank class name shows a message and
    ''' writes nothing.
    ''' </summary>
    Public Sub WriteGalriNexFileAssociationList(ByVal ListOfExtentions() As String, ByVal FLClassName As String)
        Dim I As Integer
        Dim CurExtention As String
        Dim AssocList As String = ""

        If FLClassName = "" Then
            MsgBox("Class name cannot be blank!")
            Exit Sub
        End If

        For I = 0 To UBound(ListOfExtentions)
            If ListOfExtentions(I) <> "" Then
                If Left(ListOfExtentions(I), 1) = "." Then
                    ' Drops only the first character, the dot.
                    CurExtention = Right(ListOfExtentions(I), Len(ListOfExtentions(I)) - 1)
                Else
                    CurExtention = ListOfExtentions(I)
                End If
                If AssocList = "" Then
                    AssocList = CurExtention
                Else
                    AssocList = AssocList & "," & CurExtention
                End If
            End If
        Next
        regObj.SaveStringValue(mRootPath & FLClassName, "AssocList", AssocList)
    End Sub



    ''' <summary>
    ''' Takes over an extension for this program. If the extension already maps to a class, each
    ''' value replaced is first kept beside it under an FLSave name that RemoveGalriNexAssociation
    ''' reads back.
    ''' </summary>
    Public Sub AddGalriNexAssossiation(ByVal Extension As String, ByVal PathToExe As String)

        ' Adding the dot makes "gx" and ".gx" address the same extension key.
        If Left(Extension, 1) <> "." Then
            Extension = "." & Extension
        End If

        Dim ClassName, ThisValue As String
        Dim CommandString, AssocString, VerbString As String

        ' The default value of the extension key names its class; an empty value means no class is
        ' mapped yet.
        ClassName = regObj.GetStringValue(mRootPath & Extension, "")
        If ClassName = "" Then
            ' For example, ".GX" gives the class ".gx_auto_file" with the display name "GX File",
            ' because the name is lowercased but the display text is not.
            ClassName = LCase(Extension) & "_auto_file"
            regObj.SaveStringValue(mRootPath & ClassName, "", Right(Extension, Len(Extension) - 1) & " File")

            ThisValue = """" & PathToExe & """ ""%1"""
            regObj.SaveStringValue(mRootPath & ClassName & "\shell\open\command", "", ThisValue)

            ThisValue = PathToExe
            regObj.SaveStringValue(mRootPath & ClassName & "\DefaultIcon", "", ThisValue)

            ' The extension is pointed at the new class only after the class keys have been
            ' written.
            regObj.SaveStringValue(mRootPath & Extension, "", ClassName)
        Else
            ' The current version's path is used below so that a command or icon already pointing
            ' at that executable is not kept as a foreign value.
            If mCurVerEXEPath = "" Then
                mCurVerEXEPath = GetCurFLVerEXEPath()
            End If

            CommandString = regObj.GetStringValue(mRootPath & ClassName & "\shell\open\command", "")
            If CommandString <> "" Then
                ' The existing command is saved only when it names neither PathToExe nor the
                ' current version's executable, compared without case. Running this again
                ' therefore cannot overwrite a saved foreign command with this program's own
                ' command.
                If InStr(1, CommandString, PathToExe, vbTextCompare) = 0 AndAlso
                   (mCurVerEXEPath = "" Or InStr(1, CommandString, mCurVerEXEPath, vbTextCompare) = 0) Then
                    regObj.SaveStringValue(mRootPath & ClassName & "\shell\open\command", "FLSaveCommand", CommandString)
                End If
            End If
            ThisValue = """" & PathToExe & """ ""%1"""
            regObj.SaveStringValue(mRootPath & ClassName & "\shell\open\command", "", ThisValue)

            ' A default verb other than open is kept as FLSaveVerb and replaced, so that the open
            ' command written above becomes the default action.
            VerbString = regObj.GetStringValue(mRootPath & ClassName & "\shell", "")
            If VerbString <> "" Then
                If LCase(VerbString) <> "open" Then
                    regObj.SaveStringValue(mRootPath & ClassName & "\shell", "FLSaveVerb", VerbString)
                    regObj.SaveStringValue(mRootPath & ClassName & "\shell", "", "open")
                End If
            End If

            AssocString = regObj.GetStringValue(mRootPath & ClassName & "\DefaultIcon", "")
            If AssocString <> "" Then
                If InStr(1, AssocString, PathToExe, vbTextCompare) = 0 AndAlso
                   (mCurVerEXEPath = "" Or InStr(1, AssocString, mCurVerEXEPath, vbTextCompare) = 0) Then
                    regObj.SaveStringValue(mRootPath & ClassName & "\DefaultIcon", "FLSaveIcon", AssocString)
                End If
            End If

            ' Here the icon is the bare executable path with no index, unlike in
            ' CreateGalriNexAppClass.
            ThisValue = PathToExe
            regObj.SaveStringValue(mRootPath & ClassName & "\DefaultIcon", "", ThisValue)

            ' Any DDE command and DropTarget CLSID are moved into FLSave values and removed, so
            ' the open verb is left with only the command line written above.
            CommandString = regObj.GetStringValue(mRootPath & ClassName & "\shell\open\ddeexec", "")
            If CommandString <> "" Then
                regObj.SaveStringValue(mRootPath & ClassName & "\shell\open\ddeexec", "FLSaveDDEexec", CommandString)
                regObj.DeleteValue(mRootPath & ClassName & "\shell\open\ddeexec", "")
            End If

            Dim CLSID As String = regObj.GetStringValue(mRootPath & ClassName & "\shell\open\DropTarget", "CLSID")
            If CLSID <> "" Then
                regObj.SaveStringValue(mRootPath & ClassName & "\shell\open\DropTarget", "FLSaveCLSID", CLSID)
                ' Registry value names ignore case, so "Clsid" removes the CLSID value read above.
                regObj.DeleteValue(mRootPath & ClassName & "\shell\open\DropTarget", "Clsid")
            End If
        End If

        Dim regCU As New RegistryClass
        regCU.RootKey = RegistryClass.REG_KEY.HKEY_CURRENT_USER
        ' Explorer's per-user UserChoice key takes precedence over the class mapping, so it is
        ' deleted for the change to show. This always uses HKEY_CURRENT_USER, whatever
        ' RegistryLocation chose.
        If regCU.KeyExists("Software\Microsoft\Windows\CurrentVersion\Explorer\FileExts\" & Extension & "\UserChoice") Then
            regCU.DeleteKey("Software\Microsoft\Windows\CurrentVersion\Explorer\FileExts\" & Extension & "\UserChoice", False)
        End If
    End Sub


    ''' <summary>
    ''' The command and icon are restored only if they currently point at this program: in demo mode
    ''' this means they contain PathToExe, otherwise they name fl2009.exe or fl32.exe. An extension
    ''' with no class is left alone.
    ''' </summary>
    Public Sub RemoveGalriNexAssociation(ByVal Extension As String, ByVal PathToExe As String)
        If Left(Extension, 1) <> "." Then
            Extension = "." & Extension
        End If

        Dim ClassName As String
        Dim AssocString As String
        Dim DoRestoreDDEexec As Boolean

        ClassName = regObj.GetStringValue(mRootPath & Extension, "")
        If ClassName <> "" Then
            AssocString = regObj.GetStringValue(mRootPath & ClassName & "\shell\open\command", "")
            If AssocString <> "" Then
                If mIsDemo Then
                    If InStr(1, AssocString, PathToExe, vbTextCompare) > 0 Then
                        mRestoreOldShellCommand(ClassName)
                        DoRestoreDDEexec = True
                    End If
                ElseIf InStr(1, AssocString, "fl2009.exe", vbTextCompare) > 0 Then
                    mRestoreOldShellCommand(ClassName)
                    DoRestoreDDEexec = True
                ElseIf InStr(1, AssocString, "fl32.exe", vbTextCompare) > 0 Then
                    mRestoreOldShellCommand(ClassName)
                    DoRestoreDDEexec = True
                End If
            End If

            AssocString = regObj.GetStringValue(mRootPath & ClassName & "\DefaultIcon", "")
            If AssocString <> "" Then
                If mIsDemo Then
                    If InStr(1, AssocString, PathToExe, vbTextCompare) > 0 Then
                        mRestoreOldIcon(ClassName)
                    End If
                ElseIf InStr(1, AssocString, "fl2009.exe", vbTextCompare) > 0 Then
                    mRestoreOldIcon(ClassName)
                ElseIf InStr(1, AssocString, "fl32.exe", vbTextCompare) > 0 Then
                    mRestoreOldIcon(ClassName)
                End If
            End If

            ' This is tied to the command restore, so DDE and drop-target values return only when
            ' the open command was handed back.
            If DoRestoreDDEexec Then
                AssocString = regObj.GetStringValue(mRootPath & ClassName & "\shell\open\ddeexec", "FLSaveDDEexec")
                If AssocString <> "" Then
                    regObj.SaveStringValue(mRootPath & ClassName & "\shell\open\ddeexec", "", AssocString)
                    regObj.DeleteValue(mRootPath & ClassName & "\shell\open\ddeexec", "FLSaveDDEexec")
                End If

                Dim CLSID As String = regObj.GetStringValue(mRootPath & ClassName & "\shell\open\DropTarget", "FLSaveCLSID")
                If CLSID <> "" Then
                    regObj.SaveStringValue(mRootPath & ClassName & "\shell\open\DropTarget", "Clsid", CLSID)
                    regObj.DeleteValue(mRootPath & ClassName & "\shell\open\DropTarget", "FLSaveCLSID")
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Puts FLSaveCommand back as the default command and deletes the saved copy. If nothing was
    ''' saved, the default command is deleted, so the class no longer opens with this program.
    ''' </summary>
    Private Sub mRestoreOldShellCommand(ByVal ThisClass As String)
        Dim OldShellCommand As String

        OldShellCommand = regObj.GetStringValue(mRootPath & ThisClass & "\shell\open\command", "FLSaveCommand")
        If OldShellCommand <> "" Then
            regObj.SaveStringValue(mRootPath & ThisClass & "\shell\open\command", "", OldShellCommand)
            regObj.DeleteValue(mRootPath & ThisClass & "\shell\open\command", "FLSaveCommand")
        Else
            regObj.DeleteValue(mRootPath & ThisClass & "\shell\open\command", "")
        End If
    End Sub

    ''' <summary>
    ''' Mirrors mRestoreOldShellCommand for the DefaultIcon key and its FLSaveIcon value.
    ''' </summary>
    Private Sub mRestoreOldIcon(ByVal ThisClass As String)
        Dim OldIcon As String

        OldIcon = regObj.GetStringValue(mRootPath & ThisClass & "\DefaultIcon", "FLSaveIcon")
        If OldIcon <> "" Then
            regObj.SaveStringValue(mRootPath & ThisClass & "\DefaultIcon", "", OldIcon)
            regObj.DeleteValue(mRootPath & ThisClass & "\DefaultIcon", "FLSaveIcon")
        Else
            regObj.DeleteValue(mRootPath & ThisClass & "\DefaultIcon", "")
        End If
    End Sub

    Public Sub NotifySystemThatAssociationChanged()
        regObj.NotifySystemThatAssociationChanged()
    End Sub

    ''' <summary>
    ''' Inside quotes, spaces and commas are kept and the closing quote ends the scan; outside
    ''' quotes, the first space or comma ends it. So "C:\Program Files\gx.exe" "%1" gives C:\Program
    ''' Files\gx.exe, and C:\gx.exe,1 gives C:\gx.exe.
    ''' </summary>
    Private Function mGetPathFromCommandStr(ByVal InputStr As String) As String
        Dim OneChar As String
        Dim I As Integer
        Dim IsQuoted As Boolean
        Dim OutputStr As String = ""

        For I = 1 To Len(InputStr)
            OneChar = Mid(InputStr, I, 1)
            If OneChar = """" Then
                If IsQuoted Then
                    Exit For
                Else
                    IsQuoted = True
                End If
            ElseIf OneChar = " " Then
                If IsQuoted Then
                    OutputStr = OutputStr & OneChar
                Else
                    Exit For
                End If
            ElseIf OneChar = "," Then
                If IsQuoted Then
                    OutputStr = OutputStr & OneChar
                Else
                    Exit For
                End If
            Else
                OutputStr = OutputStr & OneChar
            End If
        Next I

        mGetPathFromCommandStr = OutputStr
    End Function


    ''' <summary>
    ''' Returns the number of values and fills retArray; empty input returns 0 and leaves retArray
    ''' untouched. Characters go into the last slot, and each delimiter adds a slot, starting from
    ''' two slots. So "a,b" gives 2, with "a" in slot 1, "b" in slot 2, and slot 0 left as Nothing.
    ''' </summary>
    Public Function GetArrayOfValues(ByVal InputString As String, ByVal Delimiter As String, ByRef retArray() As String) As Integer
        Dim OneChar As String
        Dim I As Integer
        Dim Count As Integer

        If InputString = "" Then
            Return 0
        End If
        ReDim retArray(1)

        Count = 1
        For I = 1 To Len(InputString)
            OneChar = Mid(InputString, I, 1)
            If OneChar = Delimiter Then
                Count = Count + 1
                ReDim Preserve retArray(UBound(retArray) + 1)
            Else
                retArray(UBound(retArray)) = retArray(UBound(retArray)) & OneChar
            End If
        Next

        Return Count
    End Function


    ''' <summary>
    ''' Dir returns an empty string when nothing matches, so any match counts, including a match on
    ''' a wildcard pattern.
    ''' </summary>
    Private Function FileExists(ByVal FileName As String) As Boolean
        Return Dir(FileName) <> ""
    End Function
End Class
