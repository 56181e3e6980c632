<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_codice_licenza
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Istruzioni_Label = New System.Windows.Forms.Label
        Me.Codice_TextBox = New System.Windows.Forms.TextBox
        Me.Button_OK = New System.Windows.Forms.Button
        Me.Button_Annulla = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Istruzioni_Label
        '
        Me.Istruzioni_Label.Location = New System.Drawing.Point(12, 12)
        Me.Istruzioni_Label.Name = "Istruzioni_Label"
        Me.Istruzioni_Label.Size = New System.Drawing.Size(420, 40)
        '
        'Codice_TextBox
        '
        Me.Codice_TextBox.Location = New System.Drawing.Point(12, 58)
        Me.Codice_TextBox.Name = "Codice_TextBox"
        Me.Codice_TextBox.Size = New System.Drawing.Size(420, 20)
        '
        'Button_OK
        '
        Me.Button_OK.Location = New System.Drawing.Point(228, 92)
        Me.Button_OK.Name = "Button_OK"
        Me.Button_OK.Size = New System.Drawing.Size(99, 32)
        Me.Button_OK.Text = "OK"
        '
        'Button_Annulla
        '
        Me.Button_Annulla.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button_Annulla.Location = New System.Drawing.Point(333, 92)
        Me.Button_Annulla.Name = "Button_Annulla"
        Me.Button_Annulla.Size = New System.Drawing.Size(99, 32)
        Me.Button_Annulla.Text = "Annulla"
        '
        'Form_codice_licenza
        '
        Me.AcceptButton = Me.Button_OK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Button_Annulla
        Me.ClientSize = New System.Drawing.Size(444, 136)
        Me.Controls.Add(Me.Istruzioni_Label)
        Me.Controls.Add(Me.Codice_TextBox)
        Me.Controls.Add(Me.Button_OK)
        Me.Controls.Add(Me.Button_Annulla)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form_codice_licenza"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Istruzioni_Label As System.Windows.Forms.Label
    Friend WithEvents Codice_TextBox As System.Windows.Forms.TextBox
    Friend WithEvents Button_OK As System.Windows.Forms.Button
    Friend WithEvents Button_Annulla As System.Windows.Forms.Button
End Class
