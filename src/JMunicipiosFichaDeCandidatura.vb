' Declares the controls, an event and the per-instance state of a FormBase-derived form: check
' boxes, labels, grid text columns, file dialogs, a link label, a panel and buttons, plus Boolean
' flags and a file name paired with a byte array. The constructor runs InitializeComponent before
' anything else so the controls exist before any handler uses them, and Dispose releases the
' component container before handing off to the base form.
Imports InovarSisoDal
Imports InovarDal
Imports Gizmox.WebGUI.Forms
Imports Relatorios.Alunos
Imports InovarSisoDal.CentralCandidaturas
Imports InovarServices.CentralCandidaturas.Commons
Imports InovarServices.CentralCandidaturas.Interfaces
Imports InovarServices.CentralCandidaturas
Imports InovarMais.Core.Extencoes
Imports ManageExcel
Imports InovarAlunos.Commons
Imports System.Data.SqlClient
Imports InovarDal.Sso
Imports Telerik.Reporting
Imports InovarMais.Core.Web

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class JMunicipiosFichaDeCandidatura
    Inherits InovarMais.Core.Web.FormBase

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' components can be Nothing, so this check avoids a null call; when disposing is False,
        ' managed objects are left alone.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' Runs whether or not the container was disposed, so the base form always releases its own
        ' resources.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ckbExcluirDaSeriacao As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents lblAvisoAdiamento As Gizmox.WebGUI.Forms.Label
    Friend WithEvents ckbTardia As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents dgtIPSS As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgtIrmaos As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgtREE As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgtEEE As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgtRA As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgtPS As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Label18 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents txtIDMatricula As Gizmox.WebGUI.Forms.TextBox
    Friend WithEvents OpenFileDialog1 As Gizmox.WebGUI.Forms.OpenFileDialog
    Friend WithEvents lblRTP As Gizmox.WebGUI.Forms.LinkLabel
    Friend WithEvents OpenFileDialog3 As Gizmox.WebGUI.Forms.OpenFileDialog
    Friend WithEvents pnlAnotacao As Gizmox.WebGUI.Forms.Panel
    Friend WithEvents btCondicional As Gizmox.WebGUI.Forms.Button
    Friend WithEvents btCondicionalSecundario As Gizmox.WebGUI.Forms.Button
    Friend WithEvents Label19 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents txtContactos As Gizmox.WebGUI.Forms.TextBox
    Friend WithEvents lblTemNEE As Gizmox.WebGUI.Forms.Label
    Friend WithEvents ckbMilitar As Gizmox.WebGUI.Forms.CheckBox

    Dim dirtyWarning As New EnsinoBasico.WarningOnDirty

    ''' <summary>
    ''' Raised to notify whichever handlers the owner attaches.
    ''' </summary>
    Public Event AtualizaCandidatura As AtualizaCandidaturaEventHandler

    ''' <summary>
    ''' Public so the owner can set it after construction; it is False until then.
    ''' </summary>
    Public CentralPermiteEdicao As Boolean = False
    Dim EditaCamposExtra As Boolean = False
    Dim EditaRPT As Boolean = False
    Dim nomeFicheiroRTP As String = ""
    ''' <summary>
    ''' Nothing until a byte array is assigned, so code reading it must check for Nothing first.
    ''' </summary>
    Dim ficheiroRTP As Byte() = Nothing

    ''' <summary>
    ''' Not initialized here, so it stays Nothing until assigned.
    ''' </summary>
    Private Utilizador As String

    Public Sub New()
        InitializeComponent()
    End Sub
End Class
