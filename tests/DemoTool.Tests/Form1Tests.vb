Imports System.IO

''' <summary>DemoTool's jobs, through Form1 as the program creates it, on an install folder each test writes.</summary>
Public Class Form1Tests
    ''' <summary>
    ''' A name the form lacks gives Nothing, so the next property access throws instead of failing
    ''' an assert.
    ''' </summary>
    Private Shared Function Lbl(f As Form, name As String) As Label
        Return CType(f.Controls(name), Label)
    End Function

    <Fact>
    Public Sub SixtyFourBitInstallShowsOnlyItsExamples()
        ' Only flengine.dll is present, so the install counts as 64-bit; disposing Ground
        ' afterwards restores the command line and deletes the folder.
        Using g As New Ground("flengine.dll"), f = g.Open()
            Assert.Equal("Integration Examples (64-bit)", Lbl(f, "lblIntegrationExamples").Text)
            For Each name In {"lblActiveX", "lblAccess2010", "lblAccess2016", "lblVB6", "lblVB2008", "lblCsharp2008"}
                Assert.False(Lbl(f, name).Visible, name)
            Next
            Assert.True(Lbl(f, "lblVB2012").Visible)
            ' With the six 32-bit-only labels hidden, lblVB2012 moves up to the row lblAccess2010
            ' would have used, so their Top values match.
            Assert.Equal(Lbl(f, "lblAccess2010").Top, Lbl(f, "lblVB2012").Top)
        End Using
    End Sub

    ''' <summary>
    ''' With fleng32.dll beside flengine.dll the 32-bit header still wins, so that check comes
    ''' first; with neither engine the header stays plain, nothing is hidden and no label is moved.
    ''' </summary>
    <Theory>
    <InlineData("fleng32.dll flengine.dll", "Integration Examples (32-bit)")>
    <InlineData("readme.txt", "Integration Examples")>
    Public Sub ThirtyTwoBitCheckComesFirstAndNoEngineHidesNothing(files As String, header As String)
        Using g As New Ground(files.Split(" "c)), f = g.Open()
            Assert.Equal(header, Lbl(f, "lblIntegrationExamples").Text)
            Assert.True(Lbl(f, "lblActiveX").Visible)
            Assert.True(Lbl(f, "lblVB6").Visible)
            Assert.NotEqual(Lbl(f, "lblAccess2010").Top, Lbl(f, "lblVB2012").Top)
        End Using
    End Sub

    <Fact>
    Public Sub HoverShowsTagTextInRedAndLeavingRestores()
        Using g As New Ground(), f = g.Open()
            ' The enter and leave handlers are invoked directly by reflection with lblVB6 as
            ' sender, so one handler serves several labels and acts on whichever one raised it.
            Ground.Raise(f, "lblSlideShow_MouseEnter", "lblVB6")
            Assert.Equal(Color.Red, Lbl(f, "lblVB6").ForeColor)
            Assert.True(Lbl(f, "lblInfo").Visible)
            Assert.Contains("Visual Basic 6", Lbl(f, "lblInfo").Text)
            Ground.Raise(f, "lblSlideShow_MouseLeave", "lblVB6")
            Assert.Equal(Color.Yellow, Lbl(f, "lblVB6").ForeColor)
            Assert.False(Lbl(f, "lblInfo").Visible)
        End Using
    End Sub

    <Fact>
    Public Sub SlideShowStartsGalrinexOrSaysItIsMissing()
        ' With no galrinex.exe the first click yields one box; Ran then polls up to 250 times at
        ' 20 ms for the script's log line.
        Using g As New Ground(), f = g.Open(), d As New Dialogs(DialogResult.OK)
            Ground.Raise(f, "lblReviewSlideShow_Click")
            Assert.Equal({"Could not find GalriNex.exe!"}, d.Shown)
            g.AddProgram("galrinex.exe")
            Ground.Raise(f, "lblReviewSlideShow_Click")
            Assert.Contains("galrinex.exe", g.Ran())
        End Using
    End Sub

    <Fact>
    Public Sub AssociationToolMatchesTheInstall()
        Using g As New Ground("flengine.dll"), f = g.Open()
            g.AddProgram("fl_assoc.exe")
            Ground.Raise(f, "lblGalriNexAssociationTool_Click")
            Assert.Contains("fl_assoc.exe", g.Ran())
        End Using
        ' With fleng32.dll the form looks for fl_assoc32.exe instead, so a present fl_assoc.exe
        ' does not count and one box names the missing 32-bit tool.
        Using g As New Ground("fleng32.dll"), f = g.Open(), d As New Dialogs(DialogResult.OK)
            g.AddProgram("fl_assoc.exe")
            Ground.Raise(f, "lblGalriNexAssociationTool_Click")
            Assert.Equal({"Could not find fl_assoc32.exe!"}, d.Shown)
        End Using
        ' The suite's bin/ holds fleng32.dll, so DemoTool there starts the tool under its 32-bit name.
        Dim args = Environment.GetCommandLineArgs()
        ' No Ground is used here, so the command line saved just before is put back in the Finally
        ' block even when an assertion fails.
        ExePath.PointAt(Path.GetFullPath(Path.Combine(AppContext.BaseDirectory, "..", "..", "..", "..", "bin", "DemoTool.exe")))
        Try
            Using f As New DemoTool.Form1(), d As New Dialogs(DialogResult.OK)
                f.Show()
                Ground.Raise(f, "lblGalriNexAssociationTool_Click")
                ' No box means fl_assoc32.exe was found beside the real DemoTool.exe.
                Assert.Empty(d.Shown)
            End Using
        Finally
            ExePath.Restore(args)
        End Try
    End Sub

    <Fact>
    Public Sub ActiveXInstallStartsWhenPresent()
        Using g As New Ground(), f = g.Open()
            g.AddProgram("ActiveX32.exe")
            Ground.Raise(f, "lblActiveX_Click")
            Assert.Contains("ActiveX32.exe", g.Ran())
        End Using
    End Sub

    ' Mono 6.8's Process.Start never hands a document to xdg-open (it finds it, then gives up), so the
    ' example's main file is a script here: its start from the destination folder is its "open".
    <Fact>
    Public Sub ExampleCopiesIntoChosenFolderAskingOnceThenOpens()
        Using g As New Ground("VB_NET_2012/Form1.vb", "VB_NET_2012/Form2.vb", "VB_NET_2012/My Project/Application.myapp"), f = g.Open()
            g.AddProgram("VB_NET_2012/Simple.vbproj")
            g.Add("dest/Form1.vb", "old") : g.Add("dest/Form2.vb", "old")
            ' A read-only destination file checks that the copy overwrites it anyway;
            ' Ground.Dispose clears attributes so the folder can still be deleted.
            File.SetAttributes(Path.Combine(g.Dest, "Form1.vb"), FileAttributes.ReadOnly)
            Using d As New Dialogs(g.Dest, DialogResult.Yes)
                Ground.Raise(f, "lblVB2012_Click")
                ' Two files already exist but only one question is expected, so the form asks once
                ' for the whole copy.
                Assert.Equal({"Files exist in this destination folder.  Do you wish to overwrite?"}, d.Shown)
            End Using
            Assert.Equal("VB_NET_2012/Form1.vb", File.ReadAllText(Path.Combine(g.Dest, "Form1.vb")))
            Assert.Equal("VB_NET_2012/Form2.vb", File.ReadAllText(Path.Combine(g.Dest, "Form2.vb")))
            Assert.True(File.Exists(Path.Combine(g.Dest, "My Project", "Application.myapp")))
            ' The pattern's unescaped dot matches the path separator; the script logs its own $0,
            ' showing it was started from the destination copy.
            Assert.Matches("dest.Simple\.vbproj", g.Ran())
        End Using
    End Sub

    <Fact>
    Public Sub AnsweringNoLeavesDestinationAndOpensNothing()
        Using g As New Ground("Acc2010/FL15-2010.mdb"), f = g.Open()
            g.Add("dest/FL15-2010.mdb", "mine")
            Using d As New Dialogs(g.Dest, DialogResult.No)
                Ground.Raise(f, "lblAccess2010_Click")
                Assert.Single(d.Shown)
            End Using
            Assert.Equal("mine", File.ReadAllText(Path.Combine(g.Dest, "FL15-2010.mdb")))
            ' Nothing wrote ran.log, so Ran gives an empty string after its full wait of about
            ' five seconds.
            Assert.Equal("", g.Ran())
        End Using
    End Sub
End Class
