Imports Gizmox.WebGUI.Forms

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MenuAlunosQueSaem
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
        Me.DG = New Gizmox.WebGUI.Forms.DataGridView()
        Me.dgtNome = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.dgtProcesso = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.dgtNIdent = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.dgtEscola = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.dgtTurma = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.btExcel = New Gizmox.WebGUI.Forms.Button()
        Me.lblNRegistos = New Gizmox.WebGUI.Forms.Label()
        Me.lblAviso = New Gizmox.WebGUI.Forms.Label()
        CType(Me.DG, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DG
        '
        Me.DG.AllowDrag = False
        Me.DG.AllowUserToAddRows = False
        Me.DG.AllowUserToDeleteRows = False
        Me.DG.AllowUserToResizeColumns = False
        Me.DG.AllowUserToResizeRows = False
        Me.DG.Anchor = CType((((Gizmox.WebGUI.Forms.AnchorStyles.Top Or Gizmox.WebGUI.Forms.AnchorStyles.Bottom) _
            Or Gizmox.WebGUI.Forms.AnchorStyles.Left) _
            Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.DG.ColumnHeadersHeightSizeMode = Gizmox.WebGUI.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DG.Columns.AddRange(New Gizmox.WebGUI.Forms.DataGridViewColumn() {Me.dgtNome, Me.dgtProcesso, Me.dgtNIdent, Me.dgtEscola, Me.dgtTurma})
        Me.DG.CustomTemplate = "TemporarioNovoStyle"
        Me.DG.Location = New System.Drawing.Point(9, 36)
        Me.DG.Name = "DG"
        Me.DG.ReadOnly = True
        Me.DG.RowTemplate.DefaultCellStyle.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.DG.Size = New System.Drawing.Size(979, 317)
        Me.DG.TabIndex = 0
        Me.DG.UseInternalPaging = False
        '
        'dgtNome
        '
        Me.dgtNome.AutoSizeMode = Gizmox.WebGUI.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.dgtNome.HeaderText = "Nome"
        Me.dgtNome.Name = "dgtNome"
        Me.dgtNome.ReadOnly = True
        '
        'dgtProcesso
        '
        Me.dgtProcesso.HeaderText = "Processo"
        Me.dgtProcesso.Name = "dgtProcesso"
        Me.dgtProcesso.ReadOnly = True
        '
        'dgtNIdent
        '
        Me.dgtNIdent.HeaderText = "N.º ID"
        Me.dgtNIdent.Name = "dgtNIdent"
        Me.dgtNIdent.ReadOnly = True
        '
        'dgtEscola
        '
        Me.dgtEscola.AutoSizeMode = Gizmox.WebGUI.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.dgtEscola.HeaderText = "Escola"
        Me.dgtEscola.Name = "dgtEscola"
        Me.dgtEscola.ReadOnly = True
        '
        'dgtTurma
        '
        Me.dgtTurma.HeaderText = "Turma"
        Me.dgtTurma.Name = "dgtTurma"
        Me.dgtTurma.ReadOnly = True
        Me.dgtTurma.Width = 150
        '
        'btExcel
        '
        Me.btExcel.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Top Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.btExcel.BackColor = System.Drawing.Color.White
        Me.btExcel.CustomTemplate = "BtExcel_Style"
        Me.btExcel.ForeColor = System.Drawing.Color.Blue
        Me.btExcel.Location = New System.Drawing.Point(963, 6)
        Me.btExcel.Name = "btExcel"
        Me.btExcel.Size = New System.Drawing.Size(25, 25)
        Me.btExcel.TabIndex = 5
        Me.btExcel.Text = "Limpar"
        '
        'lblNRegistos
        '
        Me.lblNRegistos.AutoSize = True
        Me.lblNRegistos.CustomTemplate = "TemporarioLegendas"
        Me.lblNRegistos.Location = New System.Drawing.Point(6, 12)
        Me.lblNRegistos.Name = "lblNRegistos"
        Me.lblNRegistos.Size = New System.Drawing.Size(38, 13)
        Me.lblNRegistos.TabIndex = 8
        Me.lblNRegistos.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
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
        'MenuAlunosQueSaem
        '
        Me.Controls.Add(Me.lblAviso)
        Me.Controls.Add(Me.lblNRegistos)
        Me.Controls.Add(Me.btExcel)
        Me.Controls.Add(Me.DG)
        Me.Size = New System.Drawing.Size(1000, 366)
        CType(Me.DG, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents DG As DataGridView
    Friend WithEvents dgtProcesso As DataGridViewTextBoxColumn
    Friend WithEvents dgtNome As DataGridViewTextBoxColumn
    Friend WithEvents dgtEscola As DataGridViewTextBoxColumn
    Friend WithEvents dgtTurma As DataGridViewTextBoxColumn
    Friend WithEvents btExcel As Button
    Friend WithEvents lblNRegistos As Label
    Friend WithEvents dgtNIdent As DataGridViewTextBoxColumn
    Friend WithEvents lblAviso As Label
End Class
