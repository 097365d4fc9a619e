<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class JMunicipiosInserirEscolaCandidatura
    Inherits InovarMais.Core.Web.FormBase

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.cmbEscola = New Gizmox.WebGUI.Forms.ComboBox()
        Me.Label2 = New Gizmox.WebGUI.Forms.Label()
        Me.Label1 = New Gizmox.WebGUI.Forms.Label()
        Me.cmbAgrupamento = New Gizmox.WebGUI.Forms.ComboBox()
        Me.ckbIPSS = New Gizmox.WebGUI.Forms.CheckBox()
        Me.Label7 = New Gizmox.WebGUI.Forms.Label()
        Me.Label3 = New Gizmox.WebGUI.Forms.Label()
        Me.Label5 = New Gizmox.WebGUI.Forms.Label()
        Me.txtNomeIrmao = New Gizmox.WebGUI.Forms.TextBox()
        Me.btnEnviar = New Gizmox.WebGUI.Forms.Button()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.lblDisciplinas = New Gizmox.WebGUI.Forms.Label()
        Me.ckbPreSelecionado = New Gizmox.WebGUI.Forms.CheckBox()
        Me.GroupBox1 = New Gizmox.WebGUI.Forms.GroupBox()
        Me.ckbELI = New Gizmox.WebGUI.Forms.CheckBox()
        Me.ckbCobreAsOfertas = New Gizmox.WebGUI.Forms.CheckBox()
        Me.grpIrmaos = New Gizmox.WebGUI.Forms.GroupBox()
        Me.Panel1 = New Gizmox.WebGUI.Forms.Panel()
        Me.FlowLayoutPanel1 = New Gizmox.WebGUI.Forms.Panel()
        Me.ckbPre = New Gizmox.WebGUI.Forms.CheckBox()
        Me.ckb9 = New Gizmox.WebGUI.Forms.CheckBox()
        Me.ckb8 = New Gizmox.WebGUI.Forms.CheckBox()
        Me.ckb10 = New Gizmox.WebGUI.Forms.CheckBox()
        Me.ckb7 = New Gizmox.WebGUI.Forms.CheckBox()
        Me.ckb11 = New Gizmox.WebGUI.Forms.CheckBox()
        Me.ckb6 = New Gizmox.WebGUI.Forms.CheckBox()
        Me.ckb12 = New Gizmox.WebGUI.Forms.CheckBox()
        Me.ckb5 = New Gizmox.WebGUI.Forms.CheckBox()
        Me.ckb4 = New Gizmox.WebGUI.Forms.CheckBox()
        Me.ckb3 = New Gizmox.WebGUI.Forms.CheckBox()
        Me.ckb2 = New Gizmox.WebGUI.Forms.CheckBox()
        Me.ckb1 = New Gizmox.WebGUI.Forms.CheckBox()
        Me.btPesquisa = New Gizmox.WebGUI.Forms.Button()
        Me.lblCurso = New Gizmox.WebGUI.Forms.Label()
        Me.Label4 = New Gizmox.WebGUI.Forms.Label()
        Me.Label6 = New Gizmox.WebGUI.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.grpIrmaos.SuspendLayout()
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmbEscola
        '
        Me.cmbEscola.AllowDrag = False
        Me.cmbEscola.CustomTemplate = "TemporarioComboBox"
        Me.cmbEscola.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
        Me.cmbEscola.FormattingEnabled = True
        Me.cmbEscola.Location = New System.Drawing.Point(14, 76)
        Me.cmbEscola.Name = "cmbEscola"
        Me.cmbEscola.Size = New System.Drawing.Size(482, 21)
        Me.cmbEscola.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.CustomTemplate = "TemporarioLegendas"
        Me.Label2.Location = New System.Drawing.Point(11, 57)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(37, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Escola"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.CustomTemplate = "TemporarioLegendas"
        Me.Label1.Location = New System.Drawing.Point(11, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(72, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Agrupamento"
        '
        'cmbAgrupamento
        '
        Me.cmbAgrupamento.AllowDrag = False
        Me.cmbAgrupamento.CustomTemplate = "TemporarioComboBox"
        Me.cmbAgrupamento.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
        Me.cmbAgrupamento.FormattingEnabled = True
        Me.cmbAgrupamento.Location = New System.Drawing.Point(14, 28)
        Me.cmbAgrupamento.Name = "cmbAgrupamento"
        Me.cmbAgrupamento.Size = New System.Drawing.Size(482, 21)
        Me.cmbAgrupamento.TabIndex = 2
        '
        'ckbIPSS
        '
        Me.ckbIPSS.CustomTemplate = "TemporarioCheckBox"
        Me.ckbIPSS.Location = New System.Drawing.Point(11, 178)
        Me.ckbIPSS.Name = "ckbIPSS"
        Me.ckbIPSS.Size = New System.Drawing.Size(333, 17)
        Me.ckbIPSS.TabIndex = 0
        Me.ckbIPSS.Text = "Frequentou IPSS na área de influência da escola"
        Me.ckbIPSS.TextAlign = System.Drawing.ContentAlignment.TopLeft
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(362, 140)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(35, 13)
        Me.Label7.TabIndex = 1
        Me.Label7.Text = "Curso"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.CustomTemplate = "TemporarioLegendas"
        Me.Label3.Location = New System.Drawing.Point(13, 21)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(39, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Nomes"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.CustomTemplate = "TemporarioLegendas"
        Me.Label5.Location = New System.Drawing.Point(13, 69)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(99, 13)
        Me.Label5.TabIndex = 5
        Me.Label5.Text = "Anos frequentados"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtNomeIrmao
        '
        Me.txtNomeIrmao.AllowDrag = False
        Me.txtNomeIrmao.Anchor = CType(((Gizmox.WebGUI.Forms.AnchorStyles.Top Or Gizmox.WebGUI.Forms.AnchorStyles.Left) _
                    Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.txtNomeIrmao.CustomTemplate = "TemporarioTextBox"
        Me.txtNomeIrmao.Enabled = False
        Me.txtNomeIrmao.Location = New System.Drawing.Point(16, 37)
        Me.txtNomeIrmao.Name = "txtNomeIrmao"
        Me.txtNomeIrmao.Size = New System.Drawing.Size(444, 20)
        Me.txtNomeIrmao.TabIndex = 6
        '
        'btnEnviar
        '
        Me.btnEnviar.Anchor = CType(((Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Right) _
                    Or Gizmox.WebGUI.Forms.AnchorStyles.None), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.btnEnviar.BackColor = System.Drawing.Color.White
        Me.btnEnviar.CustomTemplate = "BTFlatFundoVermelho"
        Me.btnEnviar.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnEnviar.Location = New System.Drawing.Point(326, 257)
        Me.btnEnviar.Name = "btnEnviar"
        Me.btnEnviar.Size = New System.Drawing.Size(151, 23)
        Me.btnEnviar.TabIndex = 3
        Me.btnEnviar.Text = "Guardar"
        '
        'lblDisciplinas
        '
        Me.lblDisciplinas.Cursor = Gizmox.WebGUI.Forms.Cursors.Hand
        Me.lblDisciplinas.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.[Regular], System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDisciplinas.Location = New System.Drawing.Point(28, 163)
        Me.lblDisciplinas.Name = "lblDisciplinas"
        Me.lblDisciplinas.Size = New System.Drawing.Size(458, 28)
        Me.lblDisciplinas.TabIndex = 9
        Me.lblDisciplinas.Text = "Label8" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "asd"
        Me.ToolTip1.SetToolTip(Me.lblDisciplinas, "Duplo click para editar")
        '
        'ckbPreSelecionado
        '
        Me.ckbPreSelecionado.AutoSize = True
        Me.ckbPreSelecionado.CustomTemplate = "TemporarioCheckBox"
        Me.ckbPreSelecionado.Location = New System.Drawing.Point(11, 203)
        Me.ckbPreSelecionado.Name = "ckbPreSelecionado"
        Me.ckbPreSelecionado.Size = New System.Drawing.Size(215, 17)
        Me.ckbPreSelecionado.TabIndex = 0
        Me.ckbPreSelecionado.Text = "Aluno pré-selecionado (ensino artístico)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.ckbELI)
        Me.GroupBox1.Controls.Add(Me.ckbCobreAsOfertas)
        Me.GroupBox1.Controls.Add(Me.grpIrmaos)
        Me.GroupBox1.Controls.Add(Me.ckbPreSelecionado)
        Me.GroupBox1.Controls.Add(Me.btnEnviar)
        Me.GroupBox1.Controls.Add(Me.ckbIPSS)
        Me.GroupBox1.CustomTemplate = "TemporarioTitulo"
        Me.GroupBox1.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.GroupBox1.Location = New System.Drawing.Point(9, 197)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(488, 288)
        Me.GroupBox1.TabIndex = 7
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Validações"
        '
        'ckbELI
        '
        Me.ckbELI.CustomTemplate = "TemporarioCheckBox"
        Me.ckbELI.Location = New System.Drawing.Point(11, 256)
        Me.ckbELI.Name = "ckbELI"
        Me.ckbELI.Size = New System.Drawing.Size(303, 17)
        Me.ckbELI.TabIndex = 0
        Me.ckbELI.Text = "Integrável em unidade, não aplicar redução"
        '
        'ckbCobreAsOfertas
        '
        Me.ckbCobreAsOfertas.CustomTemplate = "TemporarioCheckBox"
        Me.ckbCobreAsOfertas.Location = New System.Drawing.Point(11, 231)
        Me.ckbCobreAsOfertas.Name = "ckbCobreAsOfertas"
        Me.ckbCobreAsOfertas.Size = New System.Drawing.Size(303, 17)
        Me.ckbCobreAsOfertas.TabIndex = 0
        Me.ckbCobreAsOfertas.Text = "O candidato aceita as opções disponibilizadas pela escola"
        '
        'grpIrmaos
        '
        Me.grpIrmaos.Controls.Add(Me.Panel1)
        Me.grpIrmaos.Controls.Add(Me.FlowLayoutPanel1)
        Me.grpIrmaos.Controls.Add(Me.btPesquisa)
        Me.grpIrmaos.Controls.Add(Me.Label5)
        Me.grpIrmaos.Controls.Add(Me.Label3)
        Me.grpIrmaos.Controls.Add(Me.txtNomeIrmao)
        Me.grpIrmaos.CustomTemplate = "TemporarioTitulo"
        Me.grpIrmaos.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.grpIrmaos.Location = New System.Drawing.Point(11, 19)
        Me.grpIrmaos.Name = "grpIrmaos"
        Me.grpIrmaos.Size = New System.Drawing.Size(466, 153)
        Me.grpIrmaos.TabIndex = 9
        Me.grpIrmaos.TabStop = False
        Me.grpIrmaos.Text = "Tem irmãos a frequentar o agrupamento selecionado"
        '
        'Panel1
        '
        Me.Panel1.Location = New System.Drawing.Point(3, 21)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(460, 129)
        Me.Panel1.TabIndex = 9
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.Controls.Add(Me.ckbPre)
        Me.FlowLayoutPanel1.Controls.Add(Me.ckb9)
        Me.FlowLayoutPanel1.Controls.Add(Me.ckb8)
        Me.FlowLayoutPanel1.Controls.Add(Me.ckb10)
        Me.FlowLayoutPanel1.Controls.Add(Me.ckb7)
        Me.FlowLayoutPanel1.Controls.Add(Me.ckb11)
        Me.FlowLayoutPanel1.Controls.Add(Me.ckb6)
        Me.FlowLayoutPanel1.Controls.Add(Me.ckb12)
        Me.FlowLayoutPanel1.Controls.Add(Me.ckb5)
        Me.FlowLayoutPanel1.Controls.Add(Me.ckb4)
        Me.FlowLayoutPanel1.Controls.Add(Me.ckb3)
        Me.FlowLayoutPanel1.Controls.Add(Me.ckb2)
        Me.FlowLayoutPanel1.Controls.Add(Me.ckb1)
        Me.FlowLayoutPanel1.Enabled = False
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(117, 61)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(343, 89)
        Me.FlowLayoutPanel1.TabIndex = 7
        '
        'ckbPre
        '
        Me.ckbPre.CustomTemplate = "TemporarioCheckBox"
        Me.ckbPre.Location = New System.Drawing.Point(18, 4)
        Me.ckbPre.Name = "ckbPre"
        Me.ckbPre.Size = New System.Drawing.Size(48, 20)
        Me.ckbPre.TabIndex = 0
        Me.ckbPre.Text = "Pré"
        '
        'ckb9
        '
        Me.ckb9.CustomTemplate = "TemporarioCheckBox"
        Me.ckb9.Location = New System.Drawing.Point(207, 44)
        Me.ckb9.Name = "ckb9"
        Me.ckb9.Size = New System.Drawing.Size(48, 20)
        Me.ckb9.TabIndex = 0
        Me.ckb9.Text = "9.º"
        '
        'ckb8
        '
        Me.ckb8.CustomTemplate = "TemporarioCheckBox"
        Me.ckb8.Location = New System.Drawing.Point(207, 24)
        Me.ckb8.Name = "ckb8"
        Me.ckb8.Size = New System.Drawing.Size(48, 20)
        Me.ckb8.TabIndex = 0
        Me.ckb8.Text = "8.º"
        '
        'ckb10
        '
        Me.ckb10.CustomTemplate = "TemporarioCheckBox"
        Me.ckb10.Location = New System.Drawing.Point(266, 4)
        Me.ckb10.Name = "ckb10"
        Me.ckb10.Size = New System.Drawing.Size(48, 20)
        Me.ckb10.TabIndex = 0
        Me.ckb10.Text = "10.º"
        '
        'ckb7
        '
        Me.ckb7.CustomTemplate = "TemporarioCheckBox"
        Me.ckb7.Location = New System.Drawing.Point(207, 4)
        Me.ckb7.Name = "ckb7"
        Me.ckb7.Size = New System.Drawing.Size(48, 20)
        Me.ckb7.TabIndex = 0
        Me.ckb7.Text = "7.º"
        '
        'ckb11
        '
        Me.ckb11.CustomTemplate = "TemporarioCheckBox"
        Me.ckb11.Location = New System.Drawing.Point(266, 24)
        Me.ckb11.Name = "ckb11"
        Me.ckb11.Size = New System.Drawing.Size(48, 20)
        Me.ckb11.TabIndex = 0
        Me.ckb11.Text = "11.º"
        '
        'ckb6
        '
        Me.ckb6.CustomTemplate = "TemporarioCheckBox"
        Me.ckb6.Location = New System.Drawing.Point(144, 24)
        Me.ckb6.Name = "ckb6"
        Me.ckb6.Size = New System.Drawing.Size(48, 20)
        Me.ckb6.TabIndex = 0
        Me.ckb6.Text = "6.º"
        '
        'ckb12
        '
        Me.ckb12.CustomTemplate = "TemporarioCheckBox"
        Me.ckb12.Location = New System.Drawing.Point(266, 44)
        Me.ckb12.Name = "ckb12"
        Me.ckb12.Size = New System.Drawing.Size(48, 20)
        Me.ckb12.TabIndex = 0
        Me.ckb12.Text = "12.º"
        '
        'ckb5
        '
        Me.ckb5.CustomTemplate = "TemporarioCheckBox"
        Me.ckb5.Location = New System.Drawing.Point(144, 4)
        Me.ckb5.Name = "ckb5"
        Me.ckb5.Size = New System.Drawing.Size(48, 20)
        Me.ckb5.TabIndex = 0
        Me.ckb5.Text = "5.º"
        '
        'ckb4
        '
        Me.ckb4.CustomTemplate = "TemporarioCheckBox"
        Me.ckb4.Location = New System.Drawing.Point(81, 64)
        Me.ckb4.Name = "ckb4"
        Me.ckb4.Size = New System.Drawing.Size(48, 20)
        Me.ckb4.TabIndex = 0
        Me.ckb4.Text = "4.º"
        '
        'ckb3
        '
        Me.ckb3.CustomTemplate = "TemporarioCheckBox"
        Me.ckb3.Location = New System.Drawing.Point(81, 44)
        Me.ckb3.Name = "ckb3"
        Me.ckb3.Size = New System.Drawing.Size(48, 20)
        Me.ckb3.TabIndex = 0
        Me.ckb3.Text = "3.º"
        '
        'ckb2
        '
        Me.ckb2.CustomTemplate = "TemporarioCheckBox"
        Me.ckb2.Location = New System.Drawing.Point(81, 24)
        Me.ckb2.Name = "ckb2"
        Me.ckb2.Size = New System.Drawing.Size(48, 20)
        Me.ckb2.TabIndex = 0
        Me.ckb2.Text = "2.º"
        '
        'ckb1
        '
        Me.ckb1.CustomTemplate = "TemporarioCheckBox"
        Me.ckb1.Location = New System.Drawing.Point(81, 4)
        Me.ckb1.Name = "ckb1"
        Me.ckb1.Size = New System.Drawing.Size(48, 20)
        Me.ckb1.TabIndex = 0
        Me.ckb1.Text = "1.º"
        '
        'btPesquisa
        '
        Me.btPesquisa.CustomTemplate = "btPesquisar"
        Me.btPesquisa.Location = New System.Drawing.Point(437, 12)
        Me.btPesquisa.Name = "btPesquisa"
        Me.btPesquisa.Size = New System.Drawing.Size(23, 23)
        Me.btPesquisa.TabIndex = 8
        Me.btPesquisa.Text = "?"
        '
        'lblCurso
        '
        Me.lblCurso.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.[Regular], System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCurso.Location = New System.Drawing.Point(28, 122)
        Me.lblCurso.Name = "lblCurso"
        Me.lblCurso.Size = New System.Drawing.Size(411, 15)
        Me.lblCurso.TabIndex = 9
        Me.lblCurso.Text = "Label8"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.CustomTemplate = "TemporarioLegendas"
        Me.Label4.Location = New System.Drawing.Point(17, 104)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(39, 13)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = "Curso:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.CustomTemplate = "TemporarioLegendas"
        Me.Label6.Location = New System.Drawing.Point(17, 144)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(61, 13)
        Me.Label6.TabIndex = 1
        Me.Label6.Text = "Disciplinas pretendidas:"
        '
        'JMunicipiosInserirEscolaCandidatura
        '
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Controls.Add(Me.lblDisciplinas)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.lblCurso)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.cmbEscola)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmbAgrupamento)
        Me.CustomTemplate = "PopUpMove"
        Me.Size = New System.Drawing.Size(505, 494)
        Me.Text = "Configurar a candidatura"
        Me.GroupBox1.ResumeLayout(False)
        Me.grpIrmaos.ResumeLayout(False)
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents cmbEscola As Gizmox.WebGUI.Forms.ComboBox
    Friend WithEvents Label2 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents Label1 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents cmbAgrupamento As Gizmox.WebGUI.Forms.ComboBox
    Friend WithEvents Label7 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents ckbIPSS As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents Label3 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents Label5 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents txtNomeIrmao As Gizmox.WebGUI.Forms.TextBox
    Private WithEvents btnEnviar As Gizmox.WebGUI.Forms.Button
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Friend WithEvents ckbPreSelecionado As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents GroupBox1 As Gizmox.WebGUI.Forms.GroupBox
    Friend WithEvents FlowLayoutPanel1 As Gizmox.WebGUI.Forms.Panel
    Friend WithEvents ckb1 As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents ckb2 As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents ckb3 As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents ckb4 As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents ckb5 As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents ckb6 As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents ckb7 As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents ckb8 As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents ckb9 As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents ckb10 As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents ckb11 As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents ckb12 As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents lblCurso As Gizmox.WebGUI.Forms.Label
    Friend WithEvents ckbPre As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents Label4 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents Label6 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents lblDisciplinas As Gizmox.WebGUI.Forms.Label
    Friend WithEvents btPesquisa As Gizmox.WebGUI.Forms.Button
    Friend WithEvents Panel1 As Gizmox.WebGUI.Forms.Panel
    Friend WithEvents ckbCobreAsOfertas As Gizmox.WebGUI.Forms.CheckBox
    Private WithEvents grpIrmaos As Gizmox.WebGUI.Forms.GroupBox
    Friend WithEvents ckbELI As Gizmox.WebGUI.Forms.CheckBox
End Class
