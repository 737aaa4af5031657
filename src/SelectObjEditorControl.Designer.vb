<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SelectObjEditorControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.Listbox1 = New System.Windows.Forms.ListBox()
        Me.btGetValor = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Listbox1
        '
        Me.Listbox1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Listbox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Listbox1.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.Listbox1.FormattingEnabled = True
        Me.Listbox1.ItemHeight = 22
        Me.Listbox1.Location = New System.Drawing.Point(0, 0)
        Me.Listbox1.Margin = New System.Windows.Forms.Padding(0)
        Me.Listbox1.Name = "Listbox1"
        Me.Listbox1.ScrollAlwaysVisible = True
        Me.Listbox1.Size = New System.Drawing.Size(264, 201)
        Me.Listbox1.Sorted = True
        Me.Listbox1.TabIndex = 3
        '
        'btGetValor
        '
        Me.btGetValor.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btGetValor.BackColor = System.Drawing.Color.LightGray
        Me.btGetValor.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btGetValor.Image = My.Resources.Resources.editcell
        Me.btGetValor.Location = New System.Drawing.Point(221, 0)
        Me.btGetValor.Margin = New System.Windows.Forms.Padding(0)
        Me.btGetValor.Name = "btGetValor"
        Me.btGetValor.Size = New System.Drawing.Size(23, 23)
        Me.btGetValor.TabIndex = 1
        Me.btGetValor.UseVisualStyleBackColor = False
        '
        'SelectObjEditorControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.btGetValor)
        Me.Controls.Add(Me.Listbox1)
        Me.Margin = New System.Windows.Forms.Padding(0)
        Me.Name = "SelectObjEditorControl"
        Me.Size = New System.Drawing.Size(264, 201)
        Me.ResumeLayout(False)

    End Sub

    Private WithEvents btGetValor As Button
    Private WithEvents Listbox1 As ListBox
End Class
