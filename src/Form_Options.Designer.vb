<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Options
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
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

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice sorgente.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_Options))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.NumericUpDown_Enable = New System.Windows.Forms.NumericUpDown()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.NumericUpDown_Address = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown_Identifier = New System.Windows.Forms.NumericUpDown()
        Me.chk_SetID = New System.Windows.Forms.CheckBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.chk_AutomaticUpdate = New System.Windows.Forms.CheckBox()
        Me.chk_WriteFirmware = New System.Windows.Forms.CheckBox()
        Me.chk_Browse = New System.Windows.Forms.CheckBox()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.chk_SendResetCommand = New System.Windows.Forms.CheckBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.cmb_AudioLanguage = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.NumericUpDown_LastID = New System.Windows.Forms.NumericUpDown()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.NumericUpDown_FirstID = New System.Windows.Forms.NumericUpDown()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.CheckBox_IDsettingSequence = New System.Windows.Forms.CheckBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txt_SerialNumberPassword = New System.Windows.Forms.TextBox()
        Me.NumericUpDown_SerialNumber = New System.Windows.Forms.NumericUpDown()
        Me.chk_WriteSerialNumber = New System.Windows.Forms.CheckBox()
        Me.tbar_Speed = New TelreMex.MyTrackBar()
        Me.tbar_Volume = New TelreMex.MyTrackBar()
        Me.TrackBar_MagneticFieldVariations = New TelreMex.MyTrackBar()
        Me.TrackBar_Speed = New TelreMex.MyTrackBar()
        Me.GroupBox1.SuspendLayout()
        CType(Me.NumericUpDown_Enable, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown_Address, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown_Identifier, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.NumericUpDown_LastID, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown_FirstID, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox5.SuspendLayout()
        CType(Me.NumericUpDown_SerialNumber, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.GhostWhite
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.NumericUpDown_Enable)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.NumericUpDown_Address)
        Me.GroupBox1.Controls.Add(Me.NumericUpDown_Identifier)
        Me.GroupBox1.Controls.Add(Me.chk_SetID)
        Me.GroupBox1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.Color.DimGray
        Me.GroupBox1.Location = New System.Drawing.Point(12, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(490, 193)
        Me.GroupBox1.TabIndex = 16
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Set identifier ( FeeTech and Dynamixel )"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.BackColor = System.Drawing.Color.White
        Me.Label10.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label10.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.Black
        Me.Label10.Location = New System.Drawing.Point(13, 90)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(466, 92)
        Me.Label10.TabIndex = 243
        Me.Label10.Text = resources.GetString("Label10.Text")
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.Black
        Me.Label8.Location = New System.Drawing.Point(17, 30)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(105, 18)
        Me.Label8.TabIndex = 241
        Me.Label8.Text = "Enable eeprom"
        '
        'NumericUpDown_Enable
        '
        Me.NumericUpDown_Enable.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NumericUpDown_Enable.ForeColor = System.Drawing.Color.Black
        Me.NumericUpDown_Enable.Location = New System.Drawing.Point(34, 49)
        Me.NumericUpDown_Enable.Maximum = New Decimal(New Integer() {253, 0, 0, 0})
        Me.NumericUpDown_Enable.Name = "NumericUpDown_Enable"
        Me.NumericUpDown_Enable.Size = New System.Drawing.Size(68, 26)
        Me.NumericUpDown_Enable.TabIndex = 239
        Me.NumericUpDown_Enable.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.NumericUpDown_Enable.Value = New Decimal(New Integer() {55, 0, 0, 0})
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.Black
        Me.Label6.Location = New System.Drawing.Point(234, 30)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(65, 18)
        Me.Label6.TabIndex = 238
        Me.Label6.Text = "Identifier"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.Black
        Me.Label5.Location = New System.Drawing.Point(140, 30)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(60, 18)
        Me.Label5.TabIndex = 237
        Me.Label5.Text = "Address"
        '
        'NumericUpDown_Address
        '
        Me.NumericUpDown_Address.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NumericUpDown_Address.ForeColor = System.Drawing.Color.Black
        Me.NumericUpDown_Address.Location = New System.Drawing.Point(136, 49)
        Me.NumericUpDown_Address.Maximum = New Decimal(New Integer() {253, 0, 0, 0})
        Me.NumericUpDown_Address.Name = "NumericUpDown_Address"
        Me.NumericUpDown_Address.Size = New System.Drawing.Size(68, 26)
        Me.NumericUpDown_Address.TabIndex = 235
        Me.NumericUpDown_Address.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.NumericUpDown_Address.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'NumericUpDown_Identifier
        '
        Me.NumericUpDown_Identifier.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NumericUpDown_Identifier.ForeColor = System.Drawing.Color.Black
        Me.NumericUpDown_Identifier.Location = New System.Drawing.Point(233, 49)
        Me.NumericUpDown_Identifier.Maximum = New Decimal(New Integer() {252, 0, 0, 0})
        Me.NumericUpDown_Identifier.Name = "NumericUpDown_Identifier"
        Me.NumericUpDown_Identifier.Size = New System.Drawing.Size(68, 26)
        Me.NumericUpDown_Identifier.TabIndex = 234
        Me.NumericUpDown_Identifier.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.NumericUpDown_Identifier.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'chk_SetID
        '
        Me.chk_SetID.Appearance = System.Windows.Forms.Appearance.Button
        Me.chk_SetID.BackColor = System.Drawing.Color.Cornsilk
        Me.chk_SetID.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.chk_SetID.FlatAppearance.CheckedBackColor = System.Drawing.Color.Orange
        Me.chk_SetID.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chk_SetID.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chk_SetID.ForeColor = System.Drawing.Color.Black
        Me.chk_SetID.Location = New System.Drawing.Point(328, 46)
        Me.chk_SetID.Name = "chk_SetID"
        Me.chk_SetID.Size = New System.Drawing.Size(148, 30)
        Me.chk_SetID.TabIndex = 230
        Me.chk_SetID.Text = "SET DEVICE ID"
        Me.chk_SetID.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chk_SetID.UseVisualStyleBackColor = False
        '
        'GroupBox3
        '
        Me.GroupBox3.BackColor = System.Drawing.Color.AntiqueWhite
        Me.GroupBox3.Controls.Add(Me.chk_AutomaticUpdate)
        Me.GroupBox3.Controls.Add(Me.chk_WriteFirmware)
        Me.GroupBox3.Controls.Add(Me.chk_Browse)
        Me.GroupBox3.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox3.ForeColor = System.Drawing.Color.DimGray
        Me.GroupBox3.Location = New System.Drawing.Point(529, 13)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(490, 113)
        Me.GroupBox3.TabIndex = 17
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Firmware update ( TMOT )"
        '
        'chk_AutomaticUpdate
        '
        Me.chk_AutomaticUpdate.AutoSize = True
        Me.chk_AutomaticUpdate.BackColor = System.Drawing.Color.Transparent
        Me.chk_AutomaticUpdate.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chk_AutomaticUpdate.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chk_AutomaticUpdate.ForeColor = System.Drawing.Color.Black
        Me.chk_AutomaticUpdate.Location = New System.Drawing.Point(247, 32)
        Me.chk_AutomaticUpdate.Name = "chk_AutomaticUpdate"
        Me.chk_AutomaticUpdate.Size = New System.Drawing.Size(203, 22)
        Me.chk_AutomaticUpdate.TabIndex = 232
        Me.chk_AutomaticUpdate.Text = "Automatic firmware update"
        Me.chk_AutomaticUpdate.UseVisualStyleBackColor = False
        '
        'chk_WriteFirmware
        '
        Me.chk_WriteFirmware.Appearance = System.Windows.Forms.Appearance.Button
        Me.chk_WriteFirmware.BackColor = System.Drawing.Color.Cornsilk
        Me.chk_WriteFirmware.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.chk_WriteFirmware.FlatAppearance.CheckedBackColor = System.Drawing.Color.Orange
        Me.chk_WriteFirmware.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chk_WriteFirmware.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chk_WriteFirmware.ForeColor = System.Drawing.Color.Black
        Me.chk_WriteFirmware.Location = New System.Drawing.Point(12, 69)
        Me.chk_WriteFirmware.Name = "chk_WriteFirmware"
        Me.chk_WriteFirmware.Size = New System.Drawing.Size(466, 32)
        Me.chk_WriteFirmware.TabIndex = 231
        Me.chk_WriteFirmware.Text = "Write firmware to all the connected motors"
        Me.chk_WriteFirmware.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chk_WriteFirmware.UseVisualStyleBackColor = False
        '
        'chk_Browse
        '
        Me.chk_Browse.Appearance = System.Windows.Forms.Appearance.Button
        Me.chk_Browse.BackColor = System.Drawing.Color.Cornsilk
        Me.chk_Browse.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.chk_Browse.FlatAppearance.CheckedBackColor = System.Drawing.Color.Orange
        Me.chk_Browse.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chk_Browse.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chk_Browse.ForeColor = System.Drawing.Color.Black
        Me.chk_Browse.Location = New System.Drawing.Point(12, 28)
        Me.chk_Browse.Name = "chk_Browse"
        Me.chk_Browse.Size = New System.Drawing.Size(196, 30)
        Me.chk_Browse.TabIndex = 230
        Me.chk_Browse.Text = "Browse firmware location"
        Me.chk_Browse.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chk_Browse.UseVisualStyleBackColor = False
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(14, 24)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(463, 9)
        Me.ProgressBar1.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.ProgressBar1.TabIndex = 233
        '
        'Timer1
        '
        '
        'GroupBox4
        '
        Me.GroupBox4.BackColor = System.Drawing.Color.AntiqueWhite
        Me.GroupBox4.Controls.Add(Me.Label3)
        Me.GroupBox4.Controls.Add(Me.TextBox1)
        Me.GroupBox4.Controls.Add(Me.ProgressBar1)
        Me.GroupBox4.Controls.Add(Me.TrackBar_Speed)
        Me.GroupBox4.Controls.Add(Me.chk_SendResetCommand)
        Me.GroupBox4.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox4.ForeColor = System.Drawing.Color.DimGray
        Me.GroupBox4.Location = New System.Drawing.Point(529, 132)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(490, 181)
        Me.GroupBox4.TabIndex = 18
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Advanced firmware options ( TMOT )"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.Black
        Me.Label3.Location = New System.Drawing.Point(245, 133)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(94, 36)
        Me.Label3.TabIndex = 244
        Me.Label3.Text = "Programming" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "speed"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TextBox1
        '
        Me.TextBox1.BackColor = System.Drawing.Color.White
        Me.TextBox1.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox1.ForeColor = System.Drawing.Color.DimGray
        Me.TextBox1.Location = New System.Drawing.Point(12, 38)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ReadOnly = True
        Me.TextBox1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox1.Size = New System.Drawing.Size(467, 86)
        Me.TextBox1.TabIndex = 234
        '
        'chk_SendResetCommand
        '
        Me.chk_SendResetCommand.Appearance = System.Windows.Forms.Appearance.Button
        Me.chk_SendResetCommand.BackColor = System.Drawing.Color.Cornsilk
        Me.chk_SendResetCommand.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.chk_SendResetCommand.FlatAppearance.CheckedBackColor = System.Drawing.Color.Orange
        Me.chk_SendResetCommand.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chk_SendResetCommand.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chk_SendResetCommand.ForeColor = System.Drawing.Color.Black
        Me.chk_SendResetCommand.Location = New System.Drawing.Point(21, 137)
        Me.chk_SendResetCommand.Name = "chk_SendResetCommand"
        Me.chk_SendResetCommand.Size = New System.Drawing.Size(194, 30)
        Me.chk_SendResetCommand.TabIndex = 230
        Me.chk_SendResetCommand.Text = "Send reset command"
        Me.chk_SendResetCommand.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chk_SendResetCommand.UseVisualStyleBackColor = False
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.GhostWhite
        Me.GroupBox2.Controls.Add(Me.tbar_Speed)
        Me.GroupBox2.Controls.Add(Me.tbar_Volume)
        Me.GroupBox2.Controls.Add(Me.cmb_AudioLanguage)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.NumericUpDown_LastID)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.NumericUpDown_FirstID)
        Me.GroupBox2.Controls.Add(Me.TrackBar_MagneticFieldVariations)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.CheckBox_IDsettingSequence)
        Me.GroupBox2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.ForeColor = System.Drawing.Color.DimGray
        Me.GroupBox2.Location = New System.Drawing.Point(12, 218)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(502, 200)
        Me.GroupBox2.TabIndex = 19
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Set identifier ( TMOT )"
        '
        'cmb_AudioLanguage
        '
        Me.cmb_AudioLanguage.BackColor = System.Drawing.Color.WhiteSmoke
        Me.cmb_AudioLanguage.DropDownHeight = 450
        Me.cmb_AudioLanguage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_AudioLanguage.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmb_AudioLanguage.ForeColor = System.Drawing.Color.Black
        Me.cmb_AudioLanguage.FormattingEnabled = True
        Me.cmb_AudioLanguage.IntegralHeight = False
        Me.cmb_AudioLanguage.Location = New System.Drawing.Point(19, 161)
        Me.cmb_AudioLanguage.Name = "cmb_AudioLanguage"
        Me.cmb_AudioLanguage.Size = New System.Drawing.Size(178, 24)
        Me.cmb_AudioLanguage.TabIndex = 245
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.Black
        Me.Label9.Location = New System.Drawing.Point(61, 138)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(87, 18)
        Me.Label9.TabIndex = 244
        Me.Label9.Text = "Audio helper"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Black
        Me.Label2.Location = New System.Drawing.Point(135, 30)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 18)
        Me.Label2.TabIndex = 243
        Me.Label2.Text = "Last ID"
        '
        'NumericUpDown_LastID
        '
        Me.NumericUpDown_LastID.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NumericUpDown_LastID.ForeColor = System.Drawing.Color.Black
        Me.NumericUpDown_LastID.Location = New System.Drawing.Point(130, 50)
        Me.NumericUpDown_LastID.Maximum = New Decimal(New Integer() {252, 0, 0, 0})
        Me.NumericUpDown_LastID.Name = "NumericUpDown_LastID"
        Me.NumericUpDown_LastID.Size = New System.Drawing.Size(68, 26)
        Me.NumericUpDown_LastID.TabIndex = 242
        Me.NumericUpDown_LastID.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.NumericUpDown_LastID.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(35, 30)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(56, 18)
        Me.Label1.TabIndex = 241
        Me.Label1.Text = "First ID"
        '
        'NumericUpDown_FirstID
        '
        Me.NumericUpDown_FirstID.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NumericUpDown_FirstID.ForeColor = System.Drawing.Color.Black
        Me.NumericUpDown_FirstID.Location = New System.Drawing.Point(30, 50)
        Me.NumericUpDown_FirstID.Maximum = New Decimal(New Integer() {252, 0, 0, 0})
        Me.NumericUpDown_FirstID.Name = "NumericUpDown_FirstID"
        Me.NumericUpDown_FirstID.Size = New System.Drawing.Size(67, 26)
        Me.NumericUpDown_FirstID.TabIndex = 240
        Me.NumericUpDown_FirstID.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.NumericUpDown_FirstID.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.Black
        Me.Label4.Location = New System.Drawing.Point(239, 21)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(217, 18)
        Me.Label4.TabIndex = 238
        Me.Label4.Text = "Device selection using a magnet"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'CheckBox_IDsettingSequence
        '
        Me.CheckBox_IDsettingSequence.Appearance = System.Windows.Forms.Appearance.Button
        Me.CheckBox_IDsettingSequence.AutoCheck = False
        Me.CheckBox_IDsettingSequence.BackColor = System.Drawing.Color.Cornsilk
        Me.CheckBox_IDsettingSequence.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.CheckBox_IDsettingSequence.FlatAppearance.CheckedBackColor = System.Drawing.Color.Orange
        Me.CheckBox_IDsettingSequence.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CheckBox_IDsettingSequence.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBox_IDsettingSequence.ForeColor = System.Drawing.Color.Black
        Me.CheckBox_IDsettingSequence.Location = New System.Drawing.Point(13, 86)
        Me.CheckBox_IDsettingSequence.Name = "CheckBox_IDsettingSequence"
        Me.CheckBox_IDsettingSequence.Size = New System.Drawing.Size(464, 30)
        Me.CheckBox_IDsettingSequence.TabIndex = 230
        Me.CheckBox_IDsettingSequence.Text = "START THE ID SETTING SEQUENCE"
        Me.CheckBox_IDsettingSequence.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBox_IDsettingSequence.UseVisualStyleBackColor = False
        '
        'GroupBox5
        '
        Me.GroupBox5.BackColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.GroupBox5.Controls.Add(Me.Label7)
        Me.GroupBox5.Controls.Add(Me.txt_SerialNumberPassword)
        Me.GroupBox5.Controls.Add(Me.NumericUpDown_SerialNumber)
        Me.GroupBox5.Controls.Add(Me.chk_WriteSerialNumber)
        Me.GroupBox5.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox5.ForeColor = System.Drawing.Color.DimGray
        Me.GroupBox5.Location = New System.Drawing.Point(529, 324)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(490, 113)
        Me.GroupBox5.TabIndex = 20
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Progressive serial number ( TMOT )"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.Black
        Me.Label7.Location = New System.Drawing.Point(230, 36)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(69, 18)
        Me.Label7.TabIndex = 245
        Me.Label7.Text = "Password"
        '
        'txt_SerialNumberPassword
        '
        Me.txt_SerialNumberPassword.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_SerialNumberPassword.Location = New System.Drawing.Point(303, 33)
        Me.txt_SerialNumberPassword.MaxLength = 12
        Me.txt_SerialNumberPassword.Name = "txt_SerialNumberPassword"
        Me.txt_SerialNumberPassword.Size = New System.Drawing.Size(172, 26)
        Me.txt_SerialNumberPassword.TabIndex = 244
        Me.txt_SerialNumberPassword.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'NumericUpDown_SerialNumber
        '
        Me.NumericUpDown_SerialNumber.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NumericUpDown_SerialNumber.ForeColor = System.Drawing.Color.Black
        Me.NumericUpDown_SerialNumber.Location = New System.Drawing.Point(14, 32)
        Me.NumericUpDown_SerialNumber.Maximum = New Decimal(New Integer() {-294967296, 0, 0, 0})
        Me.NumericUpDown_SerialNumber.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDown_SerialNumber.Name = "NumericUpDown_SerialNumber"
        Me.NumericUpDown_SerialNumber.Size = New System.Drawing.Size(144, 26)
        Me.NumericUpDown_SerialNumber.TabIndex = 243
        Me.NumericUpDown_SerialNumber.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.NumericUpDown_SerialNumber.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'chk_WriteSerialNumber
        '
        Me.chk_WriteSerialNumber.Appearance = System.Windows.Forms.Appearance.Button
        Me.chk_WriteSerialNumber.BackColor = System.Drawing.Color.Cornsilk
        Me.chk_WriteSerialNumber.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.chk_WriteSerialNumber.FlatAppearance.CheckedBackColor = System.Drawing.Color.Orange
        Me.chk_WriteSerialNumber.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chk_WriteSerialNumber.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chk_WriteSerialNumber.ForeColor = System.Drawing.Color.Black
        Me.chk_WriteSerialNumber.Location = New System.Drawing.Point(12, 69)
        Me.chk_WriteSerialNumber.Name = "chk_WriteSerialNumber"
        Me.chk_WriteSerialNumber.Size = New System.Drawing.Size(466, 32)
        Me.chk_WriteSerialNumber.TabIndex = 231
        Me.chk_WriteSerialNumber.Text = "Write and increase the Serial Number"
        Me.chk_WriteSerialNumber.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chk_WriteSerialNumber.UseVisualStyleBackColor = False
        '
        'tbar_Speed
        '
        Me.tbar_Speed.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.tbar_Speed.BackColor = System.Drawing.Color.Transparent
        Me.tbar_Speed.BorderRoundRectSize = New System.Drawing.Size(8, 8)
        Me.tbar_Speed.ColorRectangleBorder = System.Drawing.Color.LightGray
        Me.tbar_Speed.DefaultValue = 0
        Me.tbar_Speed.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbar_Speed.ForeColor = System.Drawing.Color.Silver
        Me.tbar_Speed.LargeChange = CType(5UI, UInteger)
        Me.tbar_Speed.Location = New System.Drawing.Point(352, 159)
        Me.tbar_Speed.Logaritmicity = 1.0!
        Me.tbar_Speed.Maximum = 10
        Me.tbar_Speed.Minimum = -10
        Me.tbar_Speed.Name = "tbar_Speed"
        Me.tbar_Speed.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.tbar_Speed.ShowTextAlways = True
        Me.tbar_Speed.Size = New System.Drawing.Size(125, 29)
        Me.tbar_Speed.SmallChange = CType(1UI, UInteger)
        Me.tbar_Speed.TabIndex = 11
        Me.tbar_Speed.TabStop = False
        Me.tbar_Speed.Text = "Speed"
        Me.tbar_Speed.TextColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(60, Byte), Integer))
        Me.tbar_Speed.ThumbOuterColor = System.Drawing.Color.DarkGray
        Me.tbar_Speed.ThumbRoundRectSize = New System.Drawing.Size(12, 12)
        Me.tbar_Speed.TickStyle = System.Windows.Forms.TickStyle.BottomRight
        Me.tbar_Speed.Value = 0
        '
        'tbar_Volume
        '
        Me.tbar_Volume.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.tbar_Volume.BackColor = System.Drawing.Color.Transparent
        Me.tbar_Volume.BorderRoundRectSize = New System.Drawing.Size(8, 8)
        Me.tbar_Volume.ColorRectangleBorder = System.Drawing.Color.LightGray
        Me.tbar_Volume.DefaultValue = 100
        Me.tbar_Volume.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbar_Volume.ForeColor = System.Drawing.Color.Silver
        Me.tbar_Volume.LargeChange = CType(5UI, UInteger)
        Me.tbar_Volume.Location = New System.Drawing.Point(209, 159)
        Me.tbar_Volume.Logaritmicity = 1.0!
        Me.tbar_Volume.Name = "tbar_Volume"
        Me.tbar_Volume.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.tbar_Volume.ShowTextAlways = True
        Me.tbar_Volume.Size = New System.Drawing.Size(124, 29)
        Me.tbar_Volume.SmallChange = CType(1UI, UInteger)
        Me.tbar_Volume.TabIndex = 12
        Me.tbar_Volume.TabStop = False
        Me.tbar_Volume.Text = "Volume"
        Me.tbar_Volume.TextColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(60, Byte), Integer))
        Me.tbar_Volume.ThumbOuterColor = System.Drawing.Color.DarkGray
        Me.tbar_Volume.ThumbRoundRectSize = New System.Drawing.Size(12, 12)
        Me.tbar_Volume.TickStyle = System.Windows.Forms.TickStyle.BottomRight
        Me.tbar_Volume.Value = 100
        '
        'TrackBar_MagneticFieldVariations
        '
        Me.TrackBar_MagneticFieldVariations.BackColor = System.Drawing.Color.Transparent
        Me.TrackBar_MagneticFieldVariations.BorderRoundRectSize = New System.Drawing.Size(8, 8)
        Me.TrackBar_MagneticFieldVariations.DefaultValue = 10
        Me.TrackBar_MagneticFieldVariations.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TrackBar_MagneticFieldVariations.ForeColor = System.Drawing.Color.Silver
        Me.TrackBar_MagneticFieldVariations.LargeChange = CType(5UI, UInteger)
        Me.TrackBar_MagneticFieldVariations.Location = New System.Drawing.Point(228, 44)
        Me.TrackBar_MagneticFieldVariations.Logaritmicity = 1.0!
        Me.TrackBar_MagneticFieldVariations.Minimum = 1
        Me.TrackBar_MagneticFieldVariations.Name = "TrackBar_MagneticFieldVariations"
        Me.TrackBar_MagneticFieldVariations.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.TrackBar_MagneticFieldVariations.ShowTextAlways = True
        Me.TrackBar_MagneticFieldVariations.Size = New System.Drawing.Size(241, 33)
        Me.TrackBar_MagneticFieldVariations.SmallChange = CType(1UI, UInteger)
        Me.TrackBar_MagneticFieldVariations.TabIndex = 239
        Me.TrackBar_MagneticFieldVariations.Text = "Minimum change"
        Me.TrackBar_MagneticFieldVariations.TextColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(60, Byte), Integer))
        Me.TrackBar_MagneticFieldVariations.ThumbRoundRectSize = New System.Drawing.Size(12, 12)
        Me.TrackBar_MagneticFieldVariations.TickStyle = System.Windows.Forms.TickStyle.TopLeft
        Me.TrackBar_MagneticFieldVariations.Value = 10
        '
        'TrackBar_Speed
        '
        Me.TrackBar_Speed.BackColor = System.Drawing.Color.Transparent
        Me.TrackBar_Speed.BorderRoundRectSize = New System.Drawing.Size(8, 8)
        Me.TrackBar_Speed.DefaultValue = 1
        Me.TrackBar_Speed.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TrackBar_Speed.ForeColor = System.Drawing.Color.Gray
        Me.TrackBar_Speed.LargeChange = CType(5UI, UInteger)
        Me.TrackBar_Speed.Location = New System.Drawing.Point(343, 137)
        Me.TrackBar_Speed.Logaritmicity = 1.0!
        Me.TrackBar_Speed.Maximum = 5
        Me.TrackBar_Speed.Minimum = 1
        Me.TrackBar_Speed.Name = "TrackBar_Speed"
        Me.TrackBar_Speed.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.TrackBar_Speed.Size = New System.Drawing.Size(134, 32)
        Me.TrackBar_Speed.SmallChange = CType(1UI, UInteger)
        Me.TrackBar_Speed.TabIndex = 231
        Me.TrackBar_Speed.Text = "Programming speed"
        Me.TrackBar_Speed.TextColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.TrackBar_Speed.ThumbRoundRectSize = New System.Drawing.Size(12, 12)
        Me.TrackBar_Speed.TickCount = 4
        Me.TrackBar_Speed.TickStyle = System.Windows.Forms.TickStyle.TopLeft
        Me.TrackBar_Speed.Value = 1
        '
        'Form_Options
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Cornsilk
        Me.ClientSize = New System.Drawing.Size(1038, 449)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox1)
        Me.ForeColor = System.Drawing.Color.Black
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form_Options"
        Me.Opacity = 0R
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Form Options"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.NumericUpDown_Enable, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown_Address, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown_Identifier, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.NumericUpDown_LastID, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown_FirstID, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        CType(Me.NumericUpDown_SerialNumber, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents NumericUpDown_Address As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown_Identifier As System.Windows.Forms.NumericUpDown
    Friend WithEvents chk_SetID As CheckBox
    Friend WithEvents Label6 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents NumericUpDown_Enable As NumericUpDown
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents chk_Browse As CheckBox
    Friend WithEvents chk_WriteFirmware As CheckBox
    Friend WithEvents chk_AutomaticUpdate As System.Windows.Forms.CheckBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents chk_SendResetCommand As CheckBox
    Friend WithEvents TrackBar_Speed As MyTrackBar
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents Label4 As Label
    Friend WithEvents CheckBox_IDsettingSequence As CheckBox
    Friend WithEvents TrackBar_MagneticFieldVariations As MyTrackBar
    Friend WithEvents Label1 As Label
    Friend WithEvents NumericUpDown_FirstID As NumericUpDown
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown_LastID As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents cmb_AudioLanguage As System.Windows.Forms.ComboBox
    Friend WithEvents tbar_Volume As MyTrackBar
    Friend WithEvents tbar_Speed As MyTrackBar
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents chk_WriteSerialNumber As System.Windows.Forms.CheckBox
    Friend WithEvents NumericUpDown_SerialNumber As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txt_SerialNumberPassword As System.Windows.Forms.TextBox
End Class
