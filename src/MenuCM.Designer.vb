<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MenuCM
    Inherits InovarMais.Core.Web.UserControlBase

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the WebGUI Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the WebGUI Form Designer
    'It can be modified using the WebGUI Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.cmbAno = New Gizmox.WebGUI.Forms.ComboBox()
        Me.Panel1 = New Gizmox.WebGUI.Forms.Panel()
        Me.TabControl1 = New Gizmox.WebGUI.Forms.TabControl()
        Me.TabCandidatos = New Gizmox.WebGUI.Forms.TabPage()
        Me.tabAlunosContinuacao = New Gizmox.WebGUI.Forms.TabPage()
        Me.tabAlunoSaida = New Gizmox.WebGUI.Forms.TabPage()
        Me.Panel2 = New Gizmox.WebGUI.Forms.Panel()
        Me.lblDocs = New Gizmox.WebGUI.Forms.LinkLabel()
        Me.PAFuncionalidades = New Gizmox.WebGUI.Forms.Panel()
        Me.cmbOpcoes = New Gizmox.WebGUI.Forms.ComboBox()
        Me.cmbOfertas = New Gizmox.WebGUI.Forms.ComboBox()
        Me.txtFiltro = New Gizmox.WebGUI.Forms.TextBox()
        Me.btnLimpar = New Gizmox.WebGUI.Forms.Button()
        Me.btnFiltro = New Gizmox.WebGUI.Forms.Button()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.btnNovasCandidaturas = New Gizmox.WebGUI.Forms.Button()
        Me.Panel1.SuspendLayout()
        CType(Me.TabControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.PAFuncionalidades.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmbAno
        '
        Me.cmbAno.AllowDrag = False
        Me.cmbAno.CustomTemplate = "TemporarioComboBox"
        Me.cmbAno.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
        Me.cmbAno.FormattingEnabled = True
        Me.cmbAno.Location = New System.Drawing.Point(4, 29)
        Me.cmbAno.Name = "cmbAno"
        Me.cmbAno.Size = New System.Drawing.Size(207, 21)
        Me.cmbAno.TabIndex = 1
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.TabControl1)
        Me.Panel1.Dock = Gizmox.WebGUI.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 53)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1000, 303)
        Me.Panel1.TabIndex = 2
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabCandidatos)
        Me.TabControl1.Controls.Add(Me.tabAlunosContinuacao)
        Me.TabControl1.Controls.Add(Me.tabAlunoSaida)
        Me.TabControl1.Dock = Gizmox.WebGUI.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(1000, 303)
        Me.TabControl1.TabIndex = 0
        '
        'TabCandidatos
        '
        Me.TabCandidatos.Dock = Gizmox.WebGUI.Forms.DockStyle.Fill
        Me.TabCandidatos.Location = New System.Drawing.Point(4, 22)
        Me.TabCandidatos.Name = "TabCandidatos"
        Me.TabCandidatos.Size = New System.Drawing.Size(992, 277)
        Me.TabCandidatos.TabIndex = 0
        Me.TabCandidatos.Text = "Candidatos pelo Portal das Martrículas"
        '
        'tabAlunosContinuacao
        '
        Me.tabAlunosContinuacao.Dock = Gizmox.WebGUI.Forms.DockStyle.Fill
        Me.tabAlunosContinuacao.Location = New System.Drawing.Point(4, 22)
        Me.tabAlunosContinuacao.Name = "tabAlunosContinuacao"
        Me.tabAlunosContinuacao.Size = New System.Drawing.Size(192, 74)
        Me.tabAlunosContinuacao.TabIndex = 1
        Me.tabAlunosContinuacao.Text = "Alunos de continuação"
        '
        'tabAlunoSaida
        '
        Me.tabAlunoSaida.Dock = Gizmox.WebGUI.Forms.DockStyle.Fill
        Me.tabAlunoSaida.Location = New System.Drawing.Point(0, 0)
        Me.tabAlunoSaida.Name = "tabAlunoSaida"
        Me.tabAlunoSaida.Size = New System.Drawing.Size(992, 277)
        Me.tabAlunoSaida.TabIndex = 2
        Me.tabAlunoSaida.Text = "Alunos da escola que saem para outro agrupamento"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.lblDocs)
        Me.Panel2.Controls.Add(Me.PAFuncionalidades)
        Me.Panel2.Controls.Add(Me.cmbAno)
        Me.Panel2.Dock = Gizmox.WebGUI.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(1000, 53)
        Me.Panel2.TabIndex = 2
        '
        'lblDocs
        '
        Me.lblDocs.ClientMode = False
        Me.lblDocs.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDocs.LinkColor = System.Drawing.Color.Blue
        Me.lblDocs.Location = New System.Drawing.Point(1, 3)
        Me.lblDocs.Name = "lblDocs"
        Me.lblDocs.Size = New System.Drawing.Size(226, 22)
        Me.lblDocs.TabIndex = 12
        Me.lblDocs.TabStop = True
        Me.lblDocs.Text = "Descarregar listas de colocação"
        Me.lblDocs.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PAFuncionalidades
        '
        Me.PAFuncionalidades.Controls.Add(Me.btnNovasCandidaturas)
        Me.PAFuncionalidades.Controls.Add(Me.cmbOpcoes)
        Me.PAFuncionalidades.Controls.Add(Me.cmbOfertas)
        Me.PAFuncionalidades.Controls.Add(Me.txtFiltro)
        Me.PAFuncionalidades.Controls.Add(Me.btnLimpar)
        Me.PAFuncionalidades.Controls.Add(Me.btnFiltro)
        Me.PAFuncionalidades.Dock = Gizmox.WebGUI.Forms.DockStyle.Right
        Me.PAFuncionalidades.Location = New System.Drawing.Point(227, 0)
        Me.PAFuncionalidades.Name = "PAFuncionalidades"
        Me.PAFuncionalidades.Size = New System.Drawing.Size(773, 53)
        Me.PAFuncionalidades.TabIndex = 6
        '
        'cmbOpcoes
        '
        Me.cmbOpcoes.AllowDrag = False
        Me.cmbOpcoes.CustomTemplate = "TemporarioComboBox"
        Me.cmbOpcoes.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
        Me.cmbOpcoes.FormattingEnabled = True
        Me.cmbOpcoes.Items.AddRange(New Object() {"<Opções>", "Importar candidaturas do Portal", "Reclamações", "Lista de candidatos redutores", "Lista de candidatos por oferta", "Lista de candidatos noutros municípios", "Comparador de candidaturas", "Mudança de escola em massa", "Criar candidaturas de continuação"})
        Me.cmbOpcoes.Location = New System.Drawing.Point(539, 29)
        Me.cmbOpcoes.MaxDropDownItems = 9
        Me.cmbOpcoes.Name = "cmbOpcoes"
        Me.cmbOpcoes.Size = New System.Drawing.Size(230, 21)
        Me.cmbOpcoes.TabIndex = 11
        '
        'cmbOfertas
        '
        Me.cmbOfertas.AllowDrag = False
        Me.cmbOfertas.CustomTemplate = "TemporarioComboBox"
        Me.cmbOfertas.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
        Me.cmbOfertas.FormattingEnabled = True
        Me.cmbOfertas.Location = New System.Drawing.Point(4, 29)
        Me.cmbOfertas.Name = "cmbOfertas"
        Me.cmbOfertas.Size = New System.Drawing.Size(526, 21)
        Me.cmbOfertas.TabIndex = 11
        '
        'txtFiltro
        '
        Me.txtFiltro.AllowDrag = False
        Me.txtFiltro.CustomTemplate = "TemporarioTextBox"
        Me.txtFiltro.Location = New System.Drawing.Point(4, 5)
        Me.txtFiltro.Name = "txtFiltro"
        Me.txtFiltro.Size = New System.Drawing.Size(473, 20)
        Me.txtFiltro.TabIndex = 3
        Me.txtFiltro.Text = "Procurar por nome, processo ou N.º ID (se vários itens, separar por espaço)"
        '
        'btnLimpar
        '
        Me.btnLimpar.BackColor = System.Drawing.Color.White
        Me.btnLimpar.CustomTemplate = "BtLimpar"
        Me.btnLimpar.ForeColor = System.Drawing.Color.Blue
        Me.btnLimpar.Location = New System.Drawing.Point(505, 2)
        Me.btnLimpar.Name = "btnLimpar"
        Me.btnLimpar.Size = New System.Drawing.Size(25, 25)
        Me.btnLimpar.TabIndex = 5
        Me.btnLimpar.Text = "Limpar"
        Me.ToolTip1.SetToolTip(Me.btnLimpar, "Limpar campo de pesquisa")
        '
        'btnFiltro
        '
        Me.btnFiltro.BackColor = System.Drawing.Color.White
        Me.btnFiltro.CustomTemplate = "btPesquisar"
        Me.btnFiltro.ForeColor = System.Drawing.Color.Blue
        Me.btnFiltro.Location = New System.Drawing.Point(480, 2)
        Me.btnFiltro.Name = "btnFiltro"
        Me.btnFiltro.Size = New System.Drawing.Size(25, 25)
        Me.btnFiltro.TabIndex = 5
        Me.btnFiltro.Text = "Filtrar"
        Me.ToolTip1.SetToolTip(Me.btnFiltro, "Pesquisar")
        '
        'btnNovasCandidaturas
        '
        Me.btnNovasCandidaturas.CustomTemplate = "BTFlatFundoAzulClaro"
        Me.btnNovasCandidaturas.Location = New System.Drawing.Point(539, 3)
        Me.btnNovasCandidaturas.Name = "btnNovasCandidaturas"
        Me.btnNovasCandidaturas.Size = New System.Drawing.Size(230, 23)
        Me.btnNovasCandidaturas.TabIndex = 13
        Me.btnNovasCandidaturas.Text = "Candidatura manual"
        Me.btnNovasCandidaturas.Visible = False
        '
        'MenuCM
        '
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panel2)
        Me.Size = New System.Drawing.Size(1000, 356)
        Me.Panel1.ResumeLayout(False)
        CType(Me.TabControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.PAFuncionalidades.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmbAno As Gizmox.WebGUI.Forms.ComboBox
    Friend WithEvents Panel1 As Gizmox.WebGUI.Forms.Panel
    Friend WithEvents Panel2 As Gizmox.WebGUI.Forms.Panel
    Friend WithEvents TabControl1 As Gizmox.WebGUI.Forms.TabControl
    Friend WithEvents TabCandidatos As Gizmox.WebGUI.Forms.TabPage
    Friend WithEvents tabAlunosContinuacao As Gizmox.WebGUI.Forms.TabPage
    Friend WithEvents tabAlunoSaida As Gizmox.WebGUI.Forms.TabPage
    Friend WithEvents txtFiltro As Gizmox.WebGUI.Forms.TextBox
    Friend WithEvents btnFiltro As Gizmox.WebGUI.Forms.Button
    Friend WithEvents btnLimpar As Gizmox.WebGUI.Forms.Button
    Friend WithEvents PAFuncionalidades As Gizmox.WebGUI.Forms.Panel
    Friend WithEvents cmbOpcoes As Gizmox.WebGUI.Forms.ComboBox
    Friend WithEvents cmbOfertas As Gizmox.WebGUI.Forms.ComboBox
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Friend WithEvents lblDocs As Gizmox.WebGUI.Forms.LinkLabel
    Friend WithEvents btnNovasCandidaturas As Gizmox.WebGUI.Forms.Button

End Class
