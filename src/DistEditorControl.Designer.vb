<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class DistEditorControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.tbValor = New System.Windows.Forms.TextBox()
        Me.btGetValor = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'tbValor
        '
        Me.tbValor.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tbValor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbValor.Location = New System.Drawing.Point(0, 0)
        Me.tbValor.Multiline = True
        Me.tbValor.Name = "tbValor"
        Me.tbValor.Size = New System.Drawing.Size(311, 22)
        Me.tbValor.TabIndex = 3
        '
        'btGetValor
        '
        Me.btGetValor.Dock = System.Windows.Forms.DockStyle.Right
        Me.btGetValor.Image = My.Resources.editcell
        Me.btGetValor.Location = New System.Drawing.Point(311, 0)
        Me.btGetValor.Margin = New System.Windows.Forms.Padding(0)
        Me.btGetValor.Name = "btGetValor"
        Me.btGetValor.Size = New System.Drawing.Size(22, 22)
        Me.btGetValor.TabIndex = 2
        Me.btGetValor.UseVisualStyleBackColor = True
        '
        'DistEditorControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.tbValor)
        Me.Controls.Add(Me.btGetValor)
        Me.Name = "DistEditorControl"
        Me.Size = New System.Drawing.Size(333, 22)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents tbValor As TextBox
    Private WithEvents btGetValor As Button
End Class
