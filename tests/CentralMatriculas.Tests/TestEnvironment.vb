Imports InovarMais.Core

' The tests share one database and one central server replacement (both started by scripts/test.sh):
' they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Rows the tests make in the database, the values as @v0, @v1...</summary>
Public Module Db

    ''' <summary>Inserts a row; answers its first column (the key).</summary>
    Public Function Insert(text As String, ParamArray values As Object()) As Integer
        Return Exec(text & " returning *", values).Rows(0)(0)
    End Function

    Public Function Exec(text As String, ParamArray values As Object()) As DataTable
        Return SQL.Q(SQL.Base.InovarSisoDal, text, values.Select(Function(v, i) SQL.Parameter("v" & i, v)).ToArray())
    End Function
End Module

''' <summary>The central server replacement's data folder (CENTRAL_DATA), which it reads again on every request.</summary>
Public Module Central

    Public ReadOnly Property Pasta As String
        Get
            Return Environment.GetEnvironmentVariable("CENTRAL_DATA")
        End Get
    End Property

    ''' <summary>Runs the action with the school record's central address at a closed local port.</summary>
    Public Sub Inacessivel(acao As Action)
        Dim url = Db.Exec("select endpointcentralmatriculas from escola where pk_escola = 1").Rows(0)(0)
        Db.Exec("update escola set endpointcentralmatriculas = 'http://127.0.0.1:9/' where pk_escola = 1")
        SharedFunctions.ForceRefresh()
        Try
            acao()
        Finally
            Db.Exec("update escola set endpointcentralmatriculas = @v0 where pk_escola = 1", url)
            SharedFunctions.ForceRefresh()
        End Try
    End Sub

    ''' <summary>Forgets every application, complaint and log the central holds.</summary>
    Public Sub Limpa()
        IO.File.Delete(IO.Path.Combine(Pasta, "dados.json"))
    End Sub
End Module

''' <summary>The program's windows the tests open.</summary>
Public Module Janelas

    Public Sub FechaTodas()
        For Each f In System.Windows.Forms.Application.OpenForms.Cast(Of System.Windows.Forms.Form).ToList()
            f.Close()
        Next
        System.Windows.Forms.Application.DoEvents()
    End Sub
End Module
