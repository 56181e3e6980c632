<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_parametri_calcolo_banca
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

    ' NOTE: The following procedure is required by the Windows Form Designer
    ' It can be modified using the Windows Form Designer.  
    ' Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_parametri_calcolo_banca))
        Me.Button_OK = New System.Windows.Forms.Button
        Me.SaveFileDialog = New System.Windows.Forms.SaveFileDialog
        Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog
        Me.Label15 = New System.Windows.Forms.Label
        Me.soglia_creditori_DateTimePicker = New System.Windows.Forms.DateTimePicker
        Me.Label31 = New System.Windows.Forms.Label
        Me.Label32 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.banca_capital_var_creditori_CheckBox = New System.Windows.Forms.CheckBox
        Me.disponibilità_scalare_Panel = New System.Windows.Forms.Panel
        Me.giorno_dopo_RadioButton = New System.Windows.Forms.RadioButton
        Me.stesso_giorno_RadioButton = New System.Windows.Forms.RadioButton
        Me.Convenzione_disponibilità_Label = New System.Windows.Forms.Label
        Me.disponibilità_scalare_Panel.SuspendLayout()
        Me.SuspendLayout()
        '
        'Button_OK
        '
        Me.Button_OK.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.Button_OK.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button_OK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button_OK.Location = New System.Drawing.Point(231, 193)
        Me.Button_OK.Name = "Button_OK"
        Me.Button_OK.Size = New System.Drawing.Size(99, 32)
        Me.Button_OK.TabIndex = 21
        Me.Button_OK.Text = "OK"
        Me.Button_OK.UseVisualStyleBackColor = False
        '
        'SaveFileDialog
        '
        '
        'OpenFileDialog
        '
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.BackColor = System.Drawing.Color.Transparent
        Me.Label15.ForeColor = System.Drawing.Color.White
        Me.Label15.Location = New System.Drawing.Point(59, 76)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(127, 13)
        Me.Label15.TabIndex = 66
        Me.Label15.Text = "Soglia periodicità creditori"
        '
        'soglia_creditori_DateTimePicker
        '
        Me.soglia_creditori_DateTimePicker.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.soglia_creditori_DateTimePicker.Location = New System.Drawing.Point(62, 92)
        Me.soglia_creditori_DateTimePicker.Name = "soglia_creditori_DateTimePicker"
        Me.soglia_creditori_DateTimePicker.Size = New System.Drawing.Size(150, 20)
        Me.soglia_creditori_DateTimePicker.TabIndex = 65
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.BackColor = System.Drawing.Color.Transparent
        Me.Label31.ForeColor = System.Drawing.Color.White
        Me.Label31.Location = New System.Drawing.Point(219, 19)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(54, 13)
        Me.Label31.TabIndex = 75
        Me.Label31.Text = "trimestrale"
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.BackColor = System.Drawing.Color.Transparent
        Me.Label32.ForeColor = System.Drawing.Color.White
        Me.Label32.Location = New System.Drawing.Point(12, 19)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(205, 13)
        Me.Label32.TabIndex = 74
        Me.Label32.Text = "Periodicità interessi debitori (permanente): "
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(219, 54)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(45, 13)
        Me.Label1.TabIndex = 77
        Me.Label1.Text = "annuale"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(12, 54)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(200, 13)
        Me.Label2.TabIndex = 76
        Me.Label2.Text = "Periodicità interessi creditori precedente: "
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Location = New System.Drawing.Point(219, 146)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(54, 13)
        Me.Label3.TabIndex = 79
        Me.Label3.Text = "trimestrale"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.ForeColor = System.Drawing.Color.White
        Me.Label4.Location = New System.Drawing.Point(12, 146)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(199, 13)
        Me.Label4.TabIndex = 78
        Me.Label4.Text = "Periodicità interessi creditori successiva: "
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.ForeColor = System.Drawing.Color.White
        Me.Label5.Location = New System.Drawing.Point(491, 19)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(54, 13)
        Me.Label5.TabIndex = 81
        Me.Label5.Text = "trimestrale"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.ForeColor = System.Drawing.Color.White
        Me.Label6.Location = New System.Drawing.Point(336, 19)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(153, 13)
        Me.Label6.TabIndex = 80
        Me.Label6.Text = "Periodicità CMS (permanente): "
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.ForeColor = System.Drawing.Color.White
        Me.Label7.Location = New System.Drawing.Point(489, 54)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(54, 13)
        Me.Label7.TabIndex = 83
        Me.Label7.Text = "trimestrale"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        Me.Label8.ForeColor = System.Drawing.Color.White
        Me.Label8.Location = New System.Drawing.Point(336, 54)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(158, 13)
        Me.Label8.TabIndex = 82
        Me.Label8.Text = "Periodicità spese (permanente): "
        '
        'banca_capital_var_creditori_CheckBox
        '
        Me.banca_capital_var_creditori_CheckBox.BackColor = System.Drawing.Color.Transparent
        Me.banca_capital_var_creditori_CheckBox.ForeColor = System.Drawing.Color.White
        Me.banca_capital_var_creditori_CheckBox.Location = New System.Drawing.Point(62, 118)
        Me.banca_capital_var_creditori_CheckBox.Name = "banca_capital_var_creditori_CheckBox"
        Me.banca_capital_var_creditori_CheckBox.Size = New System.Drawing.Size(177, 24)
        Me.banca_capital_var_creditori_CheckBox.TabIndex = 84
        Me.banca_capital_var_creditori_CheckBox.Text = "Capitalizza subito alla variazione"
        Me.banca_capital_var_creditori_CheckBox.UseVisualStyleBackColor = False
        '
        'disponibilità_scalare_Panel
        '
        Me.disponibilità_scalare_Panel.BackColor = System.Drawing.SystemColors.Control
        Me.disponibilità_scalare_Panel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.disponibilità_scalare_Panel.Controls.Add(Me.giorno_dopo_RadioButton)
        Me.disponibilità_scalare_Panel.Controls.Add(Me.stesso_giorno_RadioButton)
        Me.disponibilità_scalare_Panel.Location = New System.Drawing.Point(339, 103)
        Me.disponibilità_scalare_Panel.Name = "disponibilità_scalare_Panel"
        Me.disponibilità_scalare_Panel.Size = New System.Drawing.Size(194, 54)
        Me.disponibilità_scalare_Panel.TabIndex = 86
        '
        'giorno_dopo_RadioButton
        '
        Me.giorno_dopo_RadioButton.AutoSize = True
        Me.giorno_dopo_RadioButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.giorno_dopo_RadioButton.Location = New System.Drawing.Point(7, 26)
        Me.giorno_dopo_RadioButton.Name = "giorno_dopo_RadioButton"
        Me.giorno_dopo_RadioButton.Size = New System.Drawing.Size(158, 17)
        Me.giorno_dopo_RadioButton.TabIndex = 1
        Me.giorno_dopo_RadioButton.TabStop = True
        Me.giorno_dopo_RadioButton.Text = "Saldo del giorno precedente"
        Me.giorno_dopo_RadioButton.UseVisualStyleBackColor = True
        '
        'stesso_giorno_RadioButton
        '
        Me.stesso_giorno_RadioButton.AutoSize = True
        Me.stesso_giorno_RadioButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.stesso_giorno_RadioButton.Location = New System.Drawing.Point(7, 4)
        Me.stesso_giorno_RadioButton.Name = "stesso_giorno_RadioButton"
        Me.stesso_giorno_RadioButton.Size = New System.Drawing.Size(142, 17)
        Me.stesso_giorno_RadioButton.TabIndex = 0
        Me.stesso_giorno_RadioButton.TabStop = True
        Me.stesso_giorno_RadioButton.Text = "Saldo dello stesso giorno"
        Me.stesso_giorno_RadioButton.UseVisualStyleBackColor = True
        '
        'Convenzione_disponibilità_Label
        '
        Me.Convenzione_disponibilità_Label.AutoSize = True
        Me.Convenzione_disponibilità_Label.BackColor = System.Drawing.Color.Transparent
        Me.Convenzione_disponibilità_Label.ForeColor = System.Drawing.Color.White
        Me.Convenzione_disponibilità_Label.Location = New System.Drawing.Point(336, 87)
        Me.Convenzione_disponibilità_Label.Name = "Convenzione_disponibilità_Label"
        Me.Convenzione_disponibilità_Label.Size = New System.Drawing.Size(147, 13)
        Me.Convenzione_disponibilità_Label.TabIndex = 85
        Me.Convenzione_disponibilità_Label.Text = "Applicazione decorrenza tassi"
        '
        'Form_parametri_calcolo_banca
        '
        Me.AcceptButton = Me.Button_OK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.BackgroundImage = My.Resources.Resources.banner
        Me.ClientSize = New System.Drawing.Size(560, 248)
        Me.Controls.Add(Me.disponibilità_scalare_Panel)
        Me.Controls.Add(Me.Convenzione_disponibilità_Label)
        Me.Controls.Add(Me.banca_capital_var_creditori_CheckBox)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label31)
        Me.Controls.Add(Me.Label32)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.soglia_creditori_DateTimePicker)
        Me.Controls.Add(Me.Button_OK)
        Me.ForeColor = System.Drawing.Color.White
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form_parametri_calcolo_banca"
        Me.Text = "Parametri di calcolo bancario"
        Me.disponibilità_scalare_Panel.ResumeLayout(False)
        Me.disponibilità_scalare_Panel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Button_OK As System.Windows.Forms.Button
    Friend WithEvents SaveFileDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents OpenFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents soglia_creditori_DateTimePicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents banca_capital_var_creditori_CheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents disponibilità_scalare_Panel As System.Windows.Forms.Panel
    Friend WithEvents giorno_dopo_RadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents stesso_giorno_RadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents Convenzione_disponibilità_Label As System.Windows.Forms.Label
End Class
