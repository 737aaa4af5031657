<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OkCancelHelp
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(OkCancelHelp))
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.btAjuda = New System.Windows.Forms.ToolStripButton()
        Me.btCancel = New System.Windows.Forms.ToolStripButton()
        Me.btOk = New System.Windows.Forms.ToolStripButton()
        Me.btFace = New cyretia.Utils5.ControlCompartilhar()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        resources.ApplyResources(Me.ToolStrip1, "ToolStrip1")
        Me.ToolStrip1.BackColor = System.Drawing.Color.Transparent
        Me.ToolStrip1.CanOverflow = False
        Me.ToolStrip1.GripMargin = New System.Windows.Forms.Padding(0)
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btAjuda, Me.btCancel, Me.btOk})
        Me.ToolStrip1.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.ToolStrip1.Name = "ToolStrip1"
        '
        'btAjuda
        '
        resources.ApplyResources(Me.btAjuda, "btAjuda")
        Me.btAjuda.BackColor = System.Drawing.SystemColors.ButtonShadow
        Me.btAjuda.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btAjuda.Margin = New System.Windows.Forms.Padding(1)
        Me.btAjuda.Name = "btAjuda"
        Me.btAjuda.Overflow = System.Windows.Forms.ToolStripItemOverflow.Never
        Me.btAjuda.Padding = New System.Windows.Forms.Padding(2)
        '
        'btCancel
        '
        resources.ApplyResources(Me.btCancel, "btCancel")
        Me.btCancel.BackColor = System.Drawing.SystemColors.ButtonShadow
        Me.btCancel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btCancel.Margin = New System.Windows.Forms.Padding(1)
        Me.btCancel.Name = "btCancel"
        Me.btCancel.Overflow = System.Windows.Forms.ToolStripItemOverflow.Never
        Me.btCancel.Padding = New System.Windows.Forms.Padding(2)
        '
        'btOk
        '
        resources.ApplyResources(Me.btOk, "btOk")
        Me.btOk.BackColor = System.Drawing.SystemColors.ButtonShadow
        Me.btOk.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btOk.Margin = New System.Windows.Forms.Padding(1)
        Me.btOk.Name = "btOk"
        Me.btOk.Overflow = System.Windows.Forms.ToolStripItemOverflow.Never
        Me.btOk.Padding = New System.Windows.Forms.Padding(2)
        '
        'btFace
        '
        resources.ApplyResources(Me.btFace, "btFace")
        Me.btFace.BackColor = System.Drawing.Color.Transparent
        Me.btFace.Name = "btFace"
        Me.btFace.Url = ""
        '
        'OkCancelHelp
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.btFace)
        Me.DoubleBuffered = True
        Me.Name = "OkCancelHelp"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Public WithEvents btOk As System.Windows.Forms.ToolStripButton
    Public WithEvents btAjuda As System.Windows.Forms.ToolStripButton
    Public WithEvents btCancel As System.Windows.Forms.ToolStripButton
    Private WithEvents btFace As ControlCompartilhar
End Class
