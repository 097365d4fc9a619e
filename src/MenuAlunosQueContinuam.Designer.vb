<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MenuAlunosQueContinuam
    Inherits InovarMais.Core.Web.UserControlBase

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Web Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Web Form Designer
    'It can be modified using the Web Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle5 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Me.DG = New Gizmox.WebGUI.Forms.DataGridView()
        Me.dgtNome = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.dgProcesso = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.dgtDocIdent = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.dgtEscola = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.dgtCurso = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.dgtDiscOpcao = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.dgtPortal = New Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn()
        Me.dgtEditar = New Gizmox.WebGUI.Forms.DataGridViewImageColumn()
        Me.btExcel = New Gizmox.WebGUI.Forms.Button()
        Me.Label6 = New Gizmox.WebGUI.Forms.Label()
        Me.lblAviso = New Gizmox.WebGUI.Forms.Label()
        CType(Me.DG, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DG
        '
        Me.DG.AllowDrag = false
        Me.DG.AllowUserToAddRows = false
        Me.DG.AllowUserToDeleteRows = false
        Me.DG.AllowUserToResizeRows = false
        Me.DG.Anchor = CType((((Gizmox.WebGUI.Forms.AnchorStyles.Top Or Gizmox.WebGUI.Forms.AnchorStyles.Bottom) _
            Or Gizmox.WebGUI.Forms.AnchorStyles.Left) _
            Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.DG.ColumnHeadersHeightSizeMode = Gizmox.WebGUI.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DG.Columns.AddRange(New Gizmox.WebGUI.Forms.DataGridViewColumn() {Me.dgtNome, Me.dgProcesso, Me.dgtDocIdent, Me.dgtEscola, Me.dgtCurso, Me.dgtDiscOpcao, Me.dgtPortal, Me.dgtEditar})
        Me.DG.CustomTemplate = "TemporarioNovoStyle"
        Me.DG.Location = New System.Drawing.Point(9, 35)
        Me.DG.Name = "DG"
        Me.DG.ReadOnly = true
        Me.DG.RowTemplate.DefaultCellStyle.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.DG.SelectionMode = Gizmox.WebGUI.Forms.DataGridViewSelectionMode.FullColumnSelect
        Me.DG.Size = New System.Drawing.Size(982, 306)
        Me.DG.TabIndex = 1
        Me.DG.UseInternalPaging = false
        '
        'dgtNome
        '
        Me.dgtNome.AutoSizeMode = Gizmox.WebGUI.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.dgtNome.HeaderText = "Nome"
        Me.dgtNome.Name = "dgtNome"
        Me.dgtNome.ReadOnly = true
        '
        'dgProcesso
        '
        DataGridViewCellStyle5.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle5.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.dgProcesso.DefaultCellStyle = DataGridViewCellStyle5
        Me.dgProcesso.HeaderText = "Processo"
        Me.dgProcesso.Name = "dgProcesso"
        Me.dgProcesso.ReadOnly = true
        Me.dgProcesso.Width = 60
        '
        'dgtDocIdent
        '
        Me.dgtDocIdent.HeaderText = "N.º ID"
        Me.dgtDocIdent.Name = "dgtDocIdent"
        Me.dgtDocIdent.ReadOnly = true
        Me.dgtDocIdent.Width = 70
        '
        'dgtEscola
        '
        Me.dgtEscola.HeaderText = "1ª Escola"
        Me.dgtEscola.Name = "dgtEscola"
        Me.dgtEscola.ReadOnly = true
        Me.dgtEscola.Width = 185
        '
        'dgtCurso
        '
        Me.dgtCurso.HeaderText = "1º Curso"
        Me.dgtCurso.Name = "dgtCurso"
        Me.dgtCurso.ReadOnly = true
        Me.dgtCurso.Width = 140
        '
        'dgtDiscOpcao
        '
        Me.dgtDiscOpcao.HeaderText = "Disciplina de opção"
        Me.dgtDiscOpcao.Name = "dgtDiscOpcao"
        Me.dgtDiscOpcao.ReadOnly = true
        Me.dgtDiscOpcao.Width = 150
        '
        'dgtPortal
        '
        Me.dgtPortal.HeaderText = "P"
        Me.dgtPortal.Name = "dgtPortal"
        Me.dgtPortal.ReadOnly = true
        Me.dgtPortal.SortMode = Gizmox.WebGUI.Forms.DataGridViewColumnSortMode.Automatic
        Me.dgtPortal.ToolTipText = "Candidatura do Portal das Matrículas"
        Me.dgtPortal.Width = 25
        '
        'dgtEditar
        '
        Me.dgtEditar.HeaderText = " "
        Me.dgtEditar.Name = "dgtEditar"
        Me.dgtEditar.ReadOnly = true
        Me.dgtEditar.Width = 30
        '
        'btExcel
        '
        Me.btExcel.BackColor = System.Drawing.Color.White
        Me.btExcel.CustomTemplate = "BtExcel_Style"
        Me.btExcel.ForeColor = System.Drawing.Color.Blue
        Me.btExcel.Location = New System.Drawing.Point(966, 5)
        Me.btExcel.Name = "btExcel"
        Me.btExcel.Size = New System.Drawing.Size(25, 25)
        Me.btExcel.TabIndex = 5
        Me.btExcel.Text = "Limpar"
        Me.btExcel.Visible = false
        '
        'Label6
        '
        Me.Label6.AutoSize = true
        Me.Label6.CustomTemplate = "TemporarioLegendas"
        Me.Label6.Location = New System.Drawing.Point(6, 11)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(38, 13)
        Me.Label6.TabIndex = 8
        Me.Label6.Text = "N.º de alunos: "
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblAviso
        '
        Me.lblAviso.ForeColor = System.Drawing.Color.DarkRed
        Me.lblAviso.Location = New System.Drawing.Point(177, 5)
        Me.lblAviso.Name = "lblAviso"
        Me.lblAviso.Size = New System.Drawing.Size(259, 23)
        Me.lblAviso.TabIndex = 8
        Me.lblAviso.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MenuAlunosQueContinuam
        '
        Me.Controls.Add(Me.lblAviso)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.btExcel)
        Me.Controls.Add(Me.DG)
        Me.Size = New System.Drawing.Size(1000, 350)
        CType(Me.DG, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(false)

End Sub
    Friend WithEvents DG As Gizmox.WebGUI.Forms.DataGridView
    Friend WithEvents dgtNome As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgProcesso As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgtDocIdent As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgtEscola As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgtCurso As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgtDiscOpcao As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgtPortal As Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents btExcel As Gizmox.WebGUI.Forms.Button
    Friend WithEvents Label6 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents dgtEditar As Gizmox.WebGUI.Forms.DataGridViewImageColumn
    Friend WithEvents lblAviso As Gizmox.WebGUI.Forms.Label
End Class
