<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives the real StopwatchFrm with the screen size the start gives Main and known settings.
''' Timer ticks are raised, with real time passing between them.
''' </summary>
Public Class StopwatchTests
    ''' <summary>
    ''' Default is one shared object, so the constructor resets every setting these tests read:
    ''' 100,100, no saved times, a 30-minute countdown and stopwatch mode.
    ''' </summary>
    Private ReadOnly Settings As StopwatchExt.My.MySettings = StopwatchExt.My.MySettings.Default

    Public Sub New()
        ' Main.Main doesn't run under the tests, so the screen size the window centres by is set
        ' here as the start would set it.
        oziTarget.Main.winW = Screen.PrimaryScreen.Bounds.Width
        oziTarget.Main.winH = Screen.PrimaryScreen.Bounds.Height
        Settings.location = New Point(100, 100)
        Settings.lastSW = TimeSpan.Zero
        Settings.lastCD = TimeSpan.Zero
        Settings.Hrs = "0"
        Settings.Mins = "30"
        Settings.Secs = "0"
        Settings.SWorCD = False
    End Sub

    Private Shared Function Open() As StopwatchExt.StopwatchFrm
        Dim frm As New StopwatchExt.StopwatchFrm
        frm.Show()
        Return frm
    End Function

    ''' <summary>Raises a timer's Tick as the clock would.</summary>
    Private Shared Sub Tick(timer As Windows.Forms.Timer)
        ' OnTick is protected, so reflection calls it; it raises Tick whatever the timer's
        ' interval.
        GetType(Windows.Forms.Timer).GetMethod("OnTick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(timer, {EventArgs.Empty})
    End Sub

    ''' <summary>Raises a field's Click with the mouse's arguments, as a left click does.</summary>
    Private Shared Sub Click(field As TextBox)
        ' A MouseEventArgs is passed rather than plain EventArgs, so a Click handler that reads
        ' the button gets the left one.
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(field, {New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)})
    End Sub

    Private Shared Function Display(frm As StopwatchExt.StopwatchFrm) As String
        Return frm.hh.Text & ":" & frm.mm.Text & ":" & frm.ss.Text
    End Function

    <Fact>
    Public Sub OpensAsStopwatch()
        ' The last run's time is saved, but Start counts from zero, so the display starts there too.
        Settings.lastSW = TimeSpan.FromSeconds(3)
        Using frm = Open()
            ' The title names the mode and the version.
            Assert.Equal("Stopwatch 1.0.0", frm.Text)
            Assert.Equal("00:00:00", Display(frm))
        End Using
    End Sub

    <Fact>
    Public Sub StopwatchCountsUpStopsAndResets()
        Using frm = Open()
            ' Button1 opens the settings row.
            frm.Button1.PerformClick()
            frm.StartBtn.PerformClick()
            Assert.Equal("Stop", frm.StartBtn.Text)
            ' Sleeping just over a second means the tick sees 1.1 s; the display drops the
            ' fraction and shows 01.
            Thread.Sleep(1100)
            Tick(frm.SW)
            Assert.Equal("00:00:01", Display(frm))
            frm.StartBtn.PerformClick()
            Assert.Equal("Start", frm.StartBtn.Text)
            ' Stopping saves the elapsed time in lastSW.
            Assert.True(Settings.lastSW >= TimeSpan.FromSeconds(1.1))
            frm.ResetBtn.PerformClick()
            Assert.Equal("00:00:00", Display(frm))
        End Using
    End Sub

    <Fact>
    Public Sub HoursPastADayDoNotWrap()
        ' 25:03:07 less 1.1 s is 25:03:05.9, shown as 25:03:05, with the hours kept above 24.
        Settings.Hrs = "25"
        Settings.Mins = "3"
        Settings.Secs = "7"
        Using frm = Open()
            frm.Button1.PerformClick()
            frm.CB1.Checked = True
            frm.StartBtn.PerformClick()
            Thread.Sleep(1100)
            Tick(frm.CD)
            Assert.Equal("25:03:05", Display(frm))
        End Using
    End Sub

    <Fact>
    Public Sub CountdownSetBySliderRunsOutAndRingsSixTimes()
        Settings.Mins = "0"
        Using frm = Open()
            frm.Button1.PerformClick()
            frm.CB1.Checked = True
            Assert.Equal("Countdown Timer 1.0.0", frm.Text)
            ' Clicking ss makes the slider set seconds; the slider's value is then shown padded
            ' ("02") and saved unpadded ("2").
            Click(frm.ss)
            frm.TrackBar1.Value = 2
            Assert.Equal("02", frm.ss.Text)
            Assert.Equal("2", Settings.Secs)
            frm.StartBtn.PerformClick()
            Thread.Sleep(200)
            Tick(frm.CD)
            ' After 0.2 s of a 2 s countdown, 1.8 s is left and shows as 01, with hh turned
            ' orange.
            Assert.Equal("00:00:01", Display(frm))
            Assert.Equal(Color.Orange, frm.hh.BackColor)
            Thread.Sleep(900)
            Tick(frm.CD)
            Assert.Equal("00:00:00", Display(frm))
            ' At zero the field turns pink, the Start caption returns and CD stops.
            Assert.Equal(Color.Pink, frm.ss.BackColor)
            Assert.Equal("Start", frm.StartBtn.Text)
            Assert.False(frm.CD.Enabled)
            ' One ring at the end, then five on Alarm ticks.
            For ring = 1 To 4
                Tick(frm.Alarm)
            Next
            ' After four more ticks the alarm is still on; the fifth switches it off.
            Assert.True(frm.Alarm.Enabled)
            Tick(frm.Alarm)
            Assert.False(frm.Alarm.Enabled)
            frm.ResetBtn.PerformClick()
            ' Reset restores the 2 s that was set and the plain colour.
            Assert.Equal("00:00:02", Display(frm))
            Assert.Equal(SystemColors.Control, frm.ss.BackColor)
        End Using
    End Sub

    <Fact>
    Public Sub FreshCountdownWindowCountsDownFromTheSavedTime()
        Settings.SWorCD = True
        Using frm = Open()
            ' In countdown mode the saved 30 minutes show at once; after 0.1 s the tick shows
            ' 29:59.
            Assert.Equal("00:30:00", Display(frm))
            frm.Button1.PerformClick()
            frm.StartBtn.PerformClick()
            Thread.Sleep(100)
            Tick(frm.CD)
            Assert.Equal("00:29:59", Display(frm))
            Assert.Equal(SystemColors.Control, frm.hh.BackColor)
            Assert.True(frm.CD.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub OnlyTheClickedFieldTakesTheSliderAndOnlyInCountdown()
        Using frm = Open()
            ' In stopwatch mode a click leaves the field unhighlighted.
            Click(frm.hh)
            Assert.Equal(SystemColors.Control, frm.hh.BackColor)
            frm.CB1.Checked = True
            Click(frm.hh)
            ' Hours run 0 to 12 on the slider and minutes 0 to 59; only the last clicked field
            ' stays highlighted.
            Assert.Equal(12, frm.TrackBar1.Maximum)
            Assert.Equal(Color.LightBlue, frm.hh.BackColor)
            Click(frm.mm)
            Assert.Equal(59, frm.TrackBar1.Maximum)
            Assert.Equal(SystemColors.Control, frm.hh.BackColor)
            frm.TrackBar1.Value = 45
            ' The slider saves only the selected field's setting.
            Assert.Equal("45", Settings.Mins)
            Assert.Equal("0", Settings.Hrs)
        End Using
    End Sub

    <Fact>
    Public Sub SettingsButtonAndMenuToggleTheRows()
        Using frm = Open()
            frm.Button1.PerformClick()
            Assert.True(frm.TLP2.Visible)
            Assert.False(frm.TLP3.Visible)
            ' The menu item hides and shows TLP2; TLP3 appears only while CB1 is checked.
            frm.ShowSettings.PerformClick()
            Assert.False(frm.TLP2.Visible)
            frm.CB1.Checked = True
            frm.ShowSettings.PerformClick()
            Assert.True(frm.TLP2.Visible)
            Assert.True(frm.TLP3.Visible)
            frm.CB1.Checked = False
            Assert.False(frm.TLP3.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub OffScreenPlaceIsCentredOnThatAxis()
        ' An x of 5000 lies off the screen, so only the horizontal position is centred and the top
        ' stays 120.
        Settings.location = New Point(5000, 120)
        Using frm = Open()
            ' Centred by the width at Load, before the window sizes itself to its rows.
            Assert.InRange(frm.Left + frm.Width \ 2, oziTarget.Main.winW \ 2 - 50, oziTarget.Main.winW \ 2 + 50)
            Assert.Equal(120, frm.Top)
            ' The open window is registered in hsh under "Stopwatch".
            Assert.True(oziTarget.Main.hsh.ContainsKey("Stopwatch"))
        End Using
        Settings.location = New Point(100, -50)
        Using frm = Open()
            Assert.InRange(frm.Top + frm.Height \ 2, oziTarget.Main.winH \ 2 - 50, oziTarget.Main.winH \ 2 + 50)
            Assert.Equal(100, frm.Left)
        End Using
    End Sub

    <Fact>
    Public Sub ClosingWhileRunningOnlyHidesAndTheLastHalfMinuteShowsIt()
        Settings.Mins = "0"
        Settings.Secs = "20"
        Settings.SWorCD = True
        Using frm = Open()
            frm.Button1.PerformClick()
            frm.StartBtn.PerformClick()
            ' Closing while the countdown runs only hides the form, keeping it and its hsh entry;
            ' the next tick, with 20 s left, shows it again.
            frm.Close()
            Assert.False(frm.Visible)
            Assert.False(frm.IsDisposed)
            Assert.True(oziTarget.Main.hsh.ContainsKey("Stopwatch"))
            Tick(frm.CD)
            Assert.True(frm.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub ClosingWhenIdleSavesAndTheNextStartComesBack()
        Settings.location = New Point(200, 150)
        Settings.SWorCD = True
        ' Closing when idle removes the hsh entry and saves the settings.
        Open().Close()
        Assert.False(oziTarget.Main.hsh.ContainsKey("Stopwatch"))
        Settings.location = New Point(1, 1)
        Settings.SWorCD = False
        ' Reload drops the unsaved changes just made, so the window reopens with the settings
        ' saved at close: countdown mode at 200,150.
        Settings.Reload()
        Using frm = Open()
            Assert.Equal("Countdown Timer 1.0.0", frm.Text)
            Assert.Equal(New Point(200, 150), frm.Location)
        End Using
    End Sub
End Class
