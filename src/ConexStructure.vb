Namespace Global.ConexStructure

    ''' <summary>
    ''' The ODBC source that a system connects through.
    ''' </summary>
    Public Class FuenteODBC
        Public Nombre As String
        Public BASEDefecto As String
    End Class

End Namespace
