Namespace InovarAlunos.EmbeddedResources

    Public Enum MyResourcesIcons
        Eye_Green
        Fichas19Png
        Fichas20Png
        Fichas32Png
    End Enum

    ''' <summary>
    ''' The maker's embedded icons. Their art is not here: each icon is a blank (transparent) image
    ''' of the icon's size.
    ''' </summary>
    Public NotInheritable Class MyResources

        Private Shared ReadOnly Cache As New Dictionary(Of MyResourcesIcons, Image)

        Public Shared Function GetIcon(icon As MyResourcesIcons) As Image
            If Not Cache.ContainsKey(icon) Then
                Dim lado = If(icon = MyResourcesIcons.Fichas32Png, 32, 16)
                Cache(icon) = New Bitmap(lado, lado)
            End If
            Return Cache(icon)
        End Function

    End Class

End Namespace
