<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Input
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_Input))
        Me.txt_Input = New System.Windows.Forms.TextBox()
        Me.lbl_Prompt = New System.Windows.Forms.Label()
        Me.chk_OpenDocsFolder = New System.Windows.Forms.CheckBox()
        Me.chk_Select = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'txt_Input
        '
        Me.txt_Input.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txt_Input.BackColor = System.Drawing.Color.White
        Me.txt_Input.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Input.ForeColor = System.Drawing.Color.Black
        Me.txt_Input.Location = New System.Drawing.Point(12, 39)
        Me.txt_Input.Name = "txt_Input"
        Me.txt_Input.Size = New System.Drawing.Size(268, 26)
        Me.txt_Input.TabIndex = 3
        Me.txt_Input.TabStop = False
        '
        'lbl_Prompt
        '
        Me.lbl_Prompt.AutoSize = True
        Me.lbl_Prompt.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Prompt.ForeColor = System.Drawing.Color.Black
        Me.lbl_Prompt.Location = New System.Drawing.Point(12, 10)
        Me.lbl_Prompt.Name = "lbl_Prompt"
        Me.lbl_Prompt.Size = New System.Drawing.Size(60, 20)
        Me.lbl_Prompt.TabIndex = 18
        Me.lbl_Prompt.Text = "Prompt"
        '
        'chk_OpenDocsFolder
        '
        Me.chk_OpenDocsFolder.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chk_OpenDocsFolder.Appearance = System.Windows.Forms.Appearance.Button
        Me.chk_OpenDocsFolder.AutoCheck = False
        Me.chk_OpenDocsFolder.BackColor = System.Drawing.Color.OldLace
        Me.chk_OpenDocsFolder.FlatAppearance.BorderColor = System.Drawing.Color.DarkGray
        Me.chk_OpenDocsFolder.FlatAppearance.BorderSize = 3
        Me.chk_OpenDocsFolder.FlatAppearance.CheckedBackColor = System.Drawing.Color.Orange
        Me.chk_OpenDocsFolder.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chk_OpenDocsFolder.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chk_OpenDocsFolder.ForeColor = System.Drawing.Color.Black
        Me.chk_OpenDocsFolder.Location = New System.Drawing.Point(13, 102)
        Me.chk_OpenDocsFolder.Name = "chk_OpenDocsFolder"
        Me.chk_OpenDocsFolder.Size = New System.Drawing.Size(171, 30)
        Me.chk_OpenDocsFolder.TabIndex = 20
        Me.chk_OpenDocsFolder.Text = "OPEN DOCS FOLDER"
        Me.chk_OpenDocsFolder.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chk_OpenDocsFolder.UseVisualStyleBackColor = False
        '
        'chk_Select
        '
        Me.chk_Select.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chk_Select.Appearance = System.Windows.Forms.Appearance.Button
        Me.chk_Select.AutoCheck = False
        Me.chk_Select.BackColor = System.Drawing.Color.OldLace
        Me.chk_Select.FlatAppearance.BorderColor = System.Drawing.Color.DarkGray
        Me.chk_Select.FlatAppearance.BorderSize = 3
        Me.chk_Select.FlatAppearance.CheckedBackColor = System.Drawing.Color.Orange
        Me.chk_Select.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chk_Select.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chk_Select.ForeColor = System.Drawing.Color.Black
        Me.chk_Select.Location = New System.Drawing.Point(190, 102)
        Me.chk_Select.Name = "chk_Select"
        Me.chk_Select.Size = New System.Drawing.Size(90, 30)
        Me.chk_Select.TabIndex = 19
        Me.chk_Select.Text = "SELECT"
        Me.chk_Select.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chk_Select.UseVisualStyleBackColor = False
        '
        'Form_Input
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.AliceBlue
        Me.ClientSize = New System.Drawing.Size(291, 144)
        Me.Controls.Add(Me.chk_OpenDocsFolder)
        Me.Controls.Add(Me.chk_Select)
        Me.Controls.Add(Me.lbl_Prompt)
        Me.Controls.Add(Me.txt_Input)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(240, 100)
        Me.Name = "Form_Input"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Input from Automation"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txt_Input As System.Windows.Forms.TextBox
    Friend WithEvents lbl_Prompt As System.Windows.Forms.Label
    Friend WithEvents chk_OpenDocsFolder As System.Windows.Forms.CheckBox
    Friend WithEvents chk_Select As System.Windows.Forms.CheckBox
End Class
