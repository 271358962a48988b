<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRTF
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
        Me.Rtf1 = New System.Windows.Forms.RichTextBox()
        Me.SuspendLayout()
        '
        'Rtf1
        '
        Me.Rtf1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Rtf1.Name = "Rtf1"
        Me.Rtf1.TabIndex = 0
        Me.Rtf1.Text = ""
        '
        'frmRTF
        '
        Me.ClientSize = New System.Drawing.Size(400, 300)
        Me.Controls.Add(Me.Rtf1)
        Me.Name = "frmRTF"
        Me.Text = "frmRTF"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Rtf1 As System.Windows.Forms.RichTextBox
End Class
