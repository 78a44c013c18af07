' Writes a configuration file for an external program and then starts that program from the same
' folder. escribirEnDisco checks that the GestionSistema supplied through SetSistema has a
' positive ID, then hands the list of system types to SetIni. SetIni picks one of three fixed line
' layouts by the matched type's IdIni, joins the filled lines, overwrites the file and starts the
' executable. SetSistema should be called before escribirEnDisco so that the intended values are
' written.
Imports ConexStructure
Imports AgenStructures
Public Class ArchivosIni

    ''' <summary>
    ''' Replaced as a whole by SetSistema; every written value and both file names come from this
    ''' instance.
    ''' </summary>
    Private Sistema As New GestionSistema

    WriteOnly Property SetSistema As GestionSistema

        Set(value As GestionSistema)

            Sistema = value
        End Set

    End Property


    Public Sub escribirEnDisco(tipos As List(Of TipoSistema))
        ' An ID of zero or below writes nothing and starts nothing.
        If Sistema.ID <= 0 Then
            Exit Sub
        End If


        SetIni(tipos)


    End Sub
    Private Sub SetIni(tipos As List(Of TipoSistema))
        ' 100 slots; a layout fills only the first few, and the rest stay Nothing and are skipped
        ' by the join below.
        Dim Array(99) As String
        Dim Contenido, Arch As String
        Dim Free As Integer
        With New AgenStructures
            Dim TipoSist As TipoSistema
            ' The entry is looked up in the caller's list by the current system's Tipo, and its
            ' IdIni then chooses the layout.
            TipoSist = .BuscarTipoSistema(tipos, "", Sistema.TipoSistema.Tipo)

            ' Each layout writes its own keys, spacing and section order. IdIni 99 leaves without
            ' writing or starting anything; an IdIni with no Case leaves every slot empty, so an
            ' empty file is still written and the program still started.
            Select Case TipoSist.IdIni
                Case 1

                    Array(0) = "[Agencia]"
                    Array(1) = " EmpresaPorDefecto = " & Sistema.DatosSistema.AgenciaDefecto
                    Array(2) = " CodigoAgencia = " & Sistema.DatosSistema.CodigoAgencia
                    Array(3) = " ParadaPorDefecto =" & Sistema.DatosSistema.AgenciaDefecto
                    Array(4) = " DireccionAgencia = #AV PRINCIPAL 100 #"
                    Array(5) = " CodigoRegionDestinoPorDefecto = #BUE#"
                    Array(6) = "  [FuenteODBC]"
                    Array(7) = " Nombre = " & Sistema.CBODBC1.Nombre
                    Array(8) = "  Base = " & Sistema.CBODBC1.BASEDefecto
                    Array(9) = "  [General]"
                    Array(10) = "  Servidor = " & Sistema.CBODBC1.Nombre
                    Array(11) = "  DiasCalendario = 238"
                    Array(12) = "  TipoBoleto = #MANUAL#"
                Case 3

                    Array(0) = "[Agencia]"
                    Array(1) = "CodigoEmpresa = " & Sistema.DatosSistema.CodigoEmpresa
                    Array(2) = "Agencia = " & Sistema.DatosSistema.CodigoAgencia
                    Array(3) = "EmpresaPorDefecto = " & Sistema.DatosSistema.AgenciaDefecto
                    Array(4) = "[Servidor]"
                    Array(5) = "Nombre = " & Sistema.CBODBC1.Nombre
                    Array(6) = "[FuenteODBC]"
                    Array(7) = "Nombre = " & Sistema.CBODBC1.Nombre
                    Array(8) = "Base = " & Sistema.CBODBC1.BASEDefecto

                Case 2

                    Array(0) = " [Agencia]"
                    Array(1) = " CodigoEmpresa =" & Sistema.DatosSistema.CodigoEmpresa
                    Array(2) = " CodigoAgencia =" & Sistema.DatosSistema.CodigoAgencia
                    Array(3) = " EmpresaPorDefecto =" & Sistema.DatosSistema.CodigoEmpresa
                    Array(4) = " [Servidor]"
                    Array(5) = " Nombre =" & Sistema.CBODBC1.Nombre
                    Array(6) = " [FuenteODBC]"
                    Array(7) = " Nombre =" & Sistema.CBODBC1.Nombre
                    Array(8) = " Base =" & Sistema.CBODBC1.BASEDefecto
                Case 99
                    Exit Sub
            End Select

            Dim i As Integer
            Contenido = ""
            For i = 0 To 99
                ' Len of Nothing is 0, so only filled slots are kept, each ending in CRLF; the
                ' 9-line layouts give nine such lines.
                If Len(Array(i)) > 0 Then Contenido = Contenido & Array(i) & vbCrLf
            Next

            ' The file is overwritten and closed before the program starts, so the program reads
            ' the finished file. If opening or writing fails, the file is closed, the program is
            ' not started and the failure goes to the caller.
            Try

                Free = FreeFile()
                FileOpen(Free, Sistema.Path_Sistema & "\" & Sistema.TipoSistema.ArchivoIni, OpenMode.Output)
                Print(Free, Contenido)
                FileClose(Free)
                ' The executable is taken from the same folder as the file just written.
                Arch = Sistema.Path_Sistema & "\" & Sistema.TipoSistema.ArchivoExe
                Process.Start(Arch)

            Catch ex As Exception
                FileClose(Free)
                Throw
            End Try



        End With
    End Sub

End Class
