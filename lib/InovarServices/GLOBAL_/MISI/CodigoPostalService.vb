Imports InovarMais.Core
Imports InovarMais.Core.Extensions.Data
Imports InovarMais.Core.Shared

Namespace InovarServices.GLOBAL_.MISI

    Public Class CodigoPostalService

        ''' <summary>
        ''' A postcode; "0000", "000" and no locality stand for none.
        ''' </summary>
        Public Class CodigoPostal
            Public Property Codigo4Dig As String = "0000"
            Public Property Codigo3Dig As String = "000"
            Public Property Localidade As String = ""
        End Class

        ''' <summary>
        ''' Reads each postcode once for the life of the loader. Id 0 or an unknown id gives the empty
        ''' postcode.
        ''' </summary>
        Public Class CachedLoader
            ''' <summary>
            ''' This cache belongs to one loader instance, so separate loaders query separately.
            ''' Misses are stored as well as hits.
            ''' </summary>
            Private ReadOnly cache As New Dictionary(Of Integer, CodigoPostal)

            Public Function GetCodigoPostal(idCodigoPostal As Integer) As CodigoPostal
                Dim cp As CodigoPostal = Nothing
                ' A hit returns the very object stored, so a caller that changes it changes what
                ' later calls receive.
                If cache.TryGetValue(idCodigoPostal, cp) Then Return cp

                cp = New CodigoPostal
                ' Ids of 0 or below skip the query and keep the defaults "0000", "000" and "".
                If idCodigoPostal > 0 Then
                    Dim dt = SQL.Q(BdItem.Ident, "select Codigo, CP3, Localidade from T_Codigos_Postais where Pk_CodigoPostal = @id",
                                   SQL.Parameter("id", idCodigoPostal))
                    If dt.Rows.Count > 0 Then
                        ' PadLeft restores leading zeros lost in storage. For example, "123"
                        ' becomes "0123", and "45" becomes "045" below.
                        cp.Codigo4Dig = dt.Rows(0).Try("Codigo").Trim().PadLeft(4, "0"c)
                        cp.Codigo3Dig = dt.Rows(0).Try("CP3").Trim().PadLeft(3, "0"c)
                        cp.Localidade = dt.Rows(0).Try("Localidade").Trim()
                    End If
                End If
                ' The empty result is cached too, so an unknown id reaches the database only once
                ' per loader.
                cache(idCodigoPostal) = cp
                Return cp
            End Function
        End Class

    End Class

End Namespace
