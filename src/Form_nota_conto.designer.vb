<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_nota_conto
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
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_nota_conto))
        Me.Button_OK = New System.Windows.Forms.Button
        Me.Nota_TextBox = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'Button_OK
        '
        Me.Button_OK.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.Button_OK.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button_OK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button_OK.Location = New System.Drawing.Point(231, 203)
        Me.Button_OK.Name = "Button_OK"
        Me.Button_OK.Size = New System.Drawing.Size(99, 32)
        Me.Button_OK.TabIndex = 21
        Me.Button_OK.Text = "OK"
        Me.Button_OK.UseVisualStyleBackColor = False
        '
        'Nota_TextBox
        '
        Me.Nota_TextBox.AcceptsReturn = True
        Me.Nota_TextBox.AllowDrop = True
        Me.Nota_TextBox.BackColor = System.Drawing.Color.White
        Me.Nota_TextBox.ForeColor = System.Drawing.Color.Black
        Me.Nota_TextBox.Location = New System.Drawing.Point(12, 12)
        Me.Nota_TextBox.Multiline = True
        Me.Nota_TextBox.Name = "Nota_TextBox"
        Me.Nota_TextBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.Nota_TextBox.Size = New System.Drawing.Size(536, 180)
        Me.Nota_TextBox.TabIndex = 92
        '
        'Form_nota_conto
        '
        Me.AcceptButton = Me.Button_OK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.BackgroundImage = Global.AlvaVik.My.Resources.Resources.banner
        Me.ClientSize = New System.Drawing.Size(560, 248)
        Me.Controls.Add(Me.Nota_TextBox)
        Me.Controls.Add(Me.Button_OK)
        Me.ForeColor = System.Drawing.Color.White
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form_nota_conto"
        Me.Text = "Annotazioni del conto"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Button_OK As System.Windows.Forms.Button
    Friend WithEvents Nota_TextBox As System.Windows.Forms.TextBox
End Class
