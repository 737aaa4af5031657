<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormOrdenaCols
    Inherits System.Windows.Forms.Form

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormOrdenaCols))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lbOrigem = New System.Windows.Forms.ListBox()
        Me.ToolStrip2 = New System.Windows.Forms.ToolStrip()
        Me.btAddSelecionado = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.btSelTodosOrigem = New System.Windows.Forms.ToolStripButton()
        Me.btInvertOrigem = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.btOrdena = New System.Windows.Forms.ToolStripButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.lbDestino = New System.Windows.Forms.ListBox()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.btSobeTopo = New System.Windows.Forms.ToolStripButton()
        Me.btSobeUm = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.btDesceUm = New System.Windows.Forms.ToolStripButton()
        Me.btDesceBaixo = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.btSeleTodosDestino = New System.Windows.Forms.ToolStripButton()
        Me.btInverteDestino = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.btRemoveSel = New System.Windows.Forms.ToolStripButton()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.dtTemplates = New DataGridView2()
        Me.colNomes = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.tsTemplate = New System.Windows.Forms.ToolStrip()
        Me.btAddTemplate = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.btDelTemplate = New System.Windows.Forms.ToolStripButton()
        Me.OkCancelHelp1 = New OkCancelHelp()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.ToolStrip2.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.tsTemplate.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        resources.ApplyResources(Me.SplitContainer1, "SplitContainer1")
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.GroupBox1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.GroupBox2)
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lbOrigem)
        Me.GroupBox1.Controls.Add(Me.ToolStrip2)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'lbOrigem
        '
        resources.ApplyResources(Me.lbOrigem, "lbOrigem")
        Me.lbOrigem.FormattingEnabled = True
        Me.lbOrigem.Name = "lbOrigem"
        Me.lbOrigem.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        '
        'ToolStrip2
        '
        resources.ApplyResources(Me.ToolStrip2, "ToolStrip2")
        Me.ToolStrip2.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btAddSelecionado, Me.ToolStripSeparator4, Me.btSelTodosOrigem, Me.btInvertOrigem, Me.ToolStripSeparator5, Me.btOrdena})
        Me.ToolStrip2.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow
        Me.ToolStrip2.Name = "ToolStrip2"
        '
        'btAddSelecionado
        '
        Me.btAddSelecionado.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        resources.ApplyResources(Me.btAddSelecionado, "btAddSelecionado")
        Me.btAddSelecionado.Name = "btAddSelecionado"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        resources.ApplyResources(Me.ToolStripSeparator4, "ToolStripSeparator4")
        '
        'btSelTodosOrigem
        '
        Me.btSelTodosOrigem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        resources.ApplyResources(Me.btSelTodosOrigem, "btSelTodosOrigem")
        Me.btSelTodosOrigem.Name = "btSelTodosOrigem"
        '
        'btInvertOrigem
        '
        Me.btInvertOrigem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        resources.ApplyResources(Me.btInvertOrigem, "btInvertOrigem")
        Me.btInvertOrigem.Name = "btInvertOrigem"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        resources.ApplyResources(Me.ToolStripSeparator5, "ToolStripSeparator5")
        '
        'btOrdena
        '
        Me.btOrdena.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        resources.ApplyResources(Me.btOrdena, "btOrdena")
        Me.btOrdena.Name = "btOrdena"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.lbDestino)
        Me.GroupBox2.Controls.Add(Me.ToolStrip1)
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'lbDestino
        '
        resources.ApplyResources(Me.lbDestino, "lbDestino")
        Me.lbDestino.FormattingEnabled = True
        Me.lbDestino.Name = "lbDestino"
        Me.lbDestino.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        '
        'ToolStrip1
        '
        resources.ApplyResources(Me.ToolStrip1, "ToolStrip1")
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btSobeTopo, Me.btSobeUm, Me.ToolStripSeparator2, Me.btDesceUm, Me.btDesceBaixo, Me.ToolStripSeparator1, Me.btSeleTodosDestino, Me.btInverteDestino, Me.ToolStripSeparator3, Me.btRemoveSel})
        Me.ToolStrip1.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow
        Me.ToolStrip1.Name = "ToolStrip1"
        '
        'btSobeTopo
        '
        Me.btSobeTopo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        resources.ApplyResources(Me.btSobeTopo, "btSobeTopo")
        Me.btSobeTopo.Name = "btSobeTopo"
        '
        'btSobeUm
        '
        Me.btSobeUm.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        resources.ApplyResources(Me.btSobeUm, "btSobeUm")
        Me.btSobeUm.Name = "btSobeUm"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        resources.ApplyResources(Me.ToolStripSeparator2, "ToolStripSeparator2")
        '
        'btDesceUm
        '
        Me.btDesceUm.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        resources.ApplyResources(Me.btDesceUm, "btDesceUm")
        Me.btDesceUm.Name = "btDesceUm"
        '
        'btDesceBaixo
        '
        Me.btDesceBaixo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        resources.ApplyResources(Me.btDesceBaixo, "btDesceBaixo")
        Me.btDesceBaixo.Name = "btDesceBaixo"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        resources.ApplyResources(Me.ToolStripSeparator1, "ToolStripSeparator1")
        '
        'btSeleTodosDestino
        '
        Me.btSeleTodosDestino.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        resources.ApplyResources(Me.btSeleTodosDestino, "btSeleTodosDestino")
        Me.btSeleTodosDestino.Name = "btSeleTodosDestino"
        '
        'btInverteDestino
        '
        Me.btInverteDestino.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        resources.ApplyResources(Me.btInverteDestino, "btInverteDestino")
        Me.btInverteDestino.Name = "btInverteDestino"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        resources.ApplyResources(Me.ToolStripSeparator3, "ToolStripSeparator3")
        '
        'btRemoveSel
        '
        Me.btRemoveSel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        resources.ApplyResources(Me.btRemoveSel, "btRemoveSel")
        Me.btRemoveSel.Name = "btRemoveSel"
        '
        'SplitContainer2
        '
        resources.ApplyResources(Me.SplitContainer2, "SplitContainer2")
        Me.SplitContainer2.Name = "SplitContainer2"
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.GroupBox3)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.SplitContainer1)
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.dtTemplates)
        Me.GroupBox3.Controls.Add(Me.tsTemplate)
        resources.ApplyResources(Me.GroupBox3, "GroupBox3")
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.TabStop = False
        '
        'dtTemplates
        '
        Me.dtTemplates.AllowUserToAddRows = False
        Me.dtTemplates.AllowUserToDeleteRows = False
        Me.dtTemplates.AllowUserToResizeRows = False
        Me.dtTemplates.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dtTemplates.BackgroundColor = System.Drawing.Color.White
        Me.dtTemplates.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dtTemplates.ColumnHeadersVisible = False
        Me.dtTemplates.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colNomes})
        resources.ApplyResources(Me.dtTemplates, "dtTemplates")
        Me.dtTemplates.Name = "dtTemplates"
        Me.dtTemplates.RowCounters = True
        Me.dtTemplates.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        '
        'colNomes
        '
        resources.ApplyResources(Me.colNomes, "colNomes")
        Me.colNomes.Name = "colNomes"
        '
        'tsTemplate
        '
        Me.tsTemplate.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btAddTemplate, Me.ToolStripSeparator6, Me.btDelTemplate})
        resources.ApplyResources(Me.tsTemplate, "tsTemplate")
        Me.tsTemplate.Name = "tsTemplate"
        '
        'btAddTemplate
        '
        Me.btAddTemplate.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btAddTemplate.Image = My.Resources.Resources.adicionaitem
        resources.ApplyResources(Me.btAddTemplate, "btAddTemplate")
        Me.btAddTemplate.Name = "btAddTemplate"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        resources.ApplyResources(Me.ToolStripSeparator6, "ToolStripSeparator6")
        '
        'btDelTemplate
        '
        Me.btDelTemplate.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btDelTemplate.Image = My.Resources.Resources.apaga
        resources.ApplyResources(Me.btDelTemplate, "btDelTemplate")
        Me.btDelTemplate.Name = "btDelTemplate"
        '
        'OkCancelHelp1
        '
        Me.OkCancelHelp1.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.OkCancelHelp1, "OkCancelHelp1")
        Me.OkCancelHelp1.HELPFILE = Nothing
        Me.OkCancelHelp1.Name = "OkCancelHelp1"
        Me.OkCancelHelp1.Progid = Nothing
        Me.OkCancelHelp1.Topico = "ordenacols.html"
        '
        'FormOrdenaCols
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.SplitContainer2)
        Me.Controls.Add(Me.OkCancelHelp1)
        Me.KeyPreview = True
        Me.Name = "FormOrdenaCols"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ToolStrip2.ResumeLayout(False)
        Me.ToolStrip2.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        Me.SplitContainer2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.tsTemplate.ResumeLayout(False)
        Me.tsTemplate.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Private WithEvents OkCancelHelp1 As OkCancelHelp
    Private WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Private WithEvents lbOrigem As System.Windows.Forms.ListBox
    Private WithEvents ToolStrip2 As System.Windows.Forms.ToolStrip
    Private WithEvents btSelTodosOrigem As System.Windows.Forms.ToolStripButton
    Private WithEvents btAddSelecionado As System.Windows.Forms.ToolStripButton
    Private WithEvents lbDestino As System.Windows.Forms.ListBox
    Private WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Private WithEvents btSobeTopo As System.Windows.Forms.ToolStripButton
    Private WithEvents btSobeUm As System.Windows.Forms.ToolStripButton
    Private WithEvents btDesceUm As System.Windows.Forms.ToolStripButton
    Private WithEvents btDesceBaixo As System.Windows.Forms.ToolStripButton
    Private WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents btRemoveSel As System.Windows.Forms.ToolStripButton
    Private WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents btSeleTodosDestino As System.Windows.Forms.ToolStripButton
    Private WithEvents btInvertOrigem As System.Windows.Forms.ToolStripButton
    Private WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents btInverteDestino As System.Windows.Forms.ToolStripButton
    Private WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Private WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Private WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents btOrdena As System.Windows.Forms.ToolStripButton
    Private WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Private WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Private WithEvents dtTemplates As DataGridView2
    Private WithEvents tsTemplate As System.Windows.Forms.ToolStrip
    Private WithEvents btAddTemplate As System.Windows.Forms.ToolStripButton
    Private WithEvents btDelTemplate As System.Windows.Forms.ToolStripButton
    Private WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents colNomes As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
