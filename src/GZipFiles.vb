Namespace Global.GZipFiles

    Public Module ZipearArchivo

        ''' <summary>
        ''' Writes the file gzipped as NAME.gz beside it.
        ''' </summary>
        Public Sub ComprimirArchivo(ByVal archivo As IO.FileInfo)
            Using origen As IO.FileStream = archivo.OpenRead(), destino As IO.FileStream = IO.File.Create(archivo.FullName & ".gz"),
                  zip As New IO.Compression.GZipStream(destino, IO.Compression.CompressionMode.Compress)
                origen.CopyTo(zip)
            End Using
        End Sub

        ''' <summary>
        ''' Writes NAME.gz back out as NAME beside it.
        ''' </summary>
        Public Sub Descomprimir(ByVal archivo As IO.FileInfo)
            Using origen As IO.FileStream = archivo.OpenRead(), zip As New IO.Compression.GZipStream(origen, IO.Compression.CompressionMode.Decompress),
                  destino As IO.FileStream = IO.File.Create(IO.Path.ChangeExtension(archivo.FullName, Nothing))
                zip.CopyTo(destino)
            End Using
        End Sub

    End Module

End Namespace
