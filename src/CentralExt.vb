' Extension that adds the central API key, grouping code and municipality code headers to a
' RestRequest, each read through SharedFunctions, which loads them on first use.
Imports RestSharp


Public Module CentralExt

    <System.Runtime.CompilerServices.Extension()>
    Public Sub AddCentralHeaders(ByVal request As RestRequest)

        request.AddHeader("apikey", SharedFunctions.GetApiKeyCentral())
        request.AddHeader("codigoagrupamento", SharedFunctions.GetCodAgrupamento().Tostring())
        request.AddHeader("codigomunicipio", SharedFunctions.GetCodMunicipio().ToString())
    End Sub
End Module
