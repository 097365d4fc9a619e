<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JGerarCandidaturasRepetentes
    Inherits InovarMais.Core.Web.FormBase

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle1 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Me.DG = New Gizmox.WebGUI.Forms.DataGridView()
        Me.dgProcesso = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.dgtDocIdent = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.dgtNome = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.dgtRepetente = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.ckbSelect = New Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn()
        Me.btnGuardar = New Gizmox.WebGUI.Forms.Button()
        Me.txtFiltro = New Gizmox.WebGUI.Forms.TextBox()
        Me.btnLimpar = New Gizmox.WebGUI.Forms.Button()
        Me.btnFiltro = New Gizmox.WebGUI.Forms.Button()
        Me.ckbAll = New Gizmox.WebGUI.Forms.CheckBox()
        Me.cmbAno = New Gizmox.WebGUI.Forms.ComboBox()
        Me.TableLayoutPanel1 = New Gizmox.WebGUI.Forms.TableLayoutPanel()
        CType(Me.DG, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DG
        '
        Me.DG.AllowDrag = False
        Me.DG.AllowUserToAddRows = False
        Me.DG.AllowUserToDeleteRows = False
        Me.DG.AllowUserToResizeRows = False
        Me.DG.ColumnHeadersHeightSizeMode = Gizmox.WebGUI.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DG.Columns.AddRange(New Gizmox.WebGUI.Forms.DataGridViewColumn() {Me.dgProcesso, Me.dgtDocIdent, Me.dgtNome, Me.dgtRepetente, Me.ckbSelect})
        Me.TableLayoutPanel1.SetColumnSpan(Me.DG, 6)
        Me.DG.CustomTemplate = "TemporarioNovoStyle"
        Me.DG.Dock = Gizmox.WebGUI.Forms.DockStyle.Top
        Me.DG.Location = New System.Drawing.Point(0, 30)
        Me.DG.Name = "DG"
        Me.DG.RowTemplate.DefaultCellStyle.FormatProvider = New System.Globalization.CultureInfo("pt-PT", True)
        Me.DG.SelectionMode = Gizmox.WebGUI.Forms.DataGridViewSelectionMode.FullColumnSelect
        Me.DG.Size = New System.Drawing.Size(930, 370)
        Me.DG.TabIndex = 1
        Me.DG.UseInternalPaging = False
        '
        'dgProcesso
        '
        DataGridViewCellStyle1.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.FormatProvider = New System.Globalization.CultureInfo("pt-PT", True)
        Me.dgProcesso.DefaultCellStyle = DataGridViewCellStyle1
        Me.dgProcesso.HeaderText = "Processo"
        Me.dgProcesso.Name = "dgProcesso"
        Me.dgProcesso.ReadOnly = True
        Me.dgProcesso.Width = 80
        '
        'dgtDocIdent
        '
        Me.dgtDocIdent.DefaultCellStyle = DataGridViewCellStyle2
        Me.dgtDocIdent.HeaderText = "N.º Id."
        Me.dgtDocIdent.Name = "dgtDocIdent"
        Me.dgtDocIdent.ReadOnly = True
        Me.dgtDocIdent.ToolTipText = "N.º identificação"
        Me.dgtDocIdent.Width = 80
        '
        'dgtNome
        '
        Me.dgtNome.AutoSizeMode = Gizmox.WebGUI.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.dgtNome.DefaultCellStyle = DataGridViewCellStyle3
        Me.dgtNome.HeaderText = "Nome"
        Me.dgtNome.Name = "dgtNome"
        Me.dgtNome.ReadOnly = True
        '
        'dgtRepetente
        '
        DataGridViewCellStyle7.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle7.FormatProvider = New System.Globalization.CultureInfo("pt-PT", True)
        Me.dgtRepetente.DefaultCellStyle = DataGridViewCellStyle7
        Me.dgtRepetente.HeaderText = "Repetente"
        Me.dgtRepetente.Name = "dgtRepetente"
        Me.dgtRepetente.Width = 70
        '
        'ckbSelect
        '
        DataGridViewCellStyle8.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle8.NullValue = False
        Me.ckbSelect.DefaultCellStyle = DataGridViewCellStyle8
        Me.ckbSelect.HeaderText = " "
        Me.ckbSelect.Name = "ckbSelect"
        Me.ckbSelect.Width = 30
        '
        'btnGuardar
        '
        Me.btnGuardar.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.btnGuardar.CustomTemplate = "BTFlatFundoVermelho"
        Me.btnGuardar.Location = New System.Drawing.Point(763, 407)
        Me.btnGuardar.Name = "btnGuardar"
        Me.btnGuardar.Size = New System.Drawing.Size(167, 23)
        Me.btnGuardar.TabIndex = 35
        Me.btnGuardar.Text = "Criar candidaturas"
        '
        'txtFiltro
        '
        Me.txtFiltro.AllowDrag = False
        Me.txtFiltro.Anchor = CType(((Gizmox.WebGUI.Forms.AnchorStyles.Top Or Gizmox.WebGUI.Forms.AnchorStyles.Left) _
            Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.txtFiltro.CustomTemplate = "TemporarioTextBox"
        Me.txtFiltro.Location = New System.Drawing.Point(163, 3)
        Me.txtFiltro.Name = "txtFiltro"
        Me.txtFiltro.Size = New System.Drawing.Size(464, 21)
        Me.txtFiltro.TabIndex = 3
        Me.txtFiltro.Text = "Procurar por nome, processo ou NIF (se vários itens, separar por espaço)"
        '
        'btnLimpar
        '
        Me.btnLimpar.BackColor = System.Drawing.Color.White
        Me.btnLimpar.CustomTemplate = "BtLimpar"
        Me.btnLimpar.ForeColor = System.Drawing.Color.Blue
        Me.btnLimpar.Location = New System.Drawing.Point(655, 0)
        Me.btnLimpar.Name = "btnLimpar"
        Me.btnLimpar.Size = New System.Drawing.Size(25, 25)
        Me.btnLimpar.TabIndex = 5
        Me.btnLimpar.Text = "Limpar"
        '
        'btnFiltro
        '
        Me.btnFiltro.BackColor = System.Drawing.Color.White
        Me.btnFiltro.CustomTemplate = "btPesquisar"
        Me.btnFiltro.ForeColor = System.Drawing.Color.Blue
        Me.btnFiltro.Location = New System.Drawing.Point(630, 0)
        Me.btnFiltro.Name = "btnFiltro"
        Me.btnFiltro.Size = New System.Drawing.Size(25, 25)
        Me.btnFiltro.TabIndex = 5
        Me.btnFiltro.Text = "Filtrar"
        '
        'ckbAll
        '
        Me.ckbAll.Dock = Gizmox.WebGUI.Forms.DockStyle.Top
        Me.ckbAll.Location = New System.Drawing.Point(680, 0)
        Me.ckbAll.Name = "ckbAll"
        Me.ckbAll.Size = New System.Drawing.Size(250, 30)
        Me.ckbAll.TabIndex = 36
        Me.ckbAll.Text = "Marcar/desmarcar todos os alunos"
        '
        'cmbAno
        '
        Me.cmbAno.Anchor = CType(((Gizmox.WebGUI.Forms.AnchorStyles.Top Or Gizmox.WebGUI.Forms.AnchorStyles.Left) _
            Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.cmbAno.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
        Me.cmbAno.FormattingEnabled = True
        Me.cmbAno.Location = New System.Drawing.Point(0, 0)
        Me.cmbAno.Name = "cmbAno"
        Me.cmbAno.Size = New System.Drawing.Size(150, 21)
        Me.cmbAno.TabIndex = 37
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.BorderColor = System.Drawing.Color.FromArgb(CType(CType(101, Byte), Integer), CType(CType(147, Byte), Integer), CType(CType(207, Byte), Integer))
        Me.TableLayoutPanel1.ColumnCount = 6
        Me.TableLayoutPanel1.ColumnStyles.Add(New Gizmox.WebGUI.Forms.ColumnStyle(Gizmox.WebGUI.Forms.SizeType.Absolute, 150.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New Gizmox.WebGUI.Forms.ColumnStyle(Gizmox.WebGUI.Forms.SizeType.Absolute, 10.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New Gizmox.WebGUI.Forms.ColumnStyle(Gizmox.WebGUI.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New Gizmox.WebGUI.Forms.ColumnStyle(Gizmox.WebGUI.Forms.SizeType.Absolute, 25.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New Gizmox.WebGUI.Forms.ColumnStyle(Gizmox.WebGUI.Forms.SizeType.Absolute, 25.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New Gizmox.WebGUI.Forms.ColumnStyle(Gizmox.WebGUI.Forms.SizeType.Absolute, 250.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.DG, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.ckbAll, 5, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnGuardar, 5, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.cmbAno, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnLimpar, 4, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.txtFiltro, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnFiltro, 3, 0)
        Me.TableLayoutPanel1.Dock = Gizmox.WebGUI.Forms.DockStyle.Top
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(10, 10)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 3
        Me.TableLayoutPanel1.RowStyles.Add(New Gizmox.WebGUI.Forms.RowStyle(Gizmox.WebGUI.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New Gizmox.WebGUI.Forms.RowStyle(Gizmox.WebGUI.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New Gizmox.WebGUI.Forms.RowStyle(Gizmox.WebGUI.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(930, 430)
        Me.TableLayoutPanel1.TabIndex = 38
        '
        'JGerarCandidaturasRepetentes
        '
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.CustomTemplate = "PopUpMove"
        Me.DockPadding.All = 10
        Me.Padding = New Gizmox.WebGUI.Forms.Padding(10)
        Me.Size = New System.Drawing.Size(950, 450)
        Me.Text = "Criar candidaturas de continuação"
        CType(Me.DG, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents DG As Gizmox.WebGUI.Forms.DataGridView
    Friend WithEvents dgtNome As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgProcesso As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgtDocIdent As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ckbSelect As Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents btnGuardar As Gizmox.WebGUI.Forms.Button
    Friend WithEvents txtFiltro As Gizmox.WebGUI.Forms.TextBox
    Friend WithEvents btnLimpar As Gizmox.WebGUI.Forms.Button
    Friend WithEvents btnFiltro As Gizmox.WebGUI.Forms.Button
    Friend WithEvents dgtRepetente As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ckbAll As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents TableLayoutPanel1 As Gizmox.WebGUI.Forms.TableLayoutPanel
    Friend WithEvents cmbAno As Gizmox.WebGUI.Forms.ComboBox
End Class
