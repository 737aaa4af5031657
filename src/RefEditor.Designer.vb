<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RefEditor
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RefEditor))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.gbMerid = New System.Windows.Forms.GroupBox()
        Me.nuMeridiano = New System.Windows.Forms.NumericUpDown()
        Me.gbFuso = New System.Windows.Forms.GroupBox()
        Me.nuFuso = New System.Windows.Forms.NumericUpDown()
        Me.gbHemisf = New System.Windows.Forms.GroupBox()
        Me.cbHmsf = New System.Windows.Forms.ComboBox()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.gbTransf = New System.Windows.Forms.GroupBox()
        Me.pgTransforma = New System.Windows.Forms.PropertyGrid()
        Me.cbTransforma = New System.Windows.Forms.CheckBox()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.txt_coords = New System.Windows.Forms.ToolStripStatusLabel()
        Me.GMC = New cyretia.Utils5.MapControl()
        Me.dt = New cyretia.Utils5.DataGridView2()
        Me.Botoes1 = New cyretia.Utils5.OkCancelHelp()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.gbMerid.SuspendLayout()
        Me.gbFuso.SuspendLayout()
        Me.gbHemisf.SuspendLayout()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.gbTransf.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        resources.ApplyResources(Me.SplitContainer1, "SplitContainer1")
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.PictureBox1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.GMC)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Panel2)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer2)
        '
        'PictureBox1
        '
        resources.ApplyResources(Me.PictureBox1, "PictureBox1")
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.TabStop = False
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.gbMerid)
        Me.Panel2.Controls.Add(Me.gbFuso)
        Me.Panel2.Controls.Add(Me.gbHemisf)
        resources.ApplyResources(Me.Panel2, "Panel2")
        Me.Panel2.Name = "Panel2"
        '
        'gbMerid
        '
        Me.gbMerid.Controls.Add(Me.nuMeridiano)
        resources.ApplyResources(Me.gbMerid, "gbMerid")
        Me.gbMerid.Name = "gbMerid"
        Me.gbMerid.TabStop = False
        '
        'nuMeridiano
        '
        resources.ApplyResources(Me.nuMeridiano, "nuMeridiano")
        Me.nuMeridiano.Increment = New Decimal(New Integer() {6, 0, 0, 0})
        Me.nuMeridiano.Maximum = New Decimal(New Integer() {177, 0, 0, 0})
        Me.nuMeridiano.Minimum = New Decimal(New Integer() {177, 0, 0, -2147483648})
        Me.nuMeridiano.Name = "nuMeridiano"
        '
        'gbFuso
        '
        Me.gbFuso.Controls.Add(Me.nuFuso)
        resources.ApplyResources(Me.gbFuso, "gbFuso")
        Me.gbFuso.Name = "gbFuso"
        Me.gbFuso.TabStop = False
        '
        'nuFuso
        '
        resources.ApplyResources(Me.nuFuso, "nuFuso")
        Me.nuFuso.Maximum = New Decimal(New Integer() {60, 0, 0, 0})
        Me.nuFuso.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nuFuso.Name = "nuFuso"
        Me.nuFuso.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'gbHemisf
        '
        Me.gbHemisf.Controls.Add(Me.cbHmsf)
        resources.ApplyResources(Me.gbHemisf, "gbHemisf")
        Me.gbHemisf.Name = "gbHemisf"
        Me.gbHemisf.TabStop = False
        '
        'cbHmsf
        '
        resources.ApplyResources(Me.cbHmsf, "cbHmsf")
        Me.cbHmsf.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbHmsf.FormattingEnabled = True
        Me.cbHmsf.Items.AddRange(New Object() {resources.GetString("cbHmsf.Items"), resources.GetString("cbHmsf.Items1")})
        Me.cbHmsf.Name = "cbHmsf"
        '
        'SplitContainer2
        '
        resources.ApplyResources(Me.SplitContainer2, "SplitContainer2")
        Me.SplitContainer2.Name = "SplitContainer2"
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.GroupBox4)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.gbTransf)
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.dt)
        Me.GroupBox4.Controls.Add(Me.Label1)
        resources.ApplyResources(Me.GroupBox4, "GroupBox4")
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.TabStop = False
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'gbTransf
        '
        Me.gbTransf.Controls.Add(Me.pgTransforma)
        Me.gbTransf.Controls.Add(Me.cbTransforma)
        resources.ApplyResources(Me.gbTransf, "gbTransf")
        Me.gbTransf.Name = "gbTransf"
        Me.gbTransf.TabStop = False
        '
        'pgTransforma
        '
        Me.pgTransforma.CategoryForeColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.pgTransforma.CommandsVisibleIfAvailable = False
        resources.ApplyResources(Me.pgTransforma, "pgTransforma")
        Me.pgTransforma.Name = "pgTransforma"
        Me.pgTransforma.ToolbarVisible = False
        '
        'cbTransforma
        '
        resources.ApplyResources(Me.cbTransforma, "cbTransforma")
        Me.cbTransforma.Name = "cbTransforma"
        Me.cbTransforma.UseVisualStyleBackColor = True
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.txt_coords})
        resources.ApplyResources(Me.StatusStrip1, "StatusStrip1")
        Me.StatusStrip1.Name = "StatusStrip1"
        '
        'txt_coords
        '
        Me.txt_coords.Name = "txt_coords"
        resources.ApplyResources(Me.txt_coords, "txt_coords")
        '
        'GMC
        '
        resources.ApplyResources(Me.GMC, "GMC")
        Me.GMC.Name = "GMC"
        '
        'dt
        '
        Me.dt.AllowUserToOrderColumns = True
        Me.dt.AllowUserToResizeRows = False
        Me.dt.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dt.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.dt.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        resources.ApplyResources(Me.dt, "dt")
        Me.dt.MultiSelect = False
        Me.dt.Name = "dt"
        Me.dt.RowCounters = True
        Me.dt.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        '
        'Botoes1
        '
        resources.ApplyResources(Me.Botoes1, "Botoes1")
        Me.Botoes1.HELPFILE = Nothing
        Me.Botoes1.Name = "Botoes1"
        Me.Botoes1.Progid = Nothing
        Me.Botoes1.Topico = "escolherfuso.html"
        '
        'RefEditor
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.Botoes1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.DoubleBuffered = True
        Me.Icon = My.Resources.cyretia
        Me.KeyPreview = True
        Me.MinimizeBox = False
        Me.Name = "RefEditor"
        Me.TopMost = True
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.gbMerid.ResumeLayout(False)
        Me.gbFuso.ResumeLayout(False)
        Me.gbHemisf.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        Me.SplitContainer2.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.gbTransf.ResumeLayout(False)
        Me.gbTransf.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Private WithEvents PictureBox1 As PictureBox
    Private WithEvents Botoes1 As OkCancelHelp
    Private WithEvents StatusStrip1 As StatusStrip
    Private WithEvents txt_coords As ToolStripStatusLabel
    Private WithEvents GroupBox4 As GroupBox
    Private WithEvents dt As DataGridView2
    Private WithEvents Label1 As System.Windows.Forms.Label
    Private WithEvents gbTransf As GroupBox
    Private WithEvents pgTransforma As PropertyGrid
    Private WithEvents Panel2 As Panel
    Private WithEvents gbMerid As GroupBox
    Private WithEvents nuMeridiano As NumericUpDown
    Private WithEvents nuFuso As NumericUpDown
    Private WithEvents gbHemisf As GroupBox
    Private WithEvents cbHmsf As ComboBox
    Private WithEvents cbTransforma As CheckBox
    Private WithEvents SplitContainer1 As SplitContainer
    Private WithEvents SplitContainer2 As SplitContainer
    Private WithEvents gbFuso As GroupBox
    Private WithEvents GMC As MapControl
End Class
