<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctrlAnotacao
    Inherits InovarMais.Core.Web.UserControlBase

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
        Me.btnGuardar = New Gizmox.WebGUI.Forms.Button()
        Me.txtAnotacao = New Gizmox.WebGUI.Forms.TextBox()
        Me.Label1 = New Gizmox.WebGUI.Forms.Label()
        Me.SuspendLayout()
        '
        'btnGuardar
        '
        Me.btnGuardar.CustomTemplate = "BTFlatFundoVermelho"
        Me.btnGuardar.Location = New System.Drawing.Point(327, 164)
        Me.btnGuardar.Name = "btnGuardar"
        Me.btnGuardar.Size = New System.Drawing.Size(117, 23)
        Me.btnGuardar.TabIndex = 35
        Me.btnGuardar.Text = "Guardar"
        '
        'txtAnotacao
        '
        Me.txtAnotacao.AllowDrag = False
        Me.txtAnotacao.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.None
        Me.txtAnotacao.Location = New System.Drawing.Point(3, 26)
        Me.txtAnotacao.Multiline = True
        Me.txtAnotacao.Name = "txtAnotacao"
        Me.txtAnotacao.ScrollBars = Gizmox.WebGUI.Forms.ScrollBars.Vertical
        Me.txtAnotacao.Size = New System.Drawing.Size(441, 134)
        Me.txtAnotacao.TabIndex = 36
        '
        'Label1
        '
        Me.Label1.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.Solid
        Me.Label1.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(0, 0, 0, 1)
        Me.Label1.Dock = Gizmox.WebGUI.Forms.DockStyle.Top
        Me.Label1.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Padding = New Gizmox.WebGUI.Forms.Padding(10, 0, 0, 0)
        Me.Label1.Size = New System.Drawing.Size(447, 23)
        Me.Label1.TabIndex = 37
        Me.Label1.Text = "Anotação"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ctrlAnotacao
        '
        Me.BackColor = System.Drawing.Color.White
        Me.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.Solid
        Me.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtAnotacao)
        Me.Controls.Add(Me.btnGuardar)
        Me.Size = New System.Drawing.Size(447, 192)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents btnGuardar As Gizmox.WebGUI.Forms.Button
    Friend WithEvents txtAnotacao As Gizmox.WebGUI.Forms.TextBox
    Friend WithEvents Label1 As Gizmox.WebGUI.Forms.Label

End Class
