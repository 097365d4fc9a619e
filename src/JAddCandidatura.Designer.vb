<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JAddCandidatura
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
        Me.GroupBox1 = New Gizmox.WebGUI.Forms.GroupBox()
        Me.Label2 = New Gizmox.WebGUI.Forms.Label()
        Me.cmbDocIdenAluno = New Gizmox.WebGUI.Forms.ComboBox()
        Me.txtDocIndAluno = New Gizmox.WebGUI.Forms.TextBox()
        Me.Label3 = New Gizmox.WebGUI.Forms.Label()
        Me.txtNomeAluno = New Gizmox.WebGUI.Forms.TextBox()
        Me.Label4 = New Gizmox.WebGUI.Forms.Label()
        Me.txtDtnNascimento = New Gizmox.WebGUI.Forms.MaskedTextBox()
        Me.Label5 = New Gizmox.WebGUI.Forms.Label()
        Me.txtMoradaAluno = New Gizmox.WebGUI.Forms.TextBox()
        Me.Label6 = New Gizmox.WebGUI.Forms.Label()
        Me.txtCodPostalAluno = New Gizmox.WebGUI.Forms.MaskedTextBox()
        Me.txtLocalidadeAluno = New Gizmox.WebGUI.Forms.TextBox()
        Me.GroupBox2 = New Gizmox.WebGUI.Forms.GroupBox()
        Me.Label11 = New Gizmox.WebGUI.Forms.Label()
        Me.cmbDocIdenEE = New Gizmox.WebGUI.Forms.ComboBox()
        Me.txtDocIndEE = New Gizmox.WebGUI.Forms.TextBox()
        Me.Label10 = New Gizmox.WebGUI.Forms.Label()
        Me.txtNomeEE = New Gizmox.WebGUI.Forms.TextBox()
        Me.Label13 = New Gizmox.WebGUI.Forms.Label()
        Me.txtMoradaResidenciaEE = New Gizmox.WebGUI.Forms.TextBox()
        Me.Label12 = New Gizmox.WebGUI.Forms.Label()
        Me.txtCodPostalResidenciaEE = New Gizmox.WebGUI.Forms.MaskedTextBox()
        Me.txtLocalidadeResidenciaEE = New Gizmox.WebGUI.Forms.TextBox()
        Me.Label14 = New Gizmox.WebGUI.Forms.Label()
        Me.txtMoradaEmpregoEE = New Gizmox.WebGUI.Forms.TextBox()
        Me.Label15 = New Gizmox.WebGUI.Forms.Label()
        Me.txtCodPostalEmpregoEE = New Gizmox.WebGUI.Forms.MaskedTextBox()
        Me.txtLocalidadeEmpregoEE = New Gizmox.WebGUI.Forms.TextBox()
        Me.grpOpcoes = New Gizmox.WebGUI.Forms.GroupBox()
        Me.dgEscolas = New Gizmox.WebGUI.Forms.DataGridView()
        Me.dgtOpcao = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.dgtEscola = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.dgtCurso = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.dgtOpcoes = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.dgtImagem = New Gizmox.WebGUI.Forms.DataGridViewImageColumn()
        Me.btnAdicionar = New Gizmox.WebGUI.Forms.Button()
        Me.btnRemover = New Gizmox.WebGUI.Forms.Button()
        Me.btnGuardar = New Gizmox.WebGUI.Forms.Button()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        CType(Me.dgEscolas, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.grpOpcoes.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.CustomTemplate = "TemporarioLegendas"
        Me.Label2.Location = New System.Drawing.Point(24, 25)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(92, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Doc. identificação"
        '
        'cmbDocIdenAluno
        '
        Me.cmbDocIdenAluno.AllowDrag = False
        Me.cmbDocIdenAluno.CustomTemplate = "TemporarioComboBox"
        Me.cmbDocIdenAluno.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
        Me.cmbDocIdenAluno.FormattingEnabled = True
        Me.cmbDocIdenAluno.Location = New System.Drawing.Point(123, 22)
        Me.cmbDocIdenAluno.Name = "cmbDocIdenAluno"
        Me.cmbDocIdenAluno.Size = New System.Drawing.Size(196, 21)
        Me.cmbDocIdenAluno.TabIndex = 1
        '
        'txtDocIndAluno
        '
        Me.txtDocIndAluno.AllowDrag = False
        Me.txtDocIndAluno.CustomTemplate = "TemporarioTextBox"
        Me.txtDocIndAluno.Location = New System.Drawing.Point(323, 22)
        Me.txtDocIndAluno.Name = "txtDocIndAluno"
        Me.txtDocIndAluno.Size = New System.Drawing.Size(125, 20)
        Me.txtDocIndAluno.TabIndex = 2
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.CustomTemplate = "TemporarioLegendas"
        Me.Label3.Location = New System.Drawing.Point(82, 51)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(34, 13)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Nome"
        '
        'txtNomeAluno
        '
        Me.txtNomeAluno.AllowDrag = False
        Me.txtNomeAluno.CustomTemplate = "TemporarioTextBox"
        Me.txtNomeAluno.Location = New System.Drawing.Point(123, 48)
        Me.txtNomeAluno.Name = "txtNomeAluno"
        Me.txtNomeAluno.Size = New System.Drawing.Size(325, 20)
        Me.txtNomeAluno.TabIndex = 3
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.CustomTemplate = "TemporarioLegendas"
        Me.Label4.Location = New System.Drawing.Point(30, 77)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(87, 13)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Data nascimento"
        '
        'txtDtnNascimento
        '
        Me.txtDtnNascimento.AllowDrag = False
        Me.txtDtnNascimento.CustomStyle = "Masked"
        Me.txtDtnNascimento.CustomTemplate = "TemporarioTextBox"
        Me.txtDtnNascimento.Location = New System.Drawing.Point(123, 74)
        Me.txtDtnNascimento.Mask = "##-##-####"
        Me.txtDtnNascimento.Name = "txtDtnNascimento"
        Me.txtDtnNascimento.Size = New System.Drawing.Size(72, 20)
        Me.txtDtnNascimento.TabIndex = 4
        Me.ToolTip1.SetToolTip(Me.txtDtnNascimento, "dia - mês - ano")
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.CustomTemplate = "TemporarioLegendas"
        Me.Label5.Location = New System.Drawing.Point(74, 103)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(43, 13)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "Morada"
        '
        'txtMoradaAluno
        '
        Me.txtMoradaAluno.AllowDrag = False
        Me.txtMoradaAluno.CustomTemplate = "TemporarioTextBox"
        Me.txtMoradaAluno.Location = New System.Drawing.Point(123, 100)
        Me.txtMoradaAluno.Name = "txtMoradaAluno"
        Me.txtMoradaAluno.Size = New System.Drawing.Size(325, 20)
        Me.txtMoradaAluno.TabIndex = 5
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.CustomTemplate = "TemporarioLegendas"
        Me.Label6.Location = New System.Drawing.Point(44, 129)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(72, 13)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "Código postal"
        '
        'txtCodPostalAluno
        '
        Me.txtCodPostalAluno.AllowDrag = False
        Me.txtCodPostalAluno.CustomStyle = "Masked"
        Me.txtCodPostalAluno.CustomTemplate = "TemporarioTextBox"
        Me.txtCodPostalAluno.Location = New System.Drawing.Point(123, 126)
        Me.txtCodPostalAluno.Mask = "0000-000"
        Me.txtCodPostalAluno.Name = "txtCodPostalAluno"
        Me.txtCodPostalAluno.Size = New System.Drawing.Size(72, 20)
        Me.txtCodPostalAluno.TabIndex = 6
        '
        'txtLocalidadeAluno
        '
        Me.txtLocalidadeAluno.AllowDrag = False
        Me.txtLocalidadeAluno.CustomTemplate = "TemporarioTextBox"
        Me.txtLocalidadeAluno.Location = New System.Drawing.Point(201, 126)
        Me.txtLocalidadeAluno.Name = "txtLocalidadeAluno"
        Me.txtLocalidadeAluno.Size = New System.Drawing.Size(247, 20)
        Me.txtLocalidadeAluno.TabIndex = 7
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.cmbDocIdenAluno)
        Me.GroupBox1.Controls.Add(Me.txtDocIndAluno)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.txtNomeAluno)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.txtDtnNascimento)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.txtMoradaAluno)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.txtCodPostalAluno)
        Me.GroupBox1.Controls.Add(Me.txtLocalidadeAluno)
        Me.GroupBox1.CustomTemplate = "TemporarioTitulo"
        Me.GroupBox1.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.GroupBox1.Location = New System.Drawing.Point(9, 5)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(458, 182)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Dados do aluno"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.CustomTemplate = "TemporarioLegendas"
        Me.Label11.Location = New System.Drawing.Point(3, 25)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(92, 13)
        Me.Label11.TabIndex = 0
        Me.Label11.Text = "Doc. identificação"
        '
        'cmbDocIdenEE
        '
        Me.cmbDocIdenEE.AllowDrag = False
        Me.cmbDocIdenEE.CustomTemplate = "TemporarioComboBox"
        Me.cmbDocIdenEE.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
        Me.cmbDocIdenEE.FormattingEnabled = True
        Me.cmbDocIdenEE.Location = New System.Drawing.Point(108, 22)
        Me.cmbDocIdenEE.Name = "cmbDocIdenEE"
        Me.cmbDocIdenEE.Size = New System.Drawing.Size(196, 21)
        Me.cmbDocIdenEE.TabIndex = 8
        '
        'txtDocIndEE
        '
        Me.txtDocIndEE.AllowDrag = False
        Me.txtDocIndEE.CustomTemplate = "TemporarioTextBox"
        Me.txtDocIndEE.Location = New System.Drawing.Point(308, 22)
        Me.txtDocIndEE.Name = "txtDocIndEE"
        Me.txtDocIndEE.Size = New System.Drawing.Size(125, 20)
        Me.txtDocIndEE.TabIndex = 9
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.CustomTemplate = "TemporarioLegendas"
        Me.Label10.Location = New System.Drawing.Point(65, 51)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(34, 13)
        Me.Label10.TabIndex = 0
        Me.Label10.Text = "Nome"
        '
        'txtNomeEE
        '
        Me.txtNomeEE.AllowDrag = False
        Me.txtNomeEE.CustomTemplate = "TemporarioTextBox"
        Me.txtNomeEE.Location = New System.Drawing.Point(108, 48)
        Me.txtNomeEE.Name = "txtNomeEE"
        Me.txtNomeEE.Size = New System.Drawing.Size(325, 20)
        Me.txtNomeEE.TabIndex = 10
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.CustomTemplate = "TemporarioLegendas"
        Me.Label13.Location = New System.Drawing.Point(4, 77)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(94, 13)
        Me.Label13.TabIndex = 0
        Me.Label13.Text = "Morada residência"
        '
        'txtMoradaResidenciaEE
        '
        Me.txtMoradaResidenciaEE.AllowDrag = False
        Me.txtMoradaResidenciaEE.CustomTemplate = "TemporarioTextBox"
        Me.txtMoradaResidenciaEE.Location = New System.Drawing.Point(108, 74)
        Me.txtMoradaResidenciaEE.Name = "txtMoradaResidenciaEE"
        Me.txtMoradaResidenciaEE.Size = New System.Drawing.Size(325, 20)
        Me.txtMoradaResidenciaEE.TabIndex = 11
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.CustomTemplate = "TemporarioLegendas"
        Me.Label12.Location = New System.Drawing.Point(26, 103)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(72, 13)
        Me.Label12.TabIndex = 0
        Me.Label12.Text = "Código postal"
        '
        'txtCodPostalResidenciaEE
        '
        Me.txtCodPostalResidenciaEE.AllowDrag = False
        Me.txtCodPostalResidenciaEE.CustomStyle = "Masked"
        Me.txtCodPostalResidenciaEE.CustomTemplate = "TemporarioTextBox"
        Me.txtCodPostalResidenciaEE.Location = New System.Drawing.Point(108, 100)
        Me.txtCodPostalResidenciaEE.Mask = "0000-000"
        Me.txtCodPostalResidenciaEE.Name = "txtCodPostalResidenciaEE"
        Me.txtCodPostalResidenciaEE.Size = New System.Drawing.Size(72, 20)
        Me.txtCodPostalResidenciaEE.TabIndex = 12
        '
        'txtLocalidadeResidenciaEE
        '
        Me.txtLocalidadeResidenciaEE.AllowDrag = False
        Me.txtLocalidadeResidenciaEE.CustomTemplate = "TemporarioTextBox"
        Me.txtLocalidadeResidenciaEE.Location = New System.Drawing.Point(186, 100)
        Me.txtLocalidadeResidenciaEE.Name = "txtLocalidadeResidenciaEE"
        Me.txtLocalidadeResidenciaEE.Size = New System.Drawing.Size(247, 20)
        Me.txtLocalidadeResidenciaEE.TabIndex = 13
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.CustomTemplate = "TemporarioLegendas"
        Me.Label14.Location = New System.Drawing.Point(10, 129)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(88, 13)
        Me.Label14.TabIndex = 0
        Me.Label14.Text = "Morada emprego"
        '
        'txtMoradaEmpregoEE
        '
        Me.txtMoradaEmpregoEE.AllowDrag = False
        Me.txtMoradaEmpregoEE.CustomTemplate = "TemporarioTextBox"
        Me.txtMoradaEmpregoEE.Location = New System.Drawing.Point(108, 126)
        Me.txtMoradaEmpregoEE.Name = "txtMoradaEmpregoEE"
        Me.txtMoradaEmpregoEE.Size = New System.Drawing.Size(325, 20)
        Me.txtMoradaEmpregoEE.TabIndex = 14
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.CustomTemplate = "TemporarioLegendas"
        Me.Label15.Location = New System.Drawing.Point(26, 155)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(72, 13)
        Me.Label15.TabIndex = 0
        Me.Label15.Text = "Código postal"
        '
        'txtCodPostalEmpregoEE
        '
        Me.txtCodPostalEmpregoEE.AllowDrag = False
        Me.txtCodPostalEmpregoEE.CustomStyle = "Masked"
        Me.txtCodPostalEmpregoEE.CustomTemplate = "TemporarioTextBox"
        Me.txtCodPostalEmpregoEE.Location = New System.Drawing.Point(108, 152)
        Me.txtCodPostalEmpregoEE.Mask = "0000-000"
        Me.txtCodPostalEmpregoEE.Name = "txtCodPostalEmpregoEE"
        Me.txtCodPostalEmpregoEE.Size = New System.Drawing.Size(72, 20)
        Me.txtCodPostalEmpregoEE.TabIndex = 15
        '
        'txtLocalidadeEmpregoEE
        '
        Me.txtLocalidadeEmpregoEE.AllowDrag = False
        Me.txtLocalidadeEmpregoEE.CustomTemplate = "TemporarioTextBox"
        Me.txtLocalidadeEmpregoEE.Location = New System.Drawing.Point(186, 152)
        Me.txtLocalidadeEmpregoEE.Name = "txtLocalidadeEmpregoEE"
        Me.txtLocalidadeEmpregoEE.Size = New System.Drawing.Size(247, 20)
        Me.txtLocalidadeEmpregoEE.TabIndex = 16
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label11)
        Me.GroupBox2.Controls.Add(Me.cmbDocIdenEE)
        Me.GroupBox2.Controls.Add(Me.txtDocIndEE)
        Me.GroupBox2.Controls.Add(Me.Label10)
        Me.GroupBox2.Controls.Add(Me.txtNomeEE)
        Me.GroupBox2.Controls.Add(Me.Label13)
        Me.GroupBox2.Controls.Add(Me.txtMoradaResidenciaEE)
        Me.GroupBox2.Controls.Add(Me.Label12)
        Me.GroupBox2.Controls.Add(Me.txtCodPostalResidenciaEE)
        Me.GroupBox2.Controls.Add(Me.txtLocalidadeResidenciaEE)
        Me.GroupBox2.Controls.Add(Me.Label14)
        Me.GroupBox2.Controls.Add(Me.txtMoradaEmpregoEE)
        Me.GroupBox2.Controls.Add(Me.Label15)
        Me.GroupBox2.Controls.Add(Me.txtCodPostalEmpregoEE)
        Me.GroupBox2.Controls.Add(Me.txtLocalidadeEmpregoEE)
        Me.GroupBox2.CustomTemplate = "TemporarioTitulo"
        Me.GroupBox2.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.GroupBox2.Location = New System.Drawing.Point(476, 5)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(447, 182)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Dados do encarregado de educação"
        '
        'dgEscolas
        '
        Me.dgEscolas.AllowDrag = False
        Me.dgEscolas.AllowUserToAddRows = False
        Me.dgEscolas.AllowUserToDeleteRows = False
        Me.dgEscolas.ColumnHeadersHeightSizeMode = Gizmox.WebGUI.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgEscolas.Columns.AddRange(New Gizmox.WebGUI.Forms.DataGridViewColumn() {Me.dgtOpcao, Me.dgtEscola, Me.dgtCurso, Me.dgtOpcoes, Me.dgtImagem})
        Me.dgEscolas.CustomTemplate = "TemporarioNovoStyle"
        Me.dgEscolas.Location = New System.Drawing.Point(3, 17)
        Me.dgEscolas.Name = "dgEscolas"
        Me.dgEscolas.ReadOnly = True
        Me.dgEscolas.RowHeadersVisible = False
        Me.dgEscolas.RowTemplate.DefaultCellStyle.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.dgEscolas.Size = New System.Drawing.Size(909, 136)
        Me.dgEscolas.TabIndex = 0
        '
        'dgtOpcao
        '
        Me.dgtOpcao.HeaderText = "Opção"
        Me.dgtOpcao.Name = "dgtOpcao"
        Me.dgtOpcao.ReadOnly = True
        Me.dgtOpcao.Width = 45
        '
        'dgtEscola
        '
        Me.dgtEscola.HeaderText = "Escola"
        Me.dgtEscola.Name = "dgtEscola"
        Me.dgtEscola.ReadOnly = True
        Me.dgtEscola.Width = 300
        '
        'dgtCurso
        '
        Me.dgtCurso.HeaderText = "Ano curricular/Curso"
        Me.dgtCurso.Name = "dgtCurso"
        Me.dgtCurso.ReadOnly = True
        Me.dgtCurso.Width = 300
        '
        'dgtOpcoes
        '
        Me.dgtOpcoes.AutoSizeMode = Gizmox.WebGUI.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.dgtOpcoes.HeaderText = "Opções"
        Me.dgtOpcoes.Name = "dgtOpcoes"
        Me.dgtOpcoes.ReadOnly = True
        '
        'dgtImagem
        '
        Me.dgtImagem.HeaderText = " "
        Me.dgtImagem.Name = "dgtImagem"
        Me.dgtImagem.ReadOnly = True
        Me.dgtImagem.Width = 25
        '
        'btnAdicionar
        '
        Me.btnAdicionar.CustomTemplate = "BTFlatFundoAzulClaro"
        Me.btnAdicionar.Location = New System.Drawing.Point(3, 158)
        Me.btnAdicionar.Name = "btnAdicionar"
        Me.btnAdicionar.Size = New System.Drawing.Size(167, 23)
        Me.btnAdicionar.TabIndex = 1
        Me.btnAdicionar.Text = "Adicionar opção"
        '
        'btnRemover
        '
        Me.btnRemover.CustomTemplate = "BTFlatFundoAzulClaro"
        Me.btnRemover.Location = New System.Drawing.Point(176, 158)
        Me.btnRemover.Name = "btnRemover"
        Me.btnRemover.Size = New System.Drawing.Size(167, 23)
        Me.btnRemover.TabIndex = 2
        Me.btnRemover.Text = "Remover opção"
        '
        'btnGuardar
        '
        Me.btnGuardar.CustomTemplate = "BTFlatFundoVermelho"
        Me.btnGuardar.Location = New System.Drawing.Point(743, 158)
        Me.btnGuardar.Name = "btnGuardar"
        Me.btnGuardar.Size = New System.Drawing.Size(167, 23)
        Me.btnGuardar.TabIndex = 3
        Me.btnGuardar.Text = "Guardar"
        '
        'grpOpcoes
        '
        Me.grpOpcoes.Controls.Add(Me.dgEscolas)
        Me.grpOpcoes.Controls.Add(Me.btnAdicionar)
        Me.grpOpcoes.Controls.Add(Me.btnRemover)
        Me.grpOpcoes.Controls.Add(Me.btnGuardar)
        Me.grpOpcoes.CustomTemplate = "TemporarioTitulo"
        Me.grpOpcoes.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.grpOpcoes.Location = New System.Drawing.Point(9, 190)
        Me.grpOpcoes.Name = "grpOpcoes"
        Me.grpOpcoes.Size = New System.Drawing.Size(915, 187)
        Me.grpOpcoes.TabIndex = 2
        Me.grpOpcoes.TabStop = False
        Me.grpOpcoes.Text = "Opções"
        '
        'JAddCandidatura
        '
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.grpOpcoes)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.CustomTemplate = "PopUpMove"
        Me.Size = New System.Drawing.Size(933, 385)
        Me.Text = "CANDIDATURA MANUAL"
        CType(Me.dgEscolas, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.grpOpcoes.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As Gizmox.WebGUI.Forms.GroupBox
    Friend WithEvents Label2 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents cmbDocIdenAluno As Gizmox.WebGUI.Forms.ComboBox
    Friend WithEvents txtDocIndAluno As Gizmox.WebGUI.Forms.TextBox
    Friend WithEvents Label3 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents txtNomeAluno As Gizmox.WebGUI.Forms.TextBox
    Friend WithEvents Label4 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents txtDtnNascimento As Gizmox.WebGUI.Forms.MaskedTextBox
    Friend WithEvents Label5 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents txtMoradaAluno As Gizmox.WebGUI.Forms.TextBox
    Friend WithEvents Label6 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents txtCodPostalAluno As Gizmox.WebGUI.Forms.MaskedTextBox
    Friend WithEvents txtLocalidadeAluno As Gizmox.WebGUI.Forms.TextBox
    Friend WithEvents GroupBox2 As Gizmox.WebGUI.Forms.GroupBox
    Friend WithEvents Label11 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents cmbDocIdenEE As Gizmox.WebGUI.Forms.ComboBox
    Friend WithEvents txtDocIndEE As Gizmox.WebGUI.Forms.TextBox
    Friend WithEvents Label10 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents txtNomeEE As Gizmox.WebGUI.Forms.TextBox
    Friend WithEvents Label13 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents txtMoradaResidenciaEE As Gizmox.WebGUI.Forms.TextBox
    Friend WithEvents Label12 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents txtCodPostalResidenciaEE As Gizmox.WebGUI.Forms.MaskedTextBox
    Friend WithEvents txtLocalidadeResidenciaEE As Gizmox.WebGUI.Forms.TextBox
    Friend WithEvents Label14 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents txtMoradaEmpregoEE As Gizmox.WebGUI.Forms.TextBox
    Friend WithEvents Label15 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents txtCodPostalEmpregoEE As Gizmox.WebGUI.Forms.MaskedTextBox
    Friend WithEvents txtLocalidadeEmpregoEE As Gizmox.WebGUI.Forms.TextBox
    Friend WithEvents grpOpcoes As Gizmox.WebGUI.Forms.GroupBox
    Friend WithEvents dgEscolas As Gizmox.WebGUI.Forms.DataGridView
    Friend WithEvents dgtOpcao As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgtEscola As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgtCurso As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgtOpcoes As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgtImagem As Gizmox.WebGUI.Forms.DataGridViewImageColumn
    Friend WithEvents btnAdicionar As Gizmox.WebGUI.Forms.Button
    Friend WithEvents btnRemover As Gizmox.WebGUI.Forms.Button
    Friend WithEvents btnGuardar As Gizmox.WebGUI.Forms.Button
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
End Class
