<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JMudancaDeEscolaEmMass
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
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle9 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Me.cmbEscola = New Gizmox.WebGUI.Forms.ComboBox()
        Me.cmbEscolaDestino = New Gizmox.WebGUI.Forms.ComboBox()
        Me.btGuardar = New Gizmox.WebGUI.Forms.Button()
        Me.DG = New Gizmox.WebGUI.Forms.DataGridView()
        Me.ckbSelecionado = New Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn()
        Me.dgtNumIdent = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.dgtNome = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.dgtPreferencia = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.ckbAll = New Gizmox.WebGUI.Forms.CheckBox()
        Me.Label1 = New Gizmox.WebGUI.Forms.Label()
        Me.Label2 = New Gizmox.WebGUI.Forms.Label()
        CType(Me.DG, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmbEscola
        '
        Me.cmbEscola.AllowDrag = False
        Me.cmbEscola.CustomTemplate = "TemporarioComboBox"
        Me.cmbEscola.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
        Me.cmbEscola.FormattingEnabled = True
        Me.cmbEscola.Location = New System.Drawing.Point(106, 10)
        Me.cmbEscola.Name = "cmbEscola"
        Me.cmbEscola.Size = New System.Drawing.Size(507, 21)
        Me.cmbEscola.TabIndex = 0
        '
        'cmbEscolaDestino
        '
        Me.cmbEscolaDestino.AllowDrag = False
        Me.cmbEscolaDestino.CustomTemplate = "TemporarioComboBox"
        Me.cmbEscolaDestino.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
        Me.cmbEscolaDestino.FormattingEnabled = True
        Me.cmbEscolaDestino.Location = New System.Drawing.Point(106, 416)
        Me.cmbEscolaDestino.Name = "cmbEscolaDestino"
        Me.cmbEscolaDestino.Size = New System.Drawing.Size(507, 21)
        Me.cmbEscolaDestino.TabIndex = 1
        '
        'btGuardar
        '
        Me.btGuardar.CustomTemplate = "BTFlatFundoLaranja"
        Me.btGuardar.Location = New System.Drawing.Point(626, 414)
        Me.btGuardar.Name = "btGuardar"
        Me.btGuardar.Size = New System.Drawing.Size(75, 23)
        Me.btGuardar.TabIndex = 2
        Me.btGuardar.Text = "Alterar"
        '
        'DG
        '
        Me.DG.AllowDrag = False
        Me.DG.AllowUserToAddRows = False
        Me.DG.AllowUserToDeleteRows = False
        Me.DG.AllowUserToResizeColumns = False
        Me.DG.AllowUserToResizeRows = False
        Me.DG.ColumnHeadersHeightSizeMode = Gizmox.WebGUI.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DG.Columns.AddRange(New Gizmox.WebGUI.Forms.DataGridViewColumn() {Me.ckbSelecionado, Me.dgtNumIdent, Me.dgtNome, Me.dgtPreferencia})
        Me.DG.CustomTemplate = "TemporarioNovoStyle"
        Me.DG.Location = New System.Drawing.Point(9, 38)
        Me.DG.Name = "DG"
        Me.DG.RowTemplate.DefaultCellStyle.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.DG.Size = New System.Drawing.Size(692, 366)
        Me.DG.TabIndex = 3
        '
        'ckbSelecionado
        '
        Me.ckbSelecionado.HeaderText = " "
        Me.ckbSelecionado.Name = "ckbSelecionado"
        Me.ckbSelecionado.Width = 30
        '
        'dgtNumIdent
        '
        DataGridViewCellStyle9.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle9.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.dgtNumIdent.DefaultCellStyle = DataGridViewCellStyle9
        Me.dgtNumIdent.HeaderText = "N.º identificação"
        Me.dgtNumIdent.Name = "dgtNumIdent"
        Me.dgtNumIdent.Width = 120
        '
        'dgtNome
        '
        Me.dgtNome.AutoSizeMode = Gizmox.WebGUI.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.dgtNome.HeaderText = "Aluno"
        Me.dgtNome.Name = "dgtNome"
        '
        'dgtPreferencia
        '
        DataGridViewCellStyle10.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle10.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.dgtPreferencia.DefaultCellStyle = DataGridViewCellStyle10
        Me.dgtPreferencia.HeaderText = "Pref."
        Me.dgtPreferencia.Name = "dgtPreferencia"
        Me.dgtPreferencia.Width = 50
        '
        'ckbAll
        '
        Me.ckbAll.AutoSize = True
        Me.ckbAll.Location = New System.Drawing.Point(17, 43)
        Me.ckbAll.Name = "ckbAll"
        Me.ckbAll.Size = New System.Drawing.Size(15, 14)
        Me.ckbAll.TabIndex = 4
        '
        'Label1
        '
        Me.Label1.CustomTemplate = "TemporarioLegendas"
        Me.Label1.Location = New System.Drawing.Point(6, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(95, 20)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Escola inicial"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.CustomTemplate = "TemporarioLegendas"
        Me.Label2.Location = New System.Drawing.Point(6, 415)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(95, 20)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Escola destino"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'JMudancaDeEscolaEmMass
        '
        Me.Controls.Add(Me.ckbAll)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.DG)
        Me.Controls.Add(Me.btGuardar)
        Me.Controls.Add(Me.cmbEscolaDestino)
        Me.Controls.Add(Me.cmbEscola)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.Sizable
        Me.Size = New System.Drawing.Size(710, 444)
        Me.Text = "Mudar escola da candidatura em massa"
        CType(Me.DG, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents cmbEscola As Gizmox.WebGUI.Forms.ComboBox
    Friend WithEvents cmbEscolaDestino As Gizmox.WebGUI.Forms.ComboBox
    Friend WithEvents btGuardar As Gizmox.WebGUI.Forms.Button
    Friend WithEvents DG As Gizmox.WebGUI.Forms.DataGridView
    Friend WithEvents ckbSelecionado As Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents dgtNumIdent As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgtNome As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgtPreferencia As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ckbAll As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents Label1 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents Label2 As Gizmox.WebGUI.Forms.Label
End Class
