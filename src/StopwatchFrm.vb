' Runs a stopwatch and a countdown timer that share one hh:mm:ss display, with the CB1 check box
' choosing which mode the buttons and display act on. Each mode pairs a Stopwatch that measures
' elapsed time with a form timer (SW or CD) whose ticks repaint the display from it. The countdown
' length comes from the Hrs, Mins and Secs settings; the user sets them by clicking a field and
' moving TrackBar1. Closing is refused while either timer runs: the form only hides, and the
' countdown shows it again near the end. Elapsed times are saved to settings on a real close.
Imports oziTarget
Public Class StopwatchFrm
    Const WM_MOUSELEAVE As Integer = &H2A3
    Const WM_MOUSEMOVE As Integer = &H200
    Dim MouseInForm As Boolean = False
    ''' <summary>
    ''' Measures stopwatch time; SW_Tick only reads it, so pausing it with SW keeps the total across
    ''' stop and start.
    ''' </summary>
    Dim StopWatchClock As New Stopwatch
    ''' <summary>
    ''' Measures time since the countdown started; the remaining time is CDresult minus this value.
    ''' </summary>
    Dim CountDown As New Stopwatch
    ''' <summary>
    ''' Preset countdown length, rebuilt from the three settings whenever they change or the
    ''' countdown is reset.
    ''' </summary>
    Dim CDresult As TimeSpan
    Dim CDStart As TimeSpan
    Dim SWStart As TimeSpan
    Dim swLast As TimeSpan
    Dim alarmCount As Integer
    Dim editmode As Boolean = False
    Dim version As String = Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString()
    Private Sub Form_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("En", True)
        Me.TopMost = True
        Me.Location = New Point(CType(Maths.reposition(My.Settings.location), Size))
        ' Any position that puts the form off screen is centred on that axis; with winW 1920 and
        ' width 300, X becomes 810.
        If Me.Location.X < 0 Or Me.Location.X > (Main.winW - Me.Width) Then Me.Location = New Point(Main.winW / 2 - Me.Width / 2, Me.Location.Y) 'if outside of screen reposition to centre
        If Me.Location.Y < 0 Or Me.Location.Y > (Main.winH - Me.Height) Then Me.Location = New Point(Me.Location.X, Main.winH / 2 - Me.Height / 2)
        Me.Text = "Stopwatch " + version.Substring(0, version.Length - 2)
        swLast = My.Settings.lastSW
        TLP2.Visible = False
        TLP3.Visible = False
        ' Fills the display with the preset before setView, so countdown mode opens showing its
        ' full length.
        resetCountDown()
        setView()
        If Not Main.hsh.ContainsKey("Stopwatch") Then
            Main.hsh.Add("Stopwatch", "Open")
        End If
    End Sub
    ''' <summary>
    ''' Cancelling and hiding keeps the Stopwatch objects alive, so a running countdown can still
    ''' reach its alarm and reshow the form.
    ''' </summary>
    Private Sub StopwatchFrm_FormClosing(sender As System.Object,
                                         e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        'must ignore close command if stopwatch or countdown is running
        If CD.Enabled Or SW.Enabled Then
            e.Cancel = True
            Me.Hide()
        Else
            Main.hsh.Remove("Stopwatch")
            My.Settings.lastSW = StopWatchClock.Elapsed
            My.Settings.lastCD = CountDown.Elapsed
            My.Settings.Save()
        End If
    End Sub
    ''' <summary>
    ''' The timer and its Stopwatch are always started and stopped together, so the display only
    ''' refreshes while time is accumulating.
    ''' </summary>
    Private Sub StartBtn_Click(sender As System.Object, e As System.EventArgs) Handles StartBtn.Click
        If CB1.Checked Then
            If CD.Enabled Then
                CD.Stop()
                CountDown.Stop()
                StartBtn.Text = "Start"
                My.Settings.lastCD = CountDown.Elapsed
            Else
                CD.Start()
                CountDown.Start()
                StartBtn.Text = "Stop"
            End If
        Else
            If SW.Enabled Then
                SW.Stop()
                StopWatchClock.Stop()
                StartBtn.Text = "Start"
                My.Settings.lastSW = StopWatchClock.Elapsed
            Else
                SW.Start()
                StopWatchClock.Start()
                StartBtn.Text = "Stop"
            End If
        End If
    End Sub
    Private Sub StopBtn_Click(sender As System.Object, e As System.EventArgs)
        If CB1.Checked Then
            CD.Stop()
            CountDown.Stop()
        Else
            SW.Stop()
            StopWatchClock.Stop()
            swLast = StopWatchClock.Elapsed
        End If
    End Sub
    ''' <summary>
    ''' Clears any orange, pink or blue highlight first, because the countdown colours and the edit
    ''' selection are both stored in BackColor.
    ''' </summary>
    Private Sub ResetBtn_Click(sender As System.Object, e As System.EventArgs) Handles ResetBtn.Click
        hh.BackColor = SystemColors.Control
        colon1.BackColor = SystemColors.Control
        mm.BackColor = SystemColors.Control
        colon2.BackColor = SystemColors.Control
        ss.BackColor = SystemColors.Control
        StartBtn.Text = "Start"
        If CB1.Checked Then
            ' Countdown reset reloads the preset from settings rather than zeroing, so the next
            ' start runs the full length again.
            resetCountDown()
            CountDown.Reset()
            CD.Stop()
        Else
            StopWatchClock.Reset()
            hh.Text = "00"
            mm.Text = "00"
            ss.Text = "00"
            SWStart = New TimeSpan
            SW.Stop()
        End If
    End Sub
    ''' <summary>
    ''' Brings the title, icon, button caption and settings panels in line with the current mode; it
    ''' runs on every CB1 change and from CD_Tick.
    ''' </summary>
    Private Sub setView()
        If CB1.Checked Then
            Me.Text = "Countdown Timer " + version.Substring(0, version.Length - 2)
            CB1.BackgroundImage = My.Resources.Hourglass
            If CD.Enabled Then
                StartBtn.Text = "Stop" 'Countdown timer will be running before CB checked so show stop
            Else
                StartBtn.Text = "Start" 'countdown timer will have stopped and start button must be active
            End If
            ' The countdown settings panel TLP3 only appears when the general panel TLP2 is
            ' already open.
            If TLP2.Visible = True Then
                TLP3.Visible = True
            End If
        Else
            ' Leaving countdown mode drops the warning colours and edit highlight so they do not
            ' carry over to the stopwatch display.
            hh.BackColor = SystemColors.Control
            colon1.BackColor = SystemColors.Control
            mm.BackColor = SystemColors.Control
            colon2.BackColor = SystemColors.Control
            ss.BackColor = SystemColors.Control
            Me.Text = "Stopwatch " + version.Substring(0, version.Length - 2)
            CB1.BackgroundImage = My.Resources.stopwatch_icon

            Dim time As TimeSpan = StopWatchClock.Elapsed
            If CB1.Checked = False Then
                ' TotalHours is floored rather than using Hours, so runs past a day keep counting,
                ' e.g. 25:03:07 shows as 25, 03, 07.
                hh.Text = String.Format("{0:00}", (Math.Floor(time.TotalHours)))
                mm.Text = String.Format("{0:00}", (Math.Floor(time.Minutes)))
                ss.Text = String.Format("{0:00}", (Math.Floor(time.Seconds)))
            End If
            If SW.Enabled Then
                StartBtn.Text = "Stop"
            Else
                StartBtn.Text = "Start"
            End If
            TLP3.Visible = False
        End If
    End Sub
    Private Sub CheckBox1_CheckedChanged(sender As System.Object, e As System.EventArgs)
        setView()
    End Sub
    Private Sub resetCountDown()
        hh.Text = Format(CInt(My.Settings.Hrs), "00")
        mm.Text = Format(CInt(My.Settings.Mins), "00")
        ss.Text = Format(CInt(My.Settings.Secs), "00")
        CDresult = New TimeSpan(Integer.Parse(My.Settings.Hrs),
                                Integer.Parse(My.Settings.Mins),
                                Integer.Parse(My.Settings.Secs))
    End Sub

    ''' <summary>
    ''' Only fields highlighted LightBlue by a click receive the value; the duration is rebuilt from
    ''' all three settings each time and saved immediately.
    ''' </summary>
    Private Sub TrackBar1_ValueChanged(sender As System.Object, e As System.EventArgs) Handles TrackBar1.ValueChanged
        If ss.BackColor = Color.LightBlue Then
            ss.Text = Format(TrackBar1.Value, "00")
            My.Settings.Secs = TrackBar1.Value
        End If
        If mm.BackColor = Color.LightBlue Then
            mm.Text = Format(TrackBar1.Value, "00")
            My.Settings.Mins = TrackBar1.Value
        End If
        If hh.BackColor = Color.LightBlue Then 'is hh highlighted by user
            hh.Text = Format(TrackBar1.Value, "00")
            My.Settings.Hrs = TrackBar1.Value
        End If
        CDresult = New TimeSpan(Integer.Parse(My.Settings.Hrs),
                                Integer.Parse(My.Settings.Mins),
                                Integer.Parse(My.Settings.Secs))
        My.Settings.Save()
    End Sub

    ''' <summary>
    ''' CD_Tick plays the sound once and resets alarmCount, and this timer then plays it five more
    ''' times before stopping itself.
    ''' </summary>
    Private Sub Alarm_Tick(sender As System.Object, e As System.EventArgs) Handles Alarm.Tick
        My.Computer.Audio.Play(My.Resources.alarm, AudioPlayMode.Background)
        alarmCount += 1
        If alarmCount = 5 Then Alarm.Stop()
    End Sub

    Private Sub SW_Tick(sender As System.Object, e As System.EventArgs) Handles SW.Tick
        Dim time As TimeSpan = StopWatchClock.Elapsed
        If CB1.Checked = False Then
            hh.Text = String.Format("{0:00}", (Math.Floor(time.TotalHours)))
            mm.Text = String.Format("{0:00}", (Math.Floor(time.Minutes)))
            ss.Text = String.Format("{0:00}", (Math.Floor(time.Seconds)))
        End If
    End Sub
    ''' <summary>
    ''' Remaining time drives all countdown behaviour; e.g. a 10:00 preset with 9:58 elapsed leaves
    ''' 2 s, which switches the form to countdown view.
    ''' </summary>
    Private Sub CD_Tick(sender As System.Object, e As System.EventArgs) Handles CD.Tick
        Dim swElapsed As TimeSpan = CountDown.Elapsed
        Dim time As TimeSpan = CDresult - swElapsed
        ' With 30 s or less left, a hidden form is shown again so the end is not missed.
        If time.TotalSeconds <= 30 Then
            If Not Me.Visible Then Me.Show()
        End If
        If time.TotalSeconds <= 2 Then
            If CB1.Checked = False Then
                CB1.Checked = True
                setView()
            End If
        End If
        If CB1.Checked Then
            ' The display turns orange under 5 minutes and returns to normal over 5; at exactly 5
            ' minutes neither branch runs and the colour is left unchanged.
            If time.TotalMinutes > 5 Then
                hh.BackColor = SystemColors.Control
                colon1.BackColor = SystemColors.Control
                mm.BackColor = SystemColors.Control
                colon2.BackColor = SystemColors.Control
                ss.BackColor = SystemColors.Control
            End If
            If time.TotalMinutes < 5 Then
                hh.BackColor = Color.Orange
                colon1.BackColor = Color.Orange
                mm.BackColor = Color.Orange
                colon2.BackColor = Color.Orange
                ss.BackColor = Color.Orange
            End If
            ' Digits are only repainted while time is positive, so the display never shows
            ' negative values.
            If time.TotalSeconds > 0 Then
                hh.Text = String.Format("{0:00}", (Math.Floor(time.TotalHours)))
                mm.Text = String.Format("{0:00}", (Math.Floor(time.Minutes)))
                ss.Text = String.Format("{0:00}", (Math.Floor(time.Seconds)))
            End If
        End If
        ' At 1 s or less the countdown finishes: it forces countdown view, paints the display
        ' pink, zeroes it, stops both timers and starts the alarm.
        If time.TotalSeconds <= 1 Then
            CB1.Checked = True
            setView()
            hh.BackColor = Color.Pink
            colon1.BackColor = Color.Pink
            mm.BackColor = Color.Pink
            colon2.BackColor = Color.Pink
            ss.BackColor = Color.Pink
            hh.Text = "00"
            mm.Text = "00"
            ss.Text = "00"
            StartBtn.Text = "Start"
            CD.Stop()
            CountDown.Stop()
            My.Computer.Audio.Play(My.Resources.alarm, AudioPlayMode.Background)
            alarmCount = 0
            Alarm.Start()
        End If
    End Sub
    Private Sub CB1_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CB1.CheckedChanged
        setView()
    End Sub

    ''' <summary>
    ''' Toggles the settings panel; the same handler serves Button1 and ShowSettings.
    ''' </summary>
    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click, ShowSettings.Click
        If TLP2.Visible = False Then
            TLP2.Visible = True
            If CB1.Checked = True Then
                TLP3.Visible = True
            Else
                TLP3.Visible = False
            End If
        Else
            TLP2.Visible = False
            TLP3.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Clicking a field selects it for editing by colouring it LightBlue and clearing the others,
    ''' which is the marker TrackBar1_ValueChanged checks.
    ''' </summary>
    Private Sub hh_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles hh.Click, mm.Click, ss.Click
        If CB1.Checked Then 'can only edit display in countdown mode
            sender.BackColor = Color.LightBlue
            If sender Is hh Then
                ' Maximum is set before Value because a Value outside the range would throw; hours
                ' run 0 to 12, minutes and seconds 0 to 59.
                TrackBar1.Maximum = 12
                mm.BackColor = SystemColors.Control
                ss.BackColor = SystemColors.Control
                TrackBar1.Value = CInt(hh.Text)
                TrackBar1.Focus()
            End If
            If sender Is mm Then
                TrackBar1.Maximum = 59
                hh.BackColor = SystemColors.Control
                ss.BackColor = SystemColors.Control
                TrackBar1.Value = CInt(mm.Text)
                TrackBar1.Focus()
            End If
            If sender Is ss Then
                TrackBar1.Maximum = 59
                hh.BackColor = SystemColors.Control
                mm.BackColor = SystemColors.Control
                TrackBar1.Value = CInt(ss.Text)
                TrackBar1.Focus()
            End If
            TrackBar1.Value = sender.text
        End If
    End Sub

    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs)
        hh.BackColor = SystemColors.Control
        mm.BackColor = SystemColors.Control
        ss.BackColor = SystemColors.Control
    End Sub
End Class
