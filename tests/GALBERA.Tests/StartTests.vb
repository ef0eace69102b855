''' <summary>
''' Build issue jobs: start, Options, Help and About, Exit.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub StartsOnScreenWithTitleAndDefaultViewFromSettings()
        ' View 2 is expected to show the satellite panel and check its menu item, while the debug
        ' panel stays hidden.
        WriteSettings("DefaultView = 2")
        Using loApp As New AppHost()
            Dim loForm As GALBERA_Main = loApp.Form
            Assert.Equal("GALBERA v1.0", loApp.UI(Function() loForm.Text))
            Assert.True(loApp.UI(Function() loForm.pnSatalite.Visible AndAlso loForm.mnuSatalite.Checked))
            Assert.False(loApp.UI(Function() loForm.pnDebug.Visible))
            ' The window lies on the screen and the views, with the map's progress bar, in its client area.
            Assert.True(loApp.UI(Function() Screen.PrimaryScreen.WorkingArea.Contains(loForm.Bounds) AndAlso loForm.ClientRectangle.Contains(loForm.pnMap.Bounds) _
                                     AndAlso loForm.ClientRectangle.Contains(loForm.pnSatalitePOS.Bounds) AndAlso loForm.pnMap.ClientRectangle.Contains(loForm.atxMapStatus.Bounds)))
        End Using
    End Sub

    <Fact>
    Public Sub OptionsOkAppliesCancelKeepsAndExitSaves()
        WriteSettings("SpeedUnits = 0")
        Using loApp As New AppHost()
            ' SpeedUnits 0 is expected to label speed in mph.
            Assert.Equal("Speed(mph):", loApp.UI(Function() loApp.Form.lblSpeed.Text))

            loApp.Post(Sub() loApp.Form.mnuOptions.PerformClick())
            Dim loOptions As fGALBERA_Options = loApp.Dialog(Of fGALBERA_Options)()
            ' Picks another unit and then cancels. The label must keep mph, showing that Cancel
            ' discards the choice.
            loApp.UI(Sub() loOptions.cboSpeedUnits.SelectedIndex = 1)
            loApp.UI(Sub() loOptions.cmdCancel.PerformClick())
            loApp.WaitClosed()
            Assert.Equal("Speed(mph):", loApp.UI(Function() loApp.Form.lblSpeed.Text))

            loApp.Post(Sub() loApp.Form.mnuOptions.PerformClick())
            loOptions = loApp.Dialog(Of fGALBERA_Options)()
            ' Index 2 is expected to switch the label to knots once OK is pressed.
            loApp.UI(Sub() loOptions.cboSpeedUnits.SelectedIndex = 2)
            loApp.UI(Sub() loOptions.txtExportIPID.Text = "UNIT7")
            loApp.UI(Sub() loOptions.cmdOK.PerformClick())
            ' WaitText polls because the label changes only after the dialog has closed.
            Assert.True(loApp.WaitText(loApp.Form.lblSpeed, "Speed(knots):"))

            ' Set on the main form rather than through Options. Its presence in the file after the
            ' app closes shows that exiting saves the settings.
            loApp.UI(Sub() loApp.Form.nudComPort.Value = 7)
        End Using
        ' Read after the Using block, once the app has shut down and written its settings.
        Dim laLines() As String = File.ReadAllLines(SettingsFile)
        Assert.Contains("SpeedUnits = 2", laLines)
        Assert.Contains("ComPort = 7", laLines)
        Assert.Contains("ExportIPID = UNIT7", laLines)

        ' Every saved setting is read back at the next start.
        Using loApp As New AppHost()
            loApp.Post(Sub() loApp.Form.mnuOptions.PerformClick())
            Dim loOptions As fGALBERA_Options = loApp.Dialog(Of fGALBERA_Options)()
            Assert.Equal("UNIT7", loApp.UI(Function() loOptions.txtExportIPID.Text))
            loApp.UI(Sub() loOptions.cmdCancel.PerformClick())
            loApp.WaitClosed()
        End Using
        ' A start followed only by Cancel must rewrite the file line for line as it was. This
        ' shows that every saved setting survives a load and save round trip.
        Assert.Equal(laLines, File.ReadAllLines(SettingsFile))
    End Sub

    <Fact>
    Public Sub HelpAndAboutOpenAndClose()
        WriteSettings()
        Using loApp As New AppHost()
            loApp.Post(Sub() loApp.Form.mnuShowHelp.PerformClick())
            Dim loHelp As fGALBERA_Help = loApp.Dialog(Of fGALBERA_Help)()
            ' The help text is expected to mention the F5 key.
            Assert.Contains("F5", loApp.UI(Function() loHelp.lblKeys.Text))
            loApp.UI(Sub() loHelp.cmdClose.PerformClick())
            loApp.WaitClosed()

            loApp.Post(Sub() loApp.Form.mnuAbout.PerformClick())
            Dim loAbout As fAbout = loApp.Dialog(Of fAbout)()
            ' The About box shows a version matching the title bar and must have an image loaded.
            Assert.Equal("Version: 1.0", loApp.UI(Function() loAbout.lblVersion.Text))
            Assert.NotNull(loApp.UI(Function() loAbout.PictureBox1.Image))
            loApp.UI(Sub() loAbout.cmdClose.PerformClick())
            loApp.WaitClosed()
        End Using
    End Sub

End Class
