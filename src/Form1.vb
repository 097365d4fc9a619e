' Sets up the host form. On load, it first registers a connection string for each database item
' with the SQL helper and sets the TLS protocols used by outgoing .NET connections. It then
' creates a MenuCM control with fixed arguments and docks it on the left edge. This order means
' the connection strings are in place before the menu is populated.
Imports EnsinoBasico
Imports InovarDal.SubSonicHelper.ConnString
Imports InovarMais.Core
Imports InovarMais.Core.Shared
Imports InovarSisoDal.CentralCandidaturas

Public Class Form1

    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' This runs first so the database connections and protocol settings exist when the menu is
        ' built below.
        SetConnectionString()

        Dim myCtrlMenu As New MenuCM With {.Dock = Gizmox.WebGUI.Forms.DockStyle.Left}
        myCtrlMenu.PopulateForm(1, 1105, 2025, 172261, False, "asdasd")
        Me.Controls.Add(myCtrlMenu)
    End Sub

    Private Sub SetConnectionString()

        ' Ten databases take their strings from the SubSonic provider helpers, while the users
        ' database takes its string from the configuration.
        SQL.SetConnectionString(BdItem.sase, SubsonicProviderHelpers.Sase)
        SQL.SetConnectionString(BdItem.efa, SubsonicProviderHelpers.Efa)
        SQL.SetConnectionString(BdItem.fmodulares, SubsonicProviderHelpers.FModulares)
        SQL.SetConnectionString(BdItem.ident, SubsonicProviderHelpers.Ident)
        SQL.SetConnectionString(BdItem.Imagens, SubsonicProviderHelpers.Imagens)
        SQL.SetConnectionString(BdItem.misi, SubsonicProviderHelpers.Misi)
        SQL.SetConnectionString(BdItem.Pessoal, SubsonicProviderHelpers.Pessoal)
        SQL.SetConnectionString(BdItem.Profissional, SubsonicProviderHelpers.Profissional)
        SQL.SetConnectionString(BdItem.Recorrente, SubsonicProviderHelpers.Recorrente)
        SQL.SetConnectionString(BdItem.basico, SubsonicProviderHelpers.Basico)
        SQL.SetConnectionString(BdItem.utilizadores, Vars.Config.UtilizadoresCnnStr)
        Try

            ' The setting is process-wide. If the combination that includes TLS 1.3 throws, the
            ' fallback sets only TLS 1.1 and 1.2, and a failure there is ignored.
            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls13 Or System.Net.SecurityProtocolType.Tls12 Or
    System.Net.SecurityProtocolType.Tls11
        Catch ex As Exception
            Try

                System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls11 Or System.Net.SecurityProtocolType.Tls12
            Catch
            End Try
        End Try
    End Sub
End Class
