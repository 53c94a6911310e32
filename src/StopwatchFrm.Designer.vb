<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class StopwatchFrm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ShowSettings = New System.Windows.Forms.ToolStripMenuItem()
        Me.SW = New System.Windows.Forms.Timer(Me.components)
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.TLP1 = New System.Windows.Forms.TableLayoutPanel()
        Me.colon2 = New System.Windows.Forms.TextBox()
        Me.colon1 = New System.Windows.Forms.TextBox()
        Me.ss = New System.Windows.Forms.TextBox()
        Me.hh = New System.Windows.Forms.TextBox()
        Me.mm = New System.Windows.Forms.TextBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.TrackBar1 = New System.Windows.Forms.TrackBar()
        Me.StartBtn = New System.Windows.Forms.Button()
        Me.ResetBtn = New System.Windows.Forms.Button()
        Me.Alarm = New System.Windows.Forms.Timer(Me.components)
        Me.CD = New System.Windows.Forms.Timer(Me.components)
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.TLP2 = New System.Windows.Forms.TableLayoutPanel()
        Me.TLP3 = New System.Windows.Forms.TableLayoutPanel()
        Me.CB1 = New System.Windows.Forms.CheckBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.TLP1.SuspendLayout()
        CType(Me.TrackBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.TLP2.SuspendLayout()
        Me.TLP3.SuspendLayout()
        Me.SuspendLayout()
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ShowSettings})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(117, 26)
        '
        'ShowSettings
        '
        Me.ShowSettings.CheckOnClick = True
        Me.ShowSettings.Name = "ShowSettings"
        Me.ShowSettings.Size = New System.Drawing.Size(116, 22)
        Me.ShowSettings.Text = "Settings"
        '
        'SW
        '
        '
        'Panel2
        '
        Me.Panel2.AutoSize = True
        Me.Panel2.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Panel2.Location = New System.Drawing.Point(18, 61)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(0, 0)
        Me.Panel2.TabIndex = 279
        '
        'TLP1
        '
        Me.TLP1.AutoSize = True
        Me.TLP1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.TLP1.BackColor = System.Drawing.Color.PapayaWhip
        Me.TLP1.ColumnCount = 7
        Me.TLP1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 60.0!))
        Me.TLP1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 60.0!))
        Me.TLP1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 16.0!))
        Me.TLP1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 60.0!))
        Me.TLP1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 16.0!))
        Me.TLP1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 60.0!))
        Me.TLP1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 60.0!))
        Me.TLP1.Controls.Add(Me.CB1, 0, 0)
        Me.TLP1.Controls.Add(Me.colon2, 4, 0)
        Me.TLP1.Controls.Add(Me.colon1, 2, 0)
        Me.TLP1.Controls.Add(Me.ss, 5, 0)
        Me.TLP1.Controls.Add(Me.hh, 1, 0)
        Me.TLP1.Controls.Add(Me.mm, 3, 0)
        Me.TLP1.Controls.Add(Me.Button1, 6, 0)
        Me.TLP1.Location = New System.Drawing.Point(3, 3)
        Me.TLP1.Name = "TLP1"
        Me.TLP1.RowCount = 1
        Me.TLP1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 46.0!))
        Me.TLP1.Size = New System.Drawing.Size(332, 46)
        Me.TLP1.TabIndex = 291
        '
        'colon2
        '
        Me.colon2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.colon2.BackColor = System.Drawing.SystemColors.Control
        Me.colon2.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.colon2.Font = New System.Drawing.Font("Microsoft Sans Serif", 30.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.colon2.Location = New System.Drawing.Point(196, 0)
        Me.colon2.Margin = New System.Windows.Forms.Padding(0)
        Me.colon2.Name = "colon2"
        Me.colon2.ReadOnly = True
        Me.colon2.Size = New System.Drawing.Size(16, 46)
        Me.colon2.TabIndex = 290
        Me.colon2.TabStop = False
        Me.colon2.Text = ":"
        Me.colon2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'colon1
        '
        Me.colon1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.colon1.BackColor = System.Drawing.SystemColors.Control
        Me.colon1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.colon1.Font = New System.Drawing.Font("Microsoft Sans Serif", 30.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.colon1.Location = New System.Drawing.Point(120, 0)
        Me.colon1.Margin = New System.Windows.Forms.Padding(0)
        Me.colon1.Name = "colon1"
        Me.colon1.ReadOnly = True
        Me.colon1.Size = New System.Drawing.Size(16, 46)
        Me.colon1.TabIndex = 289
        Me.colon1.TabStop = False
        Me.colon1.Text = ":"
        Me.colon1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'ss
        '
        Me.ss.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ss.BackColor = System.Drawing.SystemColors.Control
        Me.ss.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ss.Font = New System.Drawing.Font("Microsoft Sans Serif", 30.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ss.Location = New System.Drawing.Point(212, 0)
        Me.ss.Margin = New System.Windows.Forms.Padding(0)
        Me.ss.Name = "ss"
        Me.ss.ReadOnly = True
        Me.ss.Size = New System.Drawing.Size(60, 46)
        Me.ss.TabIndex = 288
        Me.ss.TabStop = False
        Me.ss.Text = "00"
        Me.ss.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'hh
        '
        Me.hh.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.hh.BackColor = System.Drawing.SystemColors.Control
        Me.hh.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.hh.Cursor = System.Windows.Forms.Cursors.SizeWE
        Me.hh.Font = New System.Drawing.Font("Microsoft Sans Serif", 30.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.hh.Location = New System.Drawing.Point(60, 0)
        Me.hh.Margin = New System.Windows.Forms.Padding(0)
        Me.hh.Name = "hh"
        Me.hh.ReadOnly = True
        Me.hh.Size = New System.Drawing.Size(60, 46)
        Me.hh.TabIndex = 286
        Me.hh.TabStop = False
        Me.hh.Text = "00"
        Me.hh.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'mm
        '
        Me.mm.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mm.BackColor = System.Drawing.SystemColors.Control
        Me.mm.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.mm.Font = New System.Drawing.Font("Microsoft Sans Serif", 30.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mm.Location = New System.Drawing.Point(136, 0)
        Me.mm.Margin = New System.Windows.Forms.Padding(0)
        Me.mm.Name = "mm"
        Me.mm.ReadOnly = True
        Me.mm.Size = New System.Drawing.Size(60, 46)
        Me.mm.TabIndex = 287
        Me.mm.TabStop = False
        Me.mm.Text = "30"
        Me.mm.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Panel1
        '
        Me.Panel1.AutoSize = True
        Me.Panel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.Panel1.Location = New System.Drawing.Point(88, 47)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(0, 0)
        Me.Panel1.TabIndex = 278
        '
        'TrackBar1
        '
        Me.TrackBar1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TrackBar1.Location = New System.Drawing.Point(6, 10)
        Me.TrackBar1.Margin = New System.Windows.Forms.Padding(6, 10, 6, 0)
        Me.TrackBar1.Maximum = 59
        Me.TrackBar1.Name = "TrackBar1"
        Me.TrackBar1.Size = New System.Drawing.Size(320, 30)
        Me.TrackBar1.TabIndex = 279
        Me.TrackBar1.TickStyle = System.Windows.Forms.TickStyle.None
        '
        'StartBtn
        '
        Me.StartBtn.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.StartBtn.BackColor = System.Drawing.Color.LightSteelBlue
        Me.StartBtn.FlatAppearance.BorderSize = 0
        Me.StartBtn.FlatAppearance.MouseDownBackColor = System.Drawing.Color.SteelBlue
        Me.StartBtn.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.StartBtn.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StartBtn.Location = New System.Drawing.Point(6, 3)
        Me.StartBtn.Margin = New System.Windows.Forms.Padding(6, 3, 6, 3)
        Me.StartBtn.Name = "StartBtn"
        Me.StartBtn.Size = New System.Drawing.Size(208, 32)
        Me.StartBtn.TabIndex = 2
        Me.StartBtn.Text = "Start"
        Me.StartBtn.UseVisualStyleBackColor = False
        '
        'ResetBtn
        '
        Me.ResetBtn.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ResetBtn.BackColor = System.Drawing.Color.LightSteelBlue
        Me.ResetBtn.FlatAppearance.BorderSize = 0
        Me.ResetBtn.FlatAppearance.MouseDownBackColor = System.Drawing.Color.SteelBlue
        Me.ResetBtn.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ResetBtn.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ResetBtn.Location = New System.Drawing.Point(226, 3)
        Me.ResetBtn.Margin = New System.Windows.Forms.Padding(6, 3, 6, 3)
        Me.ResetBtn.Name = "ResetBtn"
        Me.ResetBtn.Size = New System.Drawing.Size(100, 32)
        Me.ResetBtn.TabIndex = 4
        Me.ResetBtn.Text = "Reset"
        Me.ResetBtn.UseVisualStyleBackColor = False
        '
        'Alarm
        '
        Me.Alarm.Interval = 1000
        '
        'CD
        '
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.AutoSize = True
        Me.FlowLayoutPanel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.FlowLayoutPanel1.Controls.Add(Me.TLP1)
        Me.FlowLayoutPanel1.Controls.Add(Me.TLP2)
        Me.FlowLayoutPanel1.Controls.Add(Me.TLP3)
        Me.FlowLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FlowLayoutPanel1.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(1209, 557)
        Me.FlowLayoutPanel1.TabIndex = 280
        '
        'TLP2
        '
        Me.TLP2.AutoSize = True
        Me.TLP2.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.TLP2.ColumnCount = 2
        Me.TLP2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 220.0!))
        Me.TLP2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 112.0!))
        Me.TLP2.Controls.Add(Me.StartBtn, 0, 0)
        Me.TLP2.Controls.Add(Me.ResetBtn, 1, 0)
        Me.TLP2.Location = New System.Drawing.Point(3, 52)
        Me.TLP2.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.TLP2.Name = "TLP2"
        Me.TLP2.RowCount = 1
        Me.TLP2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
        Me.TLP2.Size = New System.Drawing.Size(332, 38)
        Me.TLP2.TabIndex = 281
        '
        'TLP3
        '
        Me.TLP3.ColumnCount = 1
        Me.TLP3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TLP3.Controls.Add(Me.TrackBar1, 0, 0)
        Me.TLP3.Location = New System.Drawing.Point(3, 90)
        Me.TLP3.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.TLP3.Name = "TLP3"
        Me.TLP3.RowCount = 1
        Me.TLP3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TLP3.Size = New System.Drawing.Size(332, 40)
        Me.TLP3.TabIndex = 281
        '
        'CB1
        '
        Me.CB1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CB1.Appearance = System.Windows.Forms.Appearance.Button
        Me.CB1.AutoSize = True
        Me.CB1.BackColor = System.Drawing.SystemColors.Control
        Me.CB1.BackgroundImage = My.Resources.Resources.stopwatch_icon
        Me.CB1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.CB1.Checked = My.MySettings.Default.SWorCD
        Me.CB1.DataBindings.Add(New System.Windows.Forms.Binding("Checked", My.MySettings.Default, "SWorCD", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.CB1.FlatAppearance.BorderSize = 0
        Me.CB1.FlatAppearance.CheckedBackColor = System.Drawing.SystemColors.Control
        Me.CB1.FlatAppearance.MouseDownBackColor = System.Drawing.Color.SteelBlue
        Me.CB1.FlatAppearance.MouseOverBackColor = System.Drawing.Color.LightSteelBlue
        Me.CB1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CB1.Location = New System.Drawing.Point(1, 1)
        Me.CB1.Margin = New System.Windows.Forms.Padding(1)
        Me.CB1.Name = "CB1"
        Me.CB1.Size = New System.Drawing.Size(58, 44)
        Me.CB1.TabIndex = 282
        Me.CB1.UseVisualStyleBackColor = False
        '
        'Button1
        '
        Me.Button1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button1.BackColor = System.Drawing.SystemColors.Control
        Me.Button1.FlatAppearance.BorderColor = System.Drawing.SystemColors.Control
        Me.Button1.FlatAppearance.BorderSize = 0
        Me.Button1.FlatAppearance.MouseDownBackColor = System.Drawing.Color.SteelBlue
        Me.Button1.FlatAppearance.MouseOverBackColor = System.Drawing.Color.LightSteelBlue
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button1.Image = My.Resources.Resources.settings_bars2
        Me.Button1.Location = New System.Drawing.Point(273, 1)
        Me.Button1.Margin = New System.Windows.Forms.Padding(1)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(58, 44)
        Me.Button1.TabIndex = 280
        Me.Button1.UseVisualStyleBackColor = False
        '
        'StopwatchFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(1209, 557)
        Me.ContextMenuStrip = Me.ContextMenuStrip1
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.FlowLayoutPanel1)
        Me.Controls.Add(Me.Panel2)
        Me.DataBindings.Add(New System.Windows.Forms.Binding("Location", My.MySettings.Default, "location", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Location = My.MySettings.Default.location
        Me.Name = "StopwatchFrm"
        Me.Text = "Timer"
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.TLP1.ResumeLayout(False)
        Me.TLP1.PerformLayout()
        CType(Me.TrackBar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.FlowLayoutPanel1.PerformLayout()
        Me.TLP2.ResumeLayout(False)
        Me.TLP3.ResumeLayout(False)
        Me.TLP3.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ShowSettings As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SW As System.Windows.Forms.Timer
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents StartBtn As System.Windows.Forms.Button
    Friend WithEvents ResetBtn As System.Windows.Forms.Button
    Friend WithEvents TrackBar1 As System.Windows.Forms.TrackBar
    Friend WithEvents Alarm As System.Windows.Forms.Timer
    Friend WithEvents CD As System.Windows.Forms.Timer
    Friend WithEvents CB1 As CheckBox
    Friend WithEvents Button1 As Button
    Friend WithEvents ss As TextBox
    Friend WithEvents hh As TextBox
    Friend WithEvents mm As TextBox
    Friend WithEvents colon1 As TextBox
    Friend WithEvents colon2 As TextBox
    Friend WithEvents TLP1 As TableLayoutPanel
    Friend WithEvents FlowLayoutPanel1 As FlowLayoutPanel
    Friend WithEvents TLP2 As TableLayoutPanel
    Friend WithEvents TLP3 As TableLayoutPanel
End Class
