Namespace EnsinoBasico

    ''' <summary>Data sets a host preloads for a report before printing it.</summary>
    Public Enum ReportDataNeeded
        DadosAluno
        DadosEncarregado
        DadosEscola
    End Enum

    ''' <summary>A report button: prints a report and keeps the rendered file.</summary>
    Public Interface IAmReportButton
        ReadOnly Property PDF As Byte()
        ReadOnly Property NomeExtensoRelatorio As String
        ReadOnly Property NomeReduzidoRelatorio As String
        ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean)
        Sub Print(send As Boolean)
    End Interface

End Namespace
