<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class StationEditorControl
    Inherits System.Windows.Forms.UserControl

    'Descartar substituições de formulário para limpar a lista de componentes.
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

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        btGetValor = New System.Windows.Forms.Button()
        tbValor = New System.Windows.Forms.TextBox()
        SuspendLayout()
        ' 
        ' btGetValor
        ' 
        btGetValor.BackColor = System.Drawing.SystemColors.Control
        btGetValor.Dock = System.Windows.Forms.DockStyle.Right
        btGetValor.Image = My.Resources.Resources.getstation
        btGetValor.Location = New System.Drawing.Point(311, 0)
        btGetValor.Margin = New System.Windows.Forms.Padding(0)
        btGetValor.Name = "btGetValor"
        btGetValor.Size = New System.Drawing.Size(22, 35)
        btGetValor.TabIndex = 0
        btGetValor.UseVisualStyleBackColor = False
        ' 
        ' tbValor
        ' 
        tbValor.BorderStyle = System.Windows.Forms.BorderStyle.None
        tbValor.Dock = System.Windows.Forms.DockStyle.Fill
        tbValor.Location = New System.Drawing.Point(0, 0)
        tbValor.Margin = New System.Windows.Forms.Padding(0)
        tbValor.Name = "tbValor"
        tbValor.Size = New System.Drawing.Size(311, 15)
        tbValor.TabIndex = 1
        tbValor.Text = "aaa"
        ' 
        ' StationEditorControl
        ' 
        AutoScaleDimensions = New System.Drawing.SizeF(8F, 16F)
        AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Controls.Add(tbValor)
        Controls.Add(btGetValor)
        Margin = New System.Windows.Forms.Padding(0)
        Name = "StationEditorControl"
        Size = New System.Drawing.Size(333, 35)
        ResumeLayout(False)
        PerformLayout()
    End Sub
    Private WithEvents btGetValor As Button
    Private WithEvents tbValor As TextBox
End Class
