<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MyMessageBox
	Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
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
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MyMessageBox))
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Img = New System.Windows.Forms.PictureBox()
        Me.tsButtons = New System.Windows.Forms.ToolStrip()
        Me.btAjuda = New System.Windows.Forms.ToolStripButton()
        Me.bt_Cancel = New System.Windows.Forms.ToolStripButton()
        Me.bt_Nao = New System.Windows.Forms.ToolStripButton()
        Me.bt_Sim = New System.Windows.Forms.ToolStripButton()
        Me.bt_Abort = New System.Windows.Forms.ToolStripButton()
        Me.bt_Retry = New System.Windows.Forms.ToolStripButton()
        Me.bt_OK = New System.Windows.Forms.ToolStripButton()
        Me.bt_Ignore = New System.Windows.Forms.ToolStripButton()
        Me.cbDrives = New System.Windows.Forms.ToolStripComboBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.WebBrowser1 = New System.Windows.Forms.WebBrowser()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.btNaoMostrar = New System.Windows.Forms.CheckBox()
        Me.btFace = New cyretia.Utils5.ControlCompartilhar()
        Me.Panel2.SuspendLayout()
        Me.tsButtons.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Img)
        Me.Panel2.Controls.Add(Me.btFace)
        resources.ApplyResources(Me.Panel2, "Panel2")
        Me.Panel2.Name = "Panel2"
        '
        'Img
        '
        Me.Img.Cursor = System.Windows.Forms.Cursors.Hand
        resources.ApplyResources(Me.Img, "Img")
        Me.Img.Name = "Img"
        Me.Img.TabStop = False
        '
        'tsButtons
        '
        Me.tsButtons.CanOverflow = False
        resources.ApplyResources(Me.tsButtons, "tsButtons")
        Me.tsButtons.GripMargin = New System.Windows.Forms.Padding(10)
        Me.tsButtons.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tsButtons.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btAjuda, Me.bt_Cancel, Me.bt_Nao, Me.bt_Sim, Me.bt_Abort, Me.bt_Retry, Me.bt_OK, Me.bt_Ignore, Me.cbDrives})
        Me.tsButtons.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.tsButtons.Name = "tsButtons"
        Me.tsButtons.Stretch = True
        '
        'btAjuda
        '
        Me.btAjuda.BackColor = System.Drawing.SystemColors.ButtonShadow
        Me.btAjuda.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        resources.ApplyResources(Me.btAjuda, "btAjuda")
        Me.btAjuda.Margin = New System.Windows.Forms.Padding(1)
        Me.btAjuda.Name = "btAjuda"
        Me.btAjuda.Overflow = System.Windows.Forms.ToolStripItemOverflow.Never
        Me.btAjuda.Padding = New System.Windows.Forms.Padding(2)
        '
        'bt_Cancel
        '
        Me.bt_Cancel.BackColor = System.Drawing.SystemColors.ButtonShadow
        Me.bt_Cancel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        resources.ApplyResources(Me.bt_Cancel, "bt_Cancel")
        Me.bt_Cancel.Margin = New System.Windows.Forms.Padding(1)
        Me.bt_Cancel.Name = "bt_Cancel"
        Me.bt_Cancel.Overflow = System.Windows.Forms.ToolStripItemOverflow.Never
        Me.bt_Cancel.Padding = New System.Windows.Forms.Padding(2)
        '
        'bt_Nao
        '
        Me.bt_Nao.BackColor = System.Drawing.SystemColors.ButtonShadow
        Me.bt_Nao.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        resources.ApplyResources(Me.bt_Nao, "bt_Nao")
        Me.bt_Nao.Margin = New System.Windows.Forms.Padding(1)
        Me.bt_Nao.Name = "bt_Nao"
        Me.bt_Nao.Overflow = System.Windows.Forms.ToolStripItemOverflow.Never
        Me.bt_Nao.Padding = New System.Windows.Forms.Padding(2)
        '
        'bt_Sim
        '
        Me.bt_Sim.BackColor = System.Drawing.SystemColors.ButtonShadow
        Me.bt_Sim.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        resources.ApplyResources(Me.bt_Sim, "bt_Sim")
        Me.bt_Sim.Margin = New System.Windows.Forms.Padding(1)
        Me.bt_Sim.Name = "bt_Sim"
        Me.bt_Sim.Overflow = System.Windows.Forms.ToolStripItemOverflow.Never
        Me.bt_Sim.Padding = New System.Windows.Forms.Padding(2)
        '
        'bt_Abort
        '
        Me.bt_Abort.BackColor = System.Drawing.SystemColors.ButtonShadow
        Me.bt_Abort.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        resources.ApplyResources(Me.bt_Abort, "bt_Abort")
        Me.bt_Abort.Margin = New System.Windows.Forms.Padding(1)
        Me.bt_Abort.Name = "bt_Abort"
        Me.bt_Abort.Overflow = System.Windows.Forms.ToolStripItemOverflow.Never
        Me.bt_Abort.Padding = New System.Windows.Forms.Padding(2)
        '
        'bt_Retry
        '
        Me.bt_Retry.BackColor = System.Drawing.SystemColors.ButtonShadow
        Me.bt_Retry.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        resources.ApplyResources(Me.bt_Retry, "bt_Retry")
        Me.bt_Retry.Margin = New System.Windows.Forms.Padding(1)
        Me.bt_Retry.Name = "bt_Retry"
        Me.bt_Retry.Overflow = System.Windows.Forms.ToolStripItemOverflow.Never
        Me.bt_Retry.Padding = New System.Windows.Forms.Padding(2)
        '
        'bt_OK
        '
        Me.bt_OK.BackColor = System.Drawing.SystemColors.ButtonShadow
        Me.bt_OK.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        resources.ApplyResources(Me.bt_OK, "bt_OK")
        Me.bt_OK.Margin = New System.Windows.Forms.Padding(1)
        Me.bt_OK.Name = "bt_OK"
        Me.bt_OK.Overflow = System.Windows.Forms.ToolStripItemOverflow.Never
        Me.bt_OK.Padding = New System.Windows.Forms.Padding(2)
        '
        'bt_Ignore
        '
        Me.bt_Ignore.BackColor = System.Drawing.SystemColors.ButtonShadow
        Me.bt_Ignore.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        resources.ApplyResources(Me.bt_Ignore, "bt_Ignore")
        Me.bt_Ignore.Margin = New System.Windows.Forms.Padding(1)
        Me.bt_Ignore.Name = "bt_Ignore"
        Me.bt_Ignore.Overflow = System.Windows.Forms.ToolStripItemOverflow.Never
        Me.bt_Ignore.Padding = New System.Windows.Forms.Padding(2)
        '
        'cbDrives
        '
        Me.cbDrives.BackColor = System.Drawing.Color.Aquamarine
        Me.cbDrives.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cbDrives, "cbDrives")
        Me.cbDrives.Margin = New System.Windows.Forms.Padding(1, 0, 10, 0)
        Me.cbDrives.Name = "cbDrives"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.WebBrowser1)
        Me.Panel1.Controls.Add(Me.TextBox1)
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Name = "Panel1"
        '
        'WebBrowser1
        '
        resources.ApplyResources(Me.WebBrowser1, "WebBrowser1")
        Me.WebBrowser1.Name = "WebBrowser1"
        Me.WebBrowser1.ScriptErrorsSuppressed = True
        '
        'TextBox1
        '
        Me.TextBox1.BackColor = System.Drawing.Color.White
        Me.TextBox1.BorderStyle = System.Windows.Forms.BorderStyle.None
        resources.ApplyResources(Me.TextBox1, "TextBox1")
        Me.TextBox1.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ReadOnly = True
        Me.TextBox1.ShortcutsEnabled = False
        '
        'btNaoMostrar
        '
        resources.ApplyResources(Me.btNaoMostrar, "btNaoMostrar")
        Me.btNaoMostrar.Name = "btNaoMostrar"
        Me.btNaoMostrar.UseVisualStyleBackColor = True
        '
        'btFace
        '
        Me.btFace.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.btFace, "btFace")
        Me.btFace.Name = "btFace"
        Me.btFace.Url = ""
        '
        'MyMessageBox
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.btNaoMostrar)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.tsButtons)
        Me.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "MyMessageBox"
        Me.TopMost = True
        Me.Panel2.ResumeLayout(False)
        Me.tsButtons.ResumeLayout(False)
        Me.tsButtons.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents Panel2 As System.Windows.Forms.Panel
    Private WithEvents tsButtons As ToolStrip
    Private WithEvents btAjuda As System.Windows.Forms.ToolStripButton
	Private WithEvents bt_Cancel As System.Windows.Forms.ToolStripButton
	Private WithEvents bt_Nao As System.Windows.Forms.ToolStripButton
	Private WithEvents bt_Sim As System.Windows.Forms.ToolStripButton
	Private WithEvents bt_Abort As System.Windows.Forms.ToolStripButton
	Private WithEvents bt_Retry As System.Windows.Forms.ToolStripButton
	Friend WithEvents bt_OK As System.Windows.Forms.ToolStripButton
	Private WithEvents bt_Ignore As System.Windows.Forms.ToolStripButton

	Private WithEvents Panel1 As System.Windows.Forms.Panel
	Private WithEvents TextBox1 As System.Windows.Forms.TextBox
	Private WithEvents btNaoMostrar As System.Windows.Forms.CheckBox
	Public WithEvents Img As System.Windows.Forms.PictureBox
    Dim WithEvents btFace As ControlCompartilhar
    Friend WithEvents cbDrives As ToolStripComboBox
    Friend WithEvents WebBrowser1 As WebBrowser
End Class
