<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.Timer20ms = New System.Windows.Forms.Timer(Me.components)
        Me.pBox1 = New System.Windows.Forms.PictureBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Txt_DebugInfo = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.cbKeywords = New System.Windows.Forms.ComboBox
        Me.cmb_AudioInDevices = New System.Windows.Forms.ComboBox
        Me.Chk_AudioInputs = New System.Windows.Forms.CheckBox
        Me.Chk_ControlsStart = New System.Windows.Forms.CheckBox
        Me.Chk_ControlsStop = New System.Windows.Forms.CheckBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.tkConfidence = New ValdeRix.MyTrackBar
        CType(Me.pBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Timer20ms
        '
        '
        'pBox1
        '
        Me.pBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.pBox1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pBox1.Location = New System.Drawing.Point(211, 19)
        Me.pBox1.Name = "pBox1"
        Me.pBox1.Size = New System.Drawing.Size(16, 379)
        Me.pBox1.TabIndex = 74
        Me.pBox1.TabStop = False
        '
        'Label1
        '
        Me.Label1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label1.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(238, 19)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(317, 381)
        Me.Label1.TabIndex = 73
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.GroupBox1.Controls.Add(Me.cmb_AudioInDevices)
        Me.GroupBox1.Controls.Add(Me.Chk_AudioInputs)
        Me.GroupBox1.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(188, 101)
        Me.GroupBox1.TabIndex = 72
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Audio input"
        '
        'Txt_DebugInfo
        '
        Me.Txt_DebugInfo.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Txt_DebugInfo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Txt_DebugInfo.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Txt_DebugInfo.ForeColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(60, Byte), Integer))
        Me.Txt_DebugInfo.Location = New System.Drawing.Point(46, 146)
        Me.Txt_DebugInfo.Multiline = True
        Me.Txt_DebugInfo.Name = "Txt_DebugInfo"
        Me.Txt_DebugInfo.ReadOnly = True
        Me.Txt_DebugInfo.Size = New System.Drawing.Size(131, 47)
        Me.Txt_DebugInfo.TabIndex = 103
        Me.Txt_DebugInfo.TabStop = False
        Me.Txt_DebugInfo.WordWrap = False
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(15, 155)
        Me.Label6.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(31, 30)
        Me.Label6.TabIndex = 101
        Me.Label6.Text = "Dict." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "info"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(40, 65)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(114, 14)
        Me.Label2.TabIndex = 102
        Me.Label2.Text = "WakeUp Keyword"
        '
        'cbKeywords
        '
        Me.cbKeywords.DropDownHeight = 600
        Me.cbKeywords.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbKeywords.FormattingEnabled = True
        Me.cbKeywords.IntegralHeight = False
        Me.cbKeywords.Items.AddRange(New Object() {"MY DEAR FRIEND", "MY DEAR CHAT", "MY DEAR ALEXA", "MY DEAR ALEX", "MY DEAR ROBOT", "MY DEAR FOX", "MY DEAR", "MY FRIEND", "MY ROBOT", "MY CHAT", "MY ALEXA", "MY ALEX", "MY FOX", "CIAO ROBOT", "FRIEND", "CHAT", "ALEXA", "ALEX", "ROBOT", "MAX", "FOX", "TGPT", "GPT"})
        Me.cbKeywords.Location = New System.Drawing.Point(13, 83)
        Me.cbKeywords.Margin = New System.Windows.Forms.Padding(2)
        Me.cbKeywords.Name = "cbKeywords"
        Me.cbKeywords.Size = New System.Drawing.Size(165, 22)
        Me.cbKeywords.TabIndex = 100
        Me.cbKeywords.TabStop = False
        '
        'cmb_AudioInDevices
        '
        Me.cmb_AudioInDevices.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmb_AudioInDevices.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_AudioInDevices.FormattingEnabled = True
        Me.cmb_AudioInDevices.Location = New System.Drawing.Point(11, 64)
        Me.cmb_AudioInDevices.Name = "cmb_AudioInDevices"
        Me.cmb_AudioInDevices.Size = New System.Drawing.Size(166, 22)
        Me.cmb_AudioInDevices.TabIndex = 72
        '
        'Chk_AudioInputs
        '
        Me.Chk_AudioInputs.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Chk_AudioInputs.Appearance = System.Windows.Forms.Appearance.Button
        Me.Chk_AudioInputs.AutoCheck = False
        Me.Chk_AudioInputs.BackColor = System.Drawing.Color.Moccasin
        Me.Chk_AudioInputs.FlatAppearance.BorderColor = System.Drawing.Color.DimGray
        Me.Chk_AudioInputs.FlatAppearance.CheckedBackColor = System.Drawing.Color.Orange
        Me.Chk_AudioInputs.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Chk_AudioInputs.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Chk_AudioInputs.ForeColor = System.Drawing.Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(40, Byte), Integer))
        Me.Chk_AudioInputs.Location = New System.Drawing.Point(11, 23)
        Me.Chk_AudioInputs.Name = "Chk_AudioInputs"
        Me.Chk_AudioInputs.Size = New System.Drawing.Size(166, 29)
        Me.Chk_AudioInputs.TabIndex = 71
        Me.Chk_AudioInputs.Text = "Audio inputs"
        Me.Chk_AudioInputs.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Chk_AudioInputs.UseVisualStyleBackColor = False
        '
        'Chk_ControlsStart
        '
        Me.Chk_ControlsStart.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Chk_ControlsStart.Appearance = System.Windows.Forms.Appearance.Button
        Me.Chk_ControlsStart.AutoCheck = False
        Me.Chk_ControlsStart.BackColor = System.Drawing.Color.Moccasin
        Me.Chk_ControlsStart.FlatAppearance.BorderColor = System.Drawing.Color.DimGray
        Me.Chk_ControlsStart.FlatAppearance.CheckedBackColor = System.Drawing.Color.Orange
        Me.Chk_ControlsStart.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Chk_ControlsStart.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Chk_ControlsStart.ForeColor = System.Drawing.Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(40, Byte), Integer))
        Me.Chk_ControlsStart.Location = New System.Drawing.Point(16, 21)
        Me.Chk_ControlsStart.Name = "Chk_ControlsStart"
        Me.Chk_ControlsStart.Size = New System.Drawing.Size(77, 30)
        Me.Chk_ControlsStart.TabIndex = 70
        Me.Chk_ControlsStart.Text = "START"
        Me.Chk_ControlsStart.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Chk_ControlsStart.UseVisualStyleBackColor = False
        '
        'Chk_ControlsStop
        '
        Me.Chk_ControlsStop.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Chk_ControlsStop.Appearance = System.Windows.Forms.Appearance.Button
        Me.Chk_ControlsStop.BackColor = System.Drawing.Color.FromArgb(CType(CType(210, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(190, Byte), Integer))
        Me.Chk_ControlsStop.FlatAppearance.BorderColor = System.Drawing.Color.DimGray
        Me.Chk_ControlsStop.FlatAppearance.CheckedBackColor = System.Drawing.Color.Orange
        Me.Chk_ControlsStop.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Chk_ControlsStop.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Chk_ControlsStop.ForeColor = System.Drawing.Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(40, Byte), Integer))
        Me.Chk_ControlsStop.Location = New System.Drawing.Point(101, 21)
        Me.Chk_ControlsStop.Name = "Chk_ControlsStop"
        Me.Chk_ControlsStop.Size = New System.Drawing.Size(77, 30)
        Me.Chk_ControlsStop.TabIndex = 68
        Me.Chk_ControlsStop.Text = "STOP"
        Me.Chk_ControlsStop.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Chk_ControlsStop.UseVisualStyleBackColor = False
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.GroupBox2.Controls.Add(Me.tkConfidence)
        Me.GroupBox2.Controls.Add(Me.Chk_ControlsStop)
        Me.GroupBox2.Controls.Add(Me.Chk_ControlsStart)
        Me.GroupBox2.Controls.Add(Me.Txt_DebugInfo)
        Me.GroupBox2.Controls.Add(Me.cbKeywords)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.GroupBox2.Location = New System.Drawing.Point(12, 125)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(188, 207)
        Me.GroupBox2.TabIndex = 75
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Dictation"
        '
        'tkConfidence
        '
        Me.tkConfidence.BackColor = System.Drawing.Color.Transparent
        Me.tkConfidence.BorderRoundRectSize = New System.Drawing.Size(8, 8)
        Me.tkConfidence.ColorRectangleBorder = System.Drawing.Color.LightGray
        Me.tkConfidence.DefaultValue = 90
        Me.tkConfidence.Font = New System.Drawing.Font("Lucida Bright", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tkConfidence.ForeColor = System.Drawing.Color.FromArgb(CType(CType(180, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.tkConfidence.LargeChange = CType(5UI, UInteger)
        Me.tkConfidence.Location = New System.Drawing.Point(12, 112)
        Me.tkConfidence.Logaritmicity = 1.0!
        Me.tkConfidence.Maximum = 95
        Me.tkConfidence.Minimum = 50
        Me.tkConfidence.Name = "tkConfidence"
        Me.tkConfidence.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.tkConfidence.ShowTextAlways = True
        Me.tkConfidence.Size = New System.Drawing.Size(165, 25)
        Me.tkConfidence.SmallChange = CType(1UI, UInteger)
        Me.tkConfidence.TabIndex = 104
        Me.tkConfidence.TabStop = False
        Me.tkConfidence.Text = "Confidence"
        Me.tkConfidence.TextColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.tkConfidence.ThumbRoundRectSize = New System.Drawing.Size(12, 12)
        Me.tkConfidence.TickStyle = System.Windows.Forms.TickStyle.TopLeft
        Me.tkConfidence.Value = 90
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(567, 411)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.pBox1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(388, 253)
        Me.Name = "Form1"
        Me.Text = "Form1"
        CType(Me.pBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Timer20ms As System.Windows.Forms.Timer
    Friend WithEvents pBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cmb_AudioInDevices As System.Windows.Forms.ComboBox
    Friend WithEvents Chk_AudioInputs As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_ControlsStart As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_ControlsStop As System.Windows.Forms.CheckBox
    Friend WithEvents Txt_DebugInfo As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cbKeywords As System.Windows.Forms.ComboBox
    Friend WithEvents tkConfidence As MyTrackBar
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox

End Class
