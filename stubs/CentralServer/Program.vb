' Replacement of the municipality's central REST server (stand-in): started with a port and a data folder.
Module Program
    Sub Main(args As String())
    End Sub
End Module
