Imports System.IO
Imports System.Runtime.CompilerServices

Namespace InovarMais.Core.Extensions
    Public Module StreamExt

        ''' <summary>
        ''' Reads the stream from its current position to the end.
        ''' </summary>
        <Extension>
        Public Function ToByteArray(s As Stream, bufferSize As Integer) As Byte()
            Using ms As New MemoryStream()
                s.CopyTo(ms, bufferSize)
                Return ms.ToArray()
            End Using
        End Function

    End Module
End Namespace
