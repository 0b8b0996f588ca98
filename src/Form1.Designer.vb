<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_Options))
        Me.Panel_Tools = New System.Windows.Forms.Panel()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.RTB = New TelreMex.MyRichTextBox()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.chk_Connect = New System.Windows.Forms.CheckBox()
        Me.cmb_ComPort = New System.Windows.Forms.ComboBox()
        Me.cmb_ComSpeed = New System.Windows.Forms.ComboBox()
        Me.chk_Reconnect = New System.Windows.Forms.CheckBox()
        Me.chk_ScanPorts = New System.Windows.Forms.CheckBox()
        Me.lbl_Statistics = New System.Windows.Forms.Label()
        Me.chk_Options = New System.Windows.Forms.CheckBox()
        Me.chk_Load = New System.Windows.Forms.CheckBox()
        Me.chk_SaveAs = New System.Windows.Forms.CheckBox()
        Me.lbl_LinesCount = New System.Windows.Forms.Label()
        Me.tkbar_Zoom = New TelreMex.MyTrackBar()
        Me.tkbar_Transparency = New TelreMex.MyTrackBar()
        Me.Panel_Tools.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel_Tools
        '
        Me.Panel_Tools.Controls.Add(Me.chk_Connect)
        Me.Panel_Tools.Controls.Add(Me.cmb_ComPort)
        Me.Panel_Tools.Controls.Add(Me.cmb_ComSpeed)
        Me.Panel_Tools.Controls.Add(Me.chk_Reconnect)
        Me.Panel_Tools.Controls.Add(Me.chk_ScanPorts)
        Me.Panel_Tools.Controls.Add(Me.lbl_Statistics)
        Me.Panel_Tools.Controls.Add(Me.chk_Options)
        Me.Panel_Tools.Controls.Add(Me.chk_Load)
        Me.Panel_Tools.Controls.Add(Me.chk_SaveAs)
        Me.Panel_Tools.Controls.Add(Me.lbl_LinesCount)
        Me.Panel_Tools.Controls.Add(Me.tkbar_Zoom)
        Me.Panel_Tools.Controls.Add(Me.tkbar_Transparency)
        Me.Panel_Tools.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_Tools.Name = "Panel_Tools"
        Me.Panel_Tools.Size = New System.Drawing.Size(800, 70)
        '
        'chk_Connect
        '
        Me.chk_Connect.Appearance = System.Windows.Forms.Appearance.Button
        Me.chk_Connect.AutoCheck = False
        Me.chk_Connect.BackColor = System.Drawing.Color.OldLace
        Me.chk_Connect.FlatAppearance.BorderColor = System.Drawing.Color.DarkGray
        Me.chk_Connect.FlatAppearance.CheckedBackColor = System.Drawing.Color.Orange
        Me.chk_Connect.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chk_Connect.Location = New System.Drawing.Point(6, 6)
        Me.chk_Connect.Name = "chk_Connect"
        Me.chk_Connect.Size = New System.Drawing.Size(100, 26)
        Me.chk_Connect.Text = "CONNECT"
        Me.chk_Connect.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chk_Connect.UseVisualStyleBackColor = False
        '
        'cmb_ComPort
        '
        Me.cmb_ComPort.Location = New System.Drawing.Point(112, 8)
        Me.cmb_ComPort.Name = "cmb_ComPort"
        Me.cmb_ComPort.Size = New System.Drawing.Size(140, 21)
        '
        'cmb_ComSpeed
        '
        Me.cmb_ComSpeed.Location = New System.Drawing.Point(258, 8)
        Me.cmb_ComSpeed.Name = "cmb_ComSpeed"
        Me.cmb_ComSpeed.Size = New System.Drawing.Size(90, 21)
        '
        'chk_Reconnect
        '
        Me.chk_Reconnect.AutoSize = True
        Me.chk_Reconnect.Location = New System.Drawing.Point(356, 10)
        Me.chk_Reconnect.Name = "chk_Reconnect"
        Me.chk_Reconnect.Text = "Reconnect"
        '
        'chk_ScanPorts
        '
        Me.chk_ScanPorts.AutoSize = True
        Me.chk_ScanPorts.Location = New System.Drawing.Point(446, 10)
        Me.chk_ScanPorts.Name = "chk_ScanPorts"
        Me.chk_ScanPorts.Text = "Scan ports"
        '
        'lbl_Statistics
        '
        Me.lbl_Statistics.Location = New System.Drawing.Point(540, 9)
        Me.lbl_Statistics.Name = "lbl_Statistics"
        Me.lbl_Statistics.Size = New System.Drawing.Size(150, 20)
        Me.lbl_Statistics.Text = ""
        Me.lbl_Statistics.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chk_Options
        '
        Me.chk_Options.Appearance = System.Windows.Forms.Appearance.Button
        Me.chk_Options.AutoCheck = False
        Me.chk_Options.BackColor = System.Drawing.Color.OldLace
        Me.chk_Options.FlatAppearance.BorderColor = System.Drawing.Color.DarkGray
        Me.chk_Options.FlatAppearance.CheckedBackColor = System.Drawing.Color.Orange
        Me.chk_Options.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chk_Options.Location = New System.Drawing.Point(700, 6)
        Me.chk_Options.Name = "chk_Options"
        Me.chk_Options.Size = New System.Drawing.Size(90, 26)
        Me.chk_Options.Text = "OPTIONS"
        Me.chk_Options.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chk_Options.UseVisualStyleBackColor = False
        '
        'chk_Load
        '
        Me.chk_Load.Appearance = System.Windows.Forms.Appearance.Button
        Me.chk_Load.AutoCheck = False
        Me.chk_Load.BackColor = System.Drawing.Color.OldLace
        Me.chk_Load.FlatAppearance.BorderColor = System.Drawing.Color.DarkGray
        Me.chk_Load.FlatAppearance.CheckedBackColor = System.Drawing.Color.Orange
        Me.chk_Load.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chk_Load.Location = New System.Drawing.Point(6, 38)
        Me.chk_Load.Name = "chk_Load"
        Me.chk_Load.Size = New System.Drawing.Size(70, 26)
        Me.chk_Load.Text = "LOAD"
        Me.chk_Load.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chk_Load.UseVisualStyleBackColor = False
        '
        'chk_SaveAs
        '
        Me.chk_SaveAs.Appearance = System.Windows.Forms.Appearance.Button
        Me.chk_SaveAs.AutoCheck = False
        Me.chk_SaveAs.BackColor = System.Drawing.Color.OldLace
        Me.chk_SaveAs.FlatAppearance.BorderColor = System.Drawing.Color.DarkGray
        Me.chk_SaveAs.FlatAppearance.CheckedBackColor = System.Drawing.Color.Orange
        Me.chk_SaveAs.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chk_SaveAs.Location = New System.Drawing.Point(82, 38)
        Me.chk_SaveAs.Name = "chk_SaveAs"
        Me.chk_SaveAs.Size = New System.Drawing.Size(80, 26)
        Me.chk_SaveAs.Text = "SAVE AS"
        Me.chk_SaveAs.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chk_SaveAs.UseVisualStyleBackColor = False
        '
        'lbl_LinesCount
        '
        Me.lbl_LinesCount.Location = New System.Drawing.Point(170, 41)
        Me.lbl_LinesCount.Name = "lbl_LinesCount"
        Me.lbl_LinesCount.Size = New System.Drawing.Size(90, 20)
        Me.lbl_LinesCount.Text = ""
        Me.lbl_LinesCount.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tkbar_Zoom
        '
        Me.tkbar_Zoom.BackColor = System.Drawing.Color.Transparent
        Me.tkbar_Zoom.BorderRoundRectSize = New System.Drawing.Size(8, 8)
        Me.tkbar_Zoom.ColorRectangleBorder = System.Drawing.Color.LightGray
        Me.tkbar_Zoom.DefaultValue = 100
        Me.tkbar_Zoom.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tkbar_Zoom.ForeColor = System.Drawing.Color.Silver
        Me.tkbar_Zoom.LargeChange = CType(10UI, UInteger)
        Me.tkbar_Zoom.Location = New System.Drawing.Point(300, 36)
        Me.tkbar_Zoom.Logaritmicity = 1.0!
        Me.tkbar_Zoom.Maximum = 300
        Me.tkbar_Zoom.Minimum = 50
        Me.tkbar_Zoom.Name = "tkbar_Zoom"
        Me.tkbar_Zoom.ShowTextAlways = True
        Me.tkbar_Zoom.Size = New System.Drawing.Size(150, 29)
        Me.tkbar_Zoom.SmallChange = CType(1UI, UInteger)
        Me.tkbar_Zoom.TabStop = False
        Me.tkbar_Zoom.Text = "Zoom"
        Me.tkbar_Zoom.TextColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(60, Byte), Integer))
        Me.tkbar_Zoom.ThumbOuterColor = System.Drawing.Color.DarkGray
        Me.tkbar_Zoom.ThumbRoundRectSize = New System.Drawing.Size(12, 12)
        Me.tkbar_Zoom.TickStyle = System.Windows.Forms.TickStyle.BottomRight
        Me.tkbar_Zoom.Value = 100
        '
        'tkbar_Transparency
        '
        Me.tkbar_Transparency.BackColor = System.Drawing.Color.Transparent
        Me.tkbar_Transparency.BorderRoundRectSize = New System.Drawing.Size(8, 8)
        Me.tkbar_Transparency.ColorRectangleBorder = System.Drawing.Color.LightGray
        Me.tkbar_Transparency.DefaultValue = 0
        Me.tkbar_Transparency.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tkbar_Transparency.ForeColor = System.Drawing.Color.Silver
        Me.tkbar_Transparency.LargeChange = CType(10UI, UInteger)
        Me.tkbar_Transparency.Location = New System.Drawing.Point(470, 36)
        Me.tkbar_Transparency.Logaritmicity = 1.0!
        Me.tkbar_Transparency.Maximum = 80
        Me.tkbar_Transparency.Minimum = 0
        Me.tkbar_Transparency.Name = "tkbar_Transparency"
        Me.tkbar_Transparency.ShowTextAlways = True
        Me.tkbar_Transparency.Size = New System.Drawing.Size(150, 29)
        Me.tkbar_Transparency.SmallChange = CType(1UI, UInteger)
        Me.tkbar_Transparency.TabStop = False
        Me.tkbar_Transparency.Text = "Transparency"
        Me.tkbar_Transparency.TextColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(60, Byte), Integer))
        Me.tkbar_Transparency.ThumbOuterColor = System.Drawing.Color.DarkGray
        Me.tkbar_Transparency.ThumbRoundRectSize = New System.Drawing.Size(12, 12)
        Me.tkbar_Transparency.TickStyle = System.Windows.Forms.TickStyle.BottomRight
        Me.tkbar_Transparency.Value = 0
'
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.RTB)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Text = "Commands"
        '
        'RTB
        '
        Me.RTB.AcceptsTab = True
        Me.RTB.BackColor = System.Drawing.Color.White
        Me.RTB.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RTB.Font = New System.Drawing.Font("Courier New", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RTB.Name = "RTB"
        Me.RTB.WordWrap = False
        '
        'Timer1
        '
        Me.Timer1.Interval = 500
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Cornsilk
        Me.ClientSize = New System.Drawing.Size(800, 560)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Panel_Tools)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "TelreMex"
        Me.Panel_Tools.ResumeLayout(False)
        Me.Panel_Tools.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Panel_Tools As System.Windows.Forms.Panel
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents RTB As MyRichTextBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents chk_Connect As System.Windows.Forms.CheckBox
    Friend WithEvents cmb_ComPort As System.Windows.Forms.ComboBox
    Friend WithEvents cmb_ComSpeed As System.Windows.Forms.ComboBox
    Friend WithEvents chk_Reconnect As System.Windows.Forms.CheckBox
    Friend WithEvents chk_ScanPorts As System.Windows.Forms.CheckBox
    Friend WithEvents lbl_Statistics As System.Windows.Forms.Label
    Friend WithEvents chk_Options As System.Windows.Forms.CheckBox
    Friend WithEvents chk_Load As System.Windows.Forms.CheckBox
    Friend WithEvents chk_SaveAs As System.Windows.Forms.CheckBox
    Friend WithEvents lbl_LinesCount As System.Windows.Forms.Label
    Friend WithEvents tkbar_Zoom As MyTrackBar
    Friend WithEvents tkbar_Transparency As MyTrackBar
End Class
