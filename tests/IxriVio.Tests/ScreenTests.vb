''' <summary>The About, Go To Page and Instant Response screens.</summary>
Public Class ScreenTests

    <Fact>
    Public Sub AboutShowsTheTitleAndClosesByItself()
        ' Each test starts with Ground.Home before it creates any form or changes any setting.
        Ground.Home()
        Using about As New AboutForm
            Dim watch = Diagnostics.Stopwatch.StartNew()
            ' ShowDialog blocks and nothing in the test closes the form, so the test only gets
            ' past this line if AboutForm closes itself. The stopwatch then requires that to
            ' happen within 15 seconds.
            about.ShowDialog()
            Assert.True(watch.ElapsedMilliseconds < 15000)
            Assert.Equal(gVars.AppTitle, about.lblTitle.Text)
        End Using
    End Sub

    <Fact>
    Public Sub GoToRefusesAPageOutOfRange()
        Ground.Home()
        Using pageForm As New GoToForm
            ' The Tag is set to 3. Against that value the test expects 9 and 0 to be refused and 2
            ' to be accepted.
            pageForm.Tag = 3
            Dim stillOpen As Boolean
            ' Ground.WithDialog runs the modal ShowDialog and feeds it the three actions in order.
            ' Each action after the first records whether the previous OK click left the form
            ' open.
            Dim result = Ground.WithDialog(Function() pageForm.ShowDialog(),
                Sub()
                    pageForm.txtPage.Text = "9"
                    pageForm.btnOK.PerformClick()
                End Sub,
                Sub()
                    stillOpen = pageForm.Visible
                    pageForm.txtPage.Text = "0"
                    pageForm.btnOK.PerformClick()
                End Sub,
                Sub()
                    stillOpen = stillOpen And pageForm.Visible
                    ' The leading space checks that a padded number is accepted. CInt later reads
                    ' " 2" as 2.
                    pageForm.txtPage.Text = " 2"
                    pageForm.btnOK.PerformClick()
                End Sub)
            ' stillOpen is True only if the form stayed visible after both the 9 click and the 0
            ' click.
            Assert.True(stillOpen)
            Assert.Equal(DialogResult.OK, result)
            Assert.Equal(2, CInt(pageForm.txtPage.Text))
        End Using
    End Sub

    <Fact>
    Public Sub InstantResponseSavesTheStandbySetting()
        Ground.Home()
        gVars.UseStandbyMode = False
        gVars.UseStealthMode = False
        ' Clearing both flags and the stored value first means the later reads can only see what
        ' the checkbox writes.
        FLUser.WriteInt("IR_Standby", 0)
        Using ir As New InstantResponseForm
            ir.Show()
            Assert.False(ir.chkStandby.Checked)
            ir.chkStandby.Checked = True
            Assert.True(gVars.UseStandbyMode)
            Assert.Equal(1, FLUser.ReadInt("IR_Standby", 0))
            ir.chkStandby.Checked = False
            ' The fallback here is 1, unlike the read above, so a 0 can only come from a value
            ' stored when the box was cleared.
            Assert.Equal(0, FLUser.ReadInt("IR_Standby", 1))
        End Using
    End Sub

End Class
