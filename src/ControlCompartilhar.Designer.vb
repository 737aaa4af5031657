<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ControlCompartilhar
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
        Me.components = New System.ComponentModel.Container()
        Me.btFace = New System.Windows.Forms.Button()
        Me.btTwitter = New System.Windows.Forms.Button()
        Me.btLinkedin = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.btGalrivio = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'btFace
        '
        Me.btFace.BackgroundImage = My.Resources.Resources.facebook
        Me.btFace.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btFace.Dock = System.Windows.Forms.DockStyle.Left
        Me.btFace.FlatAppearance.BorderColor = System.Drawing.SystemColors.Control
        Me.btFace.FlatAppearance.BorderSize = 0
        Me.btFace.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btFace.Location = New System.Drawing.Point(22, 0)
        Me.btFace.Margin = New System.Windows.Forms.Padding(2)
        Me.btFace.Name = "btFace"
        Me.btFace.Padding = New System.Windows.Forms.Padding(2)
        Me.btFace.Size = New System.Drawing.Size(22, 24)
        Me.btFace.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.btFace, "Facebook")
        Me.btFace.UseVisualStyleBackColor = True
        '
        'btTwitter
        '
        Me.btTwitter.BackgroundImage = My.Resources.Resources.twitter
        Me.btTwitter.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btTwitter.Dock = System.Windows.Forms.DockStyle.Left
        Me.btTwitter.FlatAppearance.BorderColor = System.Drawing.SystemColors.Control
        Me.btTwitter.FlatAppearance.BorderSize = 0
        Me.btTwitter.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btTwitter.Location = New System.Drawing.Point(44, 0)
        Me.btTwitter.Margin = New System.Windows.Forms.Padding(2)
        Me.btTwitter.Name = "btTwitter"
        Me.btTwitter.Padding = New System.Windows.Forms.Padding(2)
        Me.btTwitter.Size = New System.Drawing.Size(22, 24)
        Me.btTwitter.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.btTwitter, "Twitter")
        Me.btTwitter.UseVisualStyleBackColor = True
        '
        'btLinkedin
        '
        Me.btLinkedin.BackgroundImage = My.Resources.Resources.linkedin
        Me.btLinkedin.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btLinkedin.Dock = System.Windows.Forms.DockStyle.Left
        Me.btLinkedin.FlatAppearance.BorderColor = System.Drawing.SystemColors.Control
        Me.btLinkedin.FlatAppearance.BorderSize = 0
        Me.btLinkedin.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btLinkedin.Location = New System.Drawing.Point(66, 0)
        Me.btLinkedin.Margin = New System.Windows.Forms.Padding(2)
        Me.btLinkedin.Name = "btLinkedin"
        Me.btLinkedin.Padding = New System.Windows.Forms.Padding(2)
        Me.btLinkedin.Size = New System.Drawing.Size(22, 24)
        Me.btLinkedin.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.btLinkedin, "Linkedin")
        Me.btLinkedin.UseVisualStyleBackColor = True
        '
        'btGalrivio
        '
        Me.btGalrivio.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btGalrivio.Dock = System.Windows.Forms.DockStyle.Left
        Me.btGalrivio.FlatAppearance.BorderColor = System.Drawing.SystemColors.Control
        Me.btGalrivio.FlatAppearance.BorderSize = 0
        Me.btGalrivio.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btGalrivio.Location = New System.Drawing.Point(0, 0)
        Me.btGalrivio.Margin = New System.Windows.Forms.Padding(2)
        Me.btGalrivio.Name = "btGalrivio"
        Me.btGalrivio.Padding = New System.Windows.Forms.Padding(2)
        Me.btGalrivio.Size = New System.Drawing.Size(22, 24)
        Me.btGalrivio.TabIndex = 4
        Me.ToolTip1.SetToolTip(Me.btGalrivio, "cyretia.com")
        Me.btGalrivio.UseVisualStyleBackColor = True
        '
        'ControlCompartilhar
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.btLinkedin)
        Me.Controls.Add(Me.btTwitter)
        Me.Controls.Add(Me.btFace)
        Me.Controls.Add(Me.btGalrivio)
        Me.Margin = New System.Windows.Forms.Padding(0)
        Me.MinimumSize = New System.Drawing.Size(90, 24)
        Me.Name = "ControlCompartilhar"
        Me.Size = New System.Drawing.Size(90, 24)
        Me.ResumeLayout(False)

    End Sub

    Private WithEvents ToolTip1 As ToolTip
    Private WithEvents btFace As Button
    Private WithEvents btTwitter As Button
    Private WithEvents btLinkedin As Button
    Private WithEvents btGalrivio As Button
End Class
