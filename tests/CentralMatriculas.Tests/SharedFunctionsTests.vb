Imports CentralMatriculas.Tests.Escolaridade
Imports System.Configuration
Imports System.Reflection

' SharedFunctions: the rules that need no central server, and DTAlunosDoNivel's branches on enrolments the
' test inserts in the year before the central's.
Public Class SharedFunctionsTests

    ''' <summary>
    ''' Sets the appSetting forcarAnoCentral in the configuration Mono's ConfigurationManager holds (it builds
    ''' AppSettings from it on every read) and reloads the school data.
    ''' </summary>
    Private Shared Sub ForcarAnoCentral(valor As String)
        Dim sistema = GetType(ConfigurationManager).GetField("configSystem", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
        Dim cfg = CType(sistema.GetType().GetProperty("Configuration", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(sistema), Configuration)
        cfg.AppSettings.Settings("forcarAnoCentral").Value = valor
        SharedFunctions.ForceRefresh()
    End Sub

    <Fact>
    Public Sub AnoLetivoCentral_DefinicaoNumericaSenaoOAnoCorrente()
        Try
            ForcarAnoCentral("2031")
            Assert.Equal(2031, SharedFunctions.GetAnoLetivoCentral())
            ForcarAnoCentral("dois mil")
            Assert.Equal(Now.Year, SharedFunctions.GetAnoLetivoCentral())
        Finally
            ForcarAnoCentral("")
        End Try
    End Sub

    <Fact>
    Public Sub ProcessoOculto_SoOsNifsOcultadosEListaAgrupamentosNova()
        Assert.False(SharedFunctions.ProcessoOculto("CC 90000001"))
        SharedFunctions.OcultarProcessoAoNIF("CC 90000001")
        Assert.True(SharedFunctions.ProcessoOculto("CC 90000001"))
        Assert.False(SharedFunctions.ProcessoOculto("CC 90000002"))
        ' A caller that changes the list does not change the next caller's.
        SharedFunctions.ListaAgrupamentos().Remove(172261)
        Assert.Contains(172261, SharedFunctions.ListaAgrupamentos())
    End Sub

    <Fact>
    Public Sub DTAlunosDoNivel_Ramos()
        Dim ano = SharedFunctions.GetAnoLetivoCentral() - 1
        Dim p = New Dictionary(Of String, Integer)
        For Each m In {("14 aprovado", 14, 1, "Aprovado", ano), ("13 transita", 13, 1, "Transita", ano), ("15 anulada", 15, 3, "Aprovado", ano),
                       ("14 outro ano", 14, 1, "Aprovado", ano - 1), ("4", 4, 1, Nothing, ano), ("2 situacao 2", 2, 2, Nothing, ano),
                       ("5 retido", 5, 1, "Não transita", ano), ("5 transita", 5, 1, "transita", ano),
                       ("9 transita", 9, 1, "TRANSITA", ano), ("9 retido", 9, 1, "Retido", ano),
                       ("10 retido", 10, 1, "Retido", ano), ("10 concluiu", 10, 1, "Concluiu", ano)}
            p(m.Item1) = Aluno(m.Item1)
            Matricula(p(m.Item1), m.Item5, m.Item2, transita:=m.Item4, situacao:=m.Item3)
        Next
        Dim esperado = Function(nomes As String()) nomes.Select(Function(n) p(n)).OrderBy(Function(a) a).ToArray()

        ' 10.º-12.º: this level and the one below, whatever the outcome.
        Assert.Equal(esperado({"14 aprovado"}), AlunosEntre(SharedFunctions.DTAlunosDoNivel(15), p.Values))
        ' 1.º ano: every pre-school level, and 1.º ano pupils who did not pass.
        Assert.Equal(esperado({"4", "2 situacao 2", "5 retido"}), AlunosEntre(SharedFunctions.DTAlunosDoNivel(5), p.Values))
        ' Pre-school: levels 1-4, without situation 2.
        Assert.Equal(esperado({"4"}), AlunosEntre(SharedFunctions.DTAlunosDoNivel(3), p.Values))
        ' Other years: who passed the year below, and who did not pass this one.
        Assert.Equal(esperado({"9 transita", "10 retido"}), AlunosEntre(SharedFunctions.DTAlunosDoNivel(10), p.Values))
    End Sub
End Class
