<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormReg2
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormReg2))
        Me.OkCancelHelp1 = New OkCancelHelp()
        Me.webView = New Microsoft.Web.WebView2.WinForms.WebView2()
        CType(Me.webView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'OkCancelHelp1
        '
        resources.ApplyResources(Me.OkCancelHelp1, "OkCancelHelp1")
        Me.OkCancelHelp1.BackColor = System.Drawing.Color.Transparent
        Me.OkCancelHelp1.HELPFILE = Nothing
        Me.OkCancelHelp1.Name = "OkCancelHelp1"
        Me.OkCancelHelp1.Progid = Nothing
        Me.OkCancelHelp1.Topico = Nothing
        '
        'webView
        '
        Me.webView.AllowExternalDrop = True
        Me.webView.CreationProperties = Nothing
        Me.webView.DefaultBackgroundColor = System.Drawing.Color.White
        resources.ApplyResources(Me.webView, "webView")
        Me.webView.Name = "webView"
        Me.webView.ZoomFactor = 1.0R
        '
        'FormReg2
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.webView)
        Me.Controls.Add(Me.OkCancelHelp1)
        Me.DoubleBuffered = True
        Me.Icon = My.Resources.Resources.cyretia
        Me.KeyPreview = True
        Me.TopMost = True
        Me.Name = "FormReg2"
        CType(Me.webView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Private WithEvents OkCancelHelp1 As OkCancelHelp
    Private WithEvents webView As Microsoft.Web.WebView2.WinForms.WebView2
End Class
