<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JCandidaturasMudancaCurso
    Inherits InovarMais.Core.Web.FormBase

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New Gizmox.WebGUI.Forms.Label()
        Me.Label2 = New Gizmox.WebGUI.Forms.Label()
        Me.Label3 = New Gizmox.WebGUI.Forms.Label()
        Me.Label4 = New Gizmox.WebGUI.Forms.Label()
        Me.txtProcesso = New Gizmox.WebGUI.Forms.TextBox()
        Me.txtNome = New Gizmox.WebGUI.Forms.TextBox()
        Me.cmbcurso = New Gizmox.WebGUI.Forms.ComboBox()
        Me.btnProcurar = New Gizmox.WebGUI.Forms.Button()
        Me.btnGuardar = New Gizmox.WebGUI.Forms.Button()
        Me.dg = New Gizmox.WebGUI.Forms.DataGridView()
        Me.colDisciplina = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.colSel = New Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn()
        Me.Label5 = New Gizmox.WebGUI.Forms.Label()
        Me.txtNrID = New Gizmox.WebGUI.Forms.TextBox()
        Me.Label6 = New Gizmox.WebGUI.Forms.Label()
        Me.cmbEscolas = New Gizmox.WebGUI.Forms.ComboBox()
        CType(Me.dg, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.CustomTemplate = "TemporarioLegendas"
        Me.Label1.Location = New System.Drawing.Point(72, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(38, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Processo"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.CustomTemplate = "TemporarioLegendas"
        Me.Label2.Location = New System.Drawing.Point(44, 41)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(38, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Nome do aluno"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.CustomTemplate = "TemporarioLegendas"
        Me.Label3.Location = New System.Drawing.Point(87, 92)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(38, 13)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Curso"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.CustomTemplate = "TemporarioLegendas"
        Me.Label4.Location = New System.Drawing.Point(67, 152)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(38, 13)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Disciplinas"
        '
        'txtProcesso
        '
        Me.txtProcesso.AllowDrag = False
        Me.txtProcesso.CustomTemplate = "TemporarioTextBox"
        Me.txtProcesso.Location = New System.Drawing.Point(142, 11)
        Me.txtProcesso.Name = "txtProcesso"
        Me.txtProcesso.Size = New System.Drawing.Size(100, 20)
        Me.txtProcesso.TabIndex = 1
        '
        'txtNome
        '
        Me.txtNome.AllowDrag = False
        Me.txtNome.CustomTemplate = "TemporarioTextBox"
        Me.txtNome.Location = New System.Drawing.Point(142, 37)
        Me.txtNome.Name = "txtNome"
        Me.txtNome.ReadOnly = True
        Me.txtNome.Size = New System.Drawing.Size(430, 20)
        Me.txtNome.TabIndex = 1
        '
        'cmbcurso
        '
        Me.cmbcurso.AllowDrag = False
        Me.cmbcurso.CustomTemplate = "TemporarioComboBox"
        Me.cmbcurso.FormattingEnabled = True
        Me.cmbcurso.Location = New System.Drawing.Point(142, 88)
        Me.cmbcurso.Name = "cmbcurso"
        Me.cmbcurso.Size = New System.Drawing.Size(430, 21)
        Me.cmbcurso.TabIndex = 2
        '
        'btnProcurar
        '
        Me.btnProcurar.CustomTemplate = "PesquisarCEdu"
        Me.btnProcurar.Location = New System.Drawing.Point(245, 11)
        Me.btnProcurar.Name = "btnProcurar"
        Me.btnProcurar.Size = New System.Drawing.Size(20, 20)
        Me.btnProcurar.TabIndex = 4
        Me.btnProcurar.Text = "Procurar"
        '
        'btnGuardar
        '
        Me.btnGuardar.CustomTemplate = "BTFlatFundoVermelho"
        Me.btnGuardar.Location = New System.Drawing.Point(460, 291)
        Me.btnGuardar.Name = "btnGuardar"
        Me.btnGuardar.Size = New System.Drawing.Size(112, 23)
        Me.btnGuardar.TabIndex = 4
        Me.btnGuardar.Text = "Enviar candidatura"
        '
        'dg
        '
        Me.dg.AllowDrag = False
        Me.dg.AllowUserToAddRows = False
        Me.dg.AllowUserToDeleteRows = False
        Me.dg.AllowUserToOrderColumns = True
        Me.dg.AllowUserToResizeColumns = False
        Me.dg.AllowUserToResizeRows = False
        Me.dg.ColumnHeadersHeightSizeMode = Gizmox.WebGUI.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dg.Columns.AddRange(New Gizmox.WebGUI.Forms.DataGridViewColumn() {Me.colDisciplina, Me.colSel})
        Me.dg.CustomTemplate = "TemporarioNovoStyle"
        Me.dg.Location = New System.Drawing.Point(142, 146)
        Me.dg.Name = "dg"
        Me.dg.RowTemplate.DefaultCellStyle.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.dg.Size = New System.Drawing.Size(430, 137)
        Me.dg.TabIndex = 5
        '
        'colDisciplina
        '
        Me.colDisciplina.AutoSizeMode = Gizmox.WebGUI.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colDisciplina.HeaderText = "Disciplina"
        Me.colDisciplina.Name = "colDisciplina"
        Me.colDisciplina.ReadOnly = True
        '
        'colSel
        '
        Me.colSel.HeaderText = " "
        Me.colSel.Name = "colSel"
        Me.colSel.Width = 25
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.CustomTemplate = "TemporarioLegendas"
        Me.Label5.Location = New System.Drawing.Point(85, 118)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(38, 13)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "Escola"
        '
        'txtNrID
        '
        Me.txtNrID.AllowDrag = False
        Me.txtNrID.CustomTemplate = "TemporarioTextBox"
        Me.txtNrID.Location = New System.Drawing.Point(142, 63)
        Me.txtNrID.Name = "txtNrID"
        Me.txtNrID.ReadOnly = True
        Me.txtNrID.Size = New System.Drawing.Size(160, 20)
        Me.txtNrID.TabIndex = 1
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.CustomTemplate = "TemporarioLegendas"
        Me.Label6.Location = New System.Drawing.Point(6, 66)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(38, 13)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "Número de identicação"
        '
        'cmbEscolas
        '
        Me.cmbEscolas.AllowDrag = False
        Me.cmbEscolas.CustomTemplate = "TemporarioComboBox"
        Me.cmbEscolas.FormattingEnabled = True
        Me.cmbEscolas.Location = New System.Drawing.Point(142, 115)
        Me.cmbEscolas.Name = "cmbEscolas"
        Me.cmbEscolas.Size = New System.Drawing.Size(430, 21)
        Me.cmbEscolas.TabIndex = 2
        '
        'JCandidaturasMudancaCurso
        '
        Me.Controls.Add(Me.cmbEscolas)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.txtNrID)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.dg)
        Me.Controls.Add(Me.btnGuardar)
        Me.Controls.Add(Me.btnProcurar)
        Me.Controls.Add(Me.cmbcurso)
        Me.Controls.Add(Me.txtNome)
        Me.Controls.Add(Me.txtProcesso)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.Sizable
        Me.Size = New System.Drawing.Size(584, 324)
        Me.Text = "Inserção manual de mudança de curso"
        CType(Me.dg, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Label1 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents Label2 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents Label3 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents Label4 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents txtProcesso As Gizmox.WebGUI.Forms.TextBox
    Friend WithEvents txtNome As Gizmox.WebGUI.Forms.TextBox
    Friend WithEvents cmbcurso As Gizmox.WebGUI.Forms.ComboBox
    Friend WithEvents btnProcurar As Gizmox.WebGUI.Forms.Button
    Friend WithEvents btnGuardar As Gizmox.WebGUI.Forms.Button
    Friend WithEvents dg As Gizmox.WebGUI.Forms.DataGridView
    Friend WithEvents colDisciplina As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colSel As Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Label5 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents txtNrID As Gizmox.WebGUI.Forms.TextBox
    Friend WithEvents Label6 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents cmbEscolas As Gizmox.WebGUI.Forms.ComboBox
End Class
