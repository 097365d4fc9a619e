<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JReclamacao
   Inherits InovarMais.Core.Web.FormBase

   'Form overrides dispose to clean up the component list.
   <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
      If disposing AndAlso components IsNot Nothing Then components.Dispose()
      MyBase.Dispose(disposing)
   End Sub

   'Required by the Gizmox Forms Designer
   Private components As System.ComponentModel.IContainer

   'Required by the Gizmox Forms Designer (note: may be modified using the Gizmox Forms Designer).  
   'Do not modify using the code editor.
   <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
      Dim DataGridViewCellStyle1 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
      Dim DataGridViewCellStyle2 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
      Dim DataGridViewCellStyle3 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
      Me.dg = New Gizmox.WebGUI.Forms.DataGridView()
      Me.colData = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
      Me.colNomeAluno = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
      Me.colMorada = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
      Me.colEscola = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
      Me.DataGridViewTextBoxColumn1 = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
      Me.Label2 = New Gizmox.WebGUI.Forms.Label()
      Me.colAceitar = New Gizmox.WebGUI.Forms.DataGridViewLinkColumn()
      Me.colManter = New Gizmox.WebGUI.Forms.DataGridViewLinkColumn()
      Me.colConsultar = New Gizmox.WebGUI.Forms.DataGridViewLinkColumn()
      CType(Me.dg, System.ComponentModel.ISupportInitialize).BeginInit()
      Me.SuspendLayout()
      '
      'dg
      '
      Me.dg.AllowDrag = False
      Me.dg.AllowUserToAddRows = False
      Me.dg.AllowUserToDeleteRows = False
      Me.dg.Anchor = CType((((Gizmox.WebGUI.Forms.AnchorStyles.Top _
            Or Gizmox.WebGUI.Forms.AnchorStyles.Bottom) _
            Or Gizmox.WebGUI.Forms.AnchorStyles.Left) _
            Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
      Me.dg.ColumnHeadersHeightSizeMode = Gizmox.WebGUI.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
      Me.dg.Columns.AddRange(New Gizmox.WebGUI.Forms.DataGridViewColumn() {Me.colData, Me.colNomeAluno, Me.colMorada, Me.colEscola, Me.colAceitar, Me.colManter, Me.colConsultar, Me.DataGridViewTextBoxColumn1})
      Me.dg.CustomTemplate = "TemporarioNovoStyle"
      Me.dg.Location = New System.Drawing.Point(9, 35)
      Me.dg.Name = "dg"
      Me.dg.RowTemplate.DefaultCellStyle.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
      Me.dg.Size = New System.Drawing.Size(884, 348)
      Me.dg.TabIndex = 0
      '
      'colData
      '
      Me.colData.HeaderText = "Data"
      Me.colData.Name = "colData"
      Me.colData.ReadOnly = True
      Me.colData.Width = 80
      '
      'colNomeAluno
      '
      Me.colNomeAluno.HeaderText = "Aluno"
      Me.colNomeAluno.Name = "colNomeAluno"
      Me.colNomeAluno.ReadOnly = True
      Me.colNomeAluno.Width = 200
      '
      'colMorada
      '
      Me.colMorada.HeaderText = "Morada que reclama"
      Me.colMorada.Name = "colMorada"
      Me.colMorada.ReadOnly = True
      Me.colMorada.Width = 200
      '
      'colEscola
      '
      Me.colEscola.HeaderText = "Escola que reclama"
      Me.colEscola.Name = "colEscola"
      Me.colEscola.ReadOnly = True
      Me.colEscola.Width = 200
      '
      'DataGridViewTextBoxColumn1
      '
      Me.DataGridViewTextBoxColumn1.HeaderText = " "
      Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
      Me.DataGridViewTextBoxColumn1.Width = 25
      '
      'Label2
      '
      Me.Label2.AutoSize = True
      Me.Label2.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.Label2.ForeColor = System.Drawing.Color.Maroon
      Me.Label2.Location = New System.Drawing.Point(7, 9)
      Me.Label2.Name = "Label2"
      Me.Label2.Size = New System.Drawing.Size(371, 13)
      Me.Label2.TabIndex = 1
      Me.Label2.Text = "Todas estas observações são visíveis à gestão municipal da central de matrículas"
      '
      'colAceitar
      '
      Me.colAceitar.ActiveLinkColor = System.Drawing.Color.Empty
      Me.colAceitar.ClientMode = False
      DataGridViewCellStyle1.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleCenter
      DataGridViewCellStyle1.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
      Me.colAceitar.DefaultCellStyle = DataGridViewCellStyle1
      Me.colAceitar.HeaderText = " "
      Me.colAceitar.LinkColor = System.Drawing.Color.Empty
      Me.colAceitar.Name = "colAceitar"
      Me.colAceitar.TrackVisitedState = False
      Me.colAceitar.Url = ""
      Me.colAceitar.VisitedLinkColor = System.Drawing.Color.Empty
      Me.colAceitar.Width = 50
      '
      'colManter
      '
      Me.colManter.ActiveLinkColor = System.Drawing.Color.Empty
      Me.colManter.ClientMode = False
      DataGridViewCellStyle2.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleCenter
      DataGridViewCellStyle2.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
      Me.colManter.DefaultCellStyle = DataGridViewCellStyle2
      Me.colManter.HeaderText = " "
      Me.colManter.LinkColor = System.Drawing.Color.Empty
      Me.colManter.Name = "colManter"
      Me.colManter.TrackVisitedState = False
      Me.colManter.Url = ""
      Me.colManter.VisitedLinkColor = System.Drawing.Color.Empty
      Me.colManter.Width = 60
      '
      'colConsultar
      '
      Me.colConsultar.ActiveLinkColor = System.Drawing.Color.Empty
      Me.colConsultar.ClientMode = False
      DataGridViewCellStyle3.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleCenter
      DataGridViewCellStyle3.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
      Me.colConsultar.DefaultCellStyle = DataGridViewCellStyle3
      Me.colConsultar.HeaderText = " "
      Me.colConsultar.LinkColor = System.Drawing.Color.Empty
      Me.colConsultar.Name = "colConsultar"
      Me.colConsultar.TrackVisitedState = False
      Me.colConsultar.Url = ""
      Me.colConsultar.VisitedLinkColor = System.Drawing.Color.Empty
      Me.colConsultar.Width = 70
      '
      'JReclamacao
      '
      Me.Controls.Add(Me.Label2)
      Me.Controls.Add(Me.dg)
      Me.CustomTemplate = "PopUpMove"
      Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.Sizable
      Me.Size = New System.Drawing.Size(902, 392)
      Me.Text = "Gestão de conflitos em área de influência: lista de candidaturas com conflitos s" & _
          "inalizados"
      CType(Me.dg, System.ComponentModel.ISupportInitialize).EndInit()
      Me.ResumeLayout(False)

   End Sub

   Friend WithEvents dg As Gizmox.WebGUI.Forms.DataGridView
   Friend WithEvents colData As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
   Friend WithEvents colNomeAluno As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
   Friend WithEvents colMorada As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
   Friend WithEvents colEscola As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
   Friend WithEvents DataGridViewTextBoxColumn1 As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
   Friend WithEvents Label2 As Gizmox.WebGUI.Forms.Label
   Friend WithEvents colAceitar As Gizmox.WebGUI.Forms.DataGridViewLinkColumn
   Friend WithEvents colManter As Gizmox.WebGUI.Forms.DataGridViewLinkColumn
   Friend WithEvents colConsultar As Gizmox.WebGUI.Forms.DataGridViewLinkColumn
End Class
