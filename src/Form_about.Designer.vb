<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_about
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
        Me.Logo_PictureBox = New System.Windows.Forms.PictureBox
        Me.Titolo_Label = New System.Windows.Forms.Label
        Me.Button_OK = New System.Windows.Forms.Button
        CType(Me.Logo_PictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Logo_PictureBox
        '
        Me.Logo_PictureBox.Image = Global.AlvaVik.My.Resources.Resources.about
        Me.Logo_PictureBox.Location = New System.Drawing.Point(12, 12)
        Me.Logo_PictureBox.Name = "Logo_PictureBox"
        Me.Logo_PictureBox.Size = New System.Drawing.Size(96, 96)
        Me.Logo_PictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        '
        'Titolo_Label
        '
        Me.Titolo_Label.Location = New System.Drawing.Point(120, 12)
        Me.Titolo_Label.Name = "Titolo_Label"
        Me.Titolo_Label.Size = New System.Drawing.Size(260, 96)
        '
        'Button_OK
        '
        Me.Button_OK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Button_OK.Location = New System.Drawing.Point(281, 120)
        Me.Button_OK.Name = "Button_OK"
        Me.Button_OK.Size = New System.Drawing.Size(99, 32)
        Me.Button_OK.Text = "OK"
        '
        'Form_about
        '
        Me.AcceptButton = Me.Button_OK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(392, 164)
        Me.Controls.Add(Me.Logo_PictureBox)
        Me.Controls.Add(Me.Titolo_Label)
        Me.Controls.Add(Me.Button_OK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form_about"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Informazioni"
        CType(Me.Logo_PictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Logo_PictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents Titolo_Label As System.Windows.Forms.Label
    Friend WithEvents Button_OK As System.Windows.Forms.Button
End Class
