Imports ConexStructure

Namespace Global

    Public Class AgenStructures

        Public Class TipoSistema
            Public Tipo As String
            Public IdIni As Integer
            Public ArchivoIni As String
            Public ArchivoExe As String
        End Class

        Public Class DatosSistema
            Public AgenciaDefecto As String
            Public CodigoAgencia As String
            Public CodigoEmpresa As String
        End Class

        Public Class GestionSistema
            Public ID As Integer
            Public Path_Sistema As String
            Public TipoSistema As New TipoSistema
            Public DatosSistema As New DatosSistema
            Public CBODBC1 As New FuenteODBC
        End Class

        ''' <summary>
        ''' The type of the list whose Tipo is tipo; where there is none, an empty one. The lookup goes by
        ''' Tipo alone.
        ''' </summary>
        Public Function BuscarTipoSistema(ByVal tipos As List(Of TipoSistema), ByVal nombre As String, ByVal tipo As String) As TipoSistema
            For Each t As TipoSistema In tipos
                If t.Tipo = tipo Then
                    Return t
                End If
            Next
            Return New TipoSistema
        End Function

    End Class

End Namespace
