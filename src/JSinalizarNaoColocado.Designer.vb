<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JSinalizarNaoColocado
    Inherits InovarMais.Core.Web.FormBase

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Exigido pelo Criador de Formulários do Windows
    Private components As System.ComponentModel.IContainer

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ckbNaoColocado = New Gizmox.WebGUI.Forms.CheckBox()
        Me.btnGuardar = New Gizmox.WebGUI.Forms.Button()
        Me.Label1 = New Gizmox.WebGUI.Forms.Label()
        Me.SuspendLayout()
        '
        'ckbNaoColocado
        '
        Me.ckbNaoColocado.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Left), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.ckbNaoColocado.AutoSize = True
        Me.ckbNaoColocado.CustomTemplate = "TemporarioCheckBox"
        Me.ckbNaoColocado.Location = New System.Drawing.Point(12, 55)
        Me.ckbNaoColocado.Name = "ckbNaoColocado"
        Me.ckbNaoColocado.Size = New System.Drawing.Size(191, 17)
        Me.ckbNaoColocado.TabIndex = 0
        Me.ckbNaoColocado.Text = "Sinalizar opção como não colocado"
        '
        'btnGuardar
        '
        Me.btnGuardar.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.btnGuardar.CustomTemplate = "BTFlatFundoVermelho"
        Me.btnGuardar.Location = New System.Drawing.Point(295, 51)
        Me.btnGuardar.Name = "btnGuardar"
        Me.btnGuardar.Size = New System.Drawing.Size(167, 23)
        Me.btnGuardar.TabIndex = 35
        Me.btnGuardar.Text = "Guardar"
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.DarkRed
        Me.Label1.Location = New System.Drawing.Point(9, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(453, 41)
        Me.Label1.TabIndex = 36
        Me.Label1.Text = "Ao fazer esta sinalização informa a central que o candidato não foi colocado nest" & _
    "a opção, o que a fará ponderar as preferências seguintes."
        '
        'JSinalizarNaoColocado
        '
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnGuardar)
        Me.Controls.Add(Me.ckbNaoColocado)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.FixedToolWindow
        Me.Size = New System.Drawing.Size(471, 83)
        Me.Text = "Sinalizar aluno como não colocado na opção"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ckbNaoColocado As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents btnGuardar As Gizmox.WebGUI.Forms.Button
    Friend WithEvents Label1 As Gizmox.WebGUI.Forms.Label
End Class
