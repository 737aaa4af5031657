<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Preview4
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
        Me.WebBrowser1 = New System.Windows.Forms.WebBrowser()
        Me.btZoom = New System.Windows.Forms.Button()
        Me.btFonteCresce = New System.Windows.Forms.Button()
        Me.btFonteDiminui = New System.Windows.Forms.Button()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.SuspendLayout()
        '
        'WebBrowser1
        '
        Me.WebBrowser1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WebBrowser1.Location = New System.Drawing.Point(0, 0)
        Me.WebBrowser1.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowser1.Name = "WebBrowser1"
        Me.WebBrowser1.ScrollBarsEnabled = False
        Me.WebBrowser1.Size = New System.Drawing.Size(733, 410)
        Me.WebBrowser1.TabIndex = 0
        '
        'btZoom
        '
        Me.btZoom.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btZoom.FlatAppearance.BorderSize = 0
        Me.btZoom.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btZoom.Image = My.Resources.Resources.zoomext
        Me.btZoom.Location = New System.Drawing.Point(671, 0)
        Me.btZoom.Margin = New System.Windows.Forms.Padding(0)
        Me.btZoom.Name = "btZoom"
        Me.btZoom.Size = New System.Drawing.Size(30, 25)
        Me.btZoom.TabIndex = 1
        Me.btZoom.UseVisualStyleBackColor = True
        '
        'btFonteCresce
        '
        Me.btFonteCresce.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btFonteCresce.FlatAppearance.BorderSize = 0
        Me.btFonteCresce.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btFonteCresce.Image = My.Resources.Resources.fontecresce
        Me.btFonteCresce.Location = New System.Drawing.Point(611, 0)
        Me.btFonteCresce.Margin = New System.Windows.Forms.Padding(0)
        Me.btFonteCresce.Name = "btFonteCresce"
        Me.btFonteCresce.Size = New System.Drawing.Size(30, 25)
        Me.btFonteCresce.TabIndex = 2
        Me.btFonteCresce.UseVisualStyleBackColor = True
        '
        'btFonteDiminui
        '
        Me.btFonteDiminui.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btFonteDiminui.FlatAppearance.BorderSize = 0
        Me.btFonteDiminui.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btFonteDiminui.Image = My.Resources.Resources.fontedim
        Me.btFonteDiminui.Location = New System.Drawing.Point(641, 0)
        Me.btFonteDiminui.Margin = New System.Windows.Forms.Padding(0)
        Me.btFonteDiminui.Name = "btFonteDiminui"
        Me.btFonteDiminui.Size = New System.Drawing.Size(30, 25)
        Me.btFonteDiminui.TabIndex = 3
        Me.btFonteDiminui.UseVisualStyleBackColor = True
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ProgressBar1.Location = New System.Drawing.Point(0, 410)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(733, 23)
        Me.ProgressBar1.TabIndex = 4
        Me.ProgressBar1.Visible = False
        '
        'Preview4
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Controls.Add(Me.btFonteCresce)
        Me.Controls.Add(Me.btZoom)
        Me.Controls.Add(Me.btFonteDiminui)
        Me.Controls.Add(Me.WebBrowser1)
        Me.Controls.Add(Me.ProgressBar1)
        Me.DoubleBuffered = True
        Me.Name = "Preview4"
        Me.Size = New System.Drawing.Size(733, 433)
        Me.ResumeLayout(False)

    End Sub

    Private WithEvents WebBrowser1 As System.Windows.Forms.WebBrowser
    Private WithEvents btZoom As Button
    Private WithEvents btFonteCresce As Button
    Private WithEvents btFonteDiminui As Button
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
End Class
