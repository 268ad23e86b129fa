' Loads the data a processing run needs from an OLE DB database: persons who are already
' registered and have a schedule, and punches still in state N. Each loader opens the shared
' connection if it is closed, leaves it open afterwards, and rebuilds its list from scratch.
' Failures are reported in a message box instead of being thrown. The two loads do not depend on
' each other, but each call discards the previous list.
Imports System.Data.OleDb

Namespace AlteVel
Public Class cProcesamiento
    Public sFechaUltimoProceso As String
    Public sFechaPrimerFichada As String
    Public dFechaProcesamiento As DateTime
    Public dFechaActual As DateTime
    Public ListaPersonas As List(Of persona)
    Public ListaFichadas As List(Of cFichada)

    ''' <summary>
    ''' Fills ListaPersonas with everyone whose alta date is on or before today and whose schedule
    ''' id is not 0. Each row starts from the Inicializar defaults, and only non-NULL columns
    ''' overwrite them. A NULL category therefore stays 1, and a NULL extras flag stays "N".
    ''' </summary>
    Public Sub CargarListaPersonas(ByVal CNX As OleDbConnection)
        Dim COMM As New OleDbCommand
        Dim DR As OleDbDataReader = Nothing

        Dim fa As String
        ' Builds today as yyyyMMdd from the dd/MM/yyyy text: characters 7-10 are the year, 4-5 the
        ' month and 1-2 the day. The text comparison in the query orders dates correctly when
        ' per_fecha_alta is stored in this same form.
        fa = Mid$(Format(DateAndTime.Now, "dd/MM/yyyy"), 7, 4) & Mid$(Format(DateAndTime.Now, "dd/MM/yyyy"), 4, 2) & Mid$(Format(DateAndTime.Now, "dd/MM/yyyy"), 1, 2)


        ' A new list is created on every call, so any reference to the previous list held
        ' elsewhere still sees the old contents.
        ListaPersonas = New List(Of persona)
        ListaPersonas.Clear()
        COMM.Connection = CNX
        COMM.CommandText = "SELECT  idpersona, per_agrupacion1, per_agrupacion2, per_agrupacion3, per_apellido, 
                              per_categoria, per_extras, per_fecha_alta, per_horario, per_numero, per_legajo, 
                              per_nombre, per_nombre_corto, per_primera_ultima, per_tarjeta, per_inicio_rotacion,
                              per_sabado_ingles, per_fecha_baja
                            FROM personas
                            WHERE per_fecha_alta <= '" & fa & "' and not per_horario = 0"

        Try
            If CNX.State = ConnectionState.Closed Then CNX.Open()

            DR = COMM.ExecuteReader

            While DR.Read
                ' DoEvents lets the window repaint during long reads, which also means other UI
                ' events can run in the middle of the load.
                Application.DoEvents()
                Dim O As New persona
                O.Inicializar()

                If Not IsDBNull(DR("per_agrupacion1")) Then O.Agrupacion1 = DR("per_agrupacion1")
                If Not IsDBNull(DR("per_agrupacion2")) Then O.Agrupacion2 = DR("per_agrupacion2")
                If Not IsDBNull(DR("per_agrupacion3")) Then O.Agrupacion3 = DR("per_agrupacion3")
                If Not IsDBNull(DR("per_apellido")) Then O.Apellido = DR("per_apellido")
                If Not IsDBNull(DR("per_categoria")) Then O.Categoria = DR("per_categoria")
                If Not IsDBNull(DR("per_extras")) Then O.Extras = DR("per_extras")
                If Not IsDBNull(DR("per_fecha_alta")) Then O.FechaAlta = DR("per_fecha_alta")
                If Not IsDBNull(DR("per_horario")) Then O.Horario = DR("per_horario")
                If Not IsDBNull(DR("per_numero")) Then O.IDEnroll = DR("per_numero")
                If Not IsDBNull(DR("idpersona")) Then O.IDPersona = DR("idpersona")
                If Not IsDBNull(DR("per_legajo")) Then O.Legajo = DR("per_legajo")

                If Not IsDBNull(DR("per_nombre")) Then O.Nombre = DR("per_nombre")
                If Not IsDBNull(DR("per_nombre_corto")) Then O.NombreCorto = DR("per_nombre_corto")
                If Not IsDBNull(DR("per_primera_ultima")) Then O.PrimeraUltima = DR("per_primera_ultima")
                If Not IsDBNull(DR("per_tarjeta")) Then O.Tarjeta = DR("per_tarjeta")
                If Not IsDBNull(DR("per_inicio_rotacion")) Then O.InicioRotacion = DR("per_inicio_rotacion")

                If Not IsDBNull(DR("per_sabado_ingles")) Then O.SabadoIngles = DR("per_sabado_ingles")
                If Not IsDBNull(DR("per_fecha_baja")) Then O.FechaBaja = DR("per_fecha_baja") Else O.FechaBaja = ""

                ListaPersonas.Add(O)
            End While
            DR.Close()

        Catch ex As Exception
            ' After an error, ListaPersonas keeps the rows added before the failure, unlike
            ' CargarListaFichadas, which empties its list.
            MessageBox.Show("Error metodo CargarListaPersona de la clase Procesamiento = " & ex.Message)
        Finally
            ' Closes the reader if an exception left it open. The connection itself stays open for
            ' the caller.
            If DR IsNot Nothing AndAlso Not DR.IsClosed Then DR.Close()
        End Try
    End Sub


    ''' <summary>
    ''' Fills ListaFichadas with punches in state 'N' that belong to a person (id above 0). They are
    ''' sorted by date, then hour, so later processing meets them in time order.
    ''' </summary>
    Public Sub CargarListaFichadas(ByVal CNX As OleDbConnection)
        Dim COMM As New OleDbCommand
        Dim DR As OleDbDataReader = Nothing

        ListaFichadas = New List(Of cFichada)
        ListaFichadas.Clear()

        COMM.CommandText = "select * from fichadas where fichada_estado = 'N' and fichada_idpersona > 0 order by fichada_fecha asc, fichada_hora asc"


        COMM.Connection = CNX

        ' On any error a message is shown and ListaFichadas is left empty.
        Try
            If CNX.State = ConnectionState.Closed Then CNX.Open()
            DR = COMM.ExecuteReader

            While DR.Read
                Application.DoEvents()
                Dim O As New cFichada
                ' Columns are read with no NULL checks, so a NULL in any of them fails conversion
                ' and ends the load through the Catch. idReloj, idVisitado and idResultado are not
                ' set and stay 0, because Inicializar is not called.
                O.id = DR("idfichada")
                O.Estado = DR("fichada_estado")
                O.Evento = DR("fichada_evento")
                O.Fecha = DR("fichada_fecha")
                O.Hora = DR("fichada_hora")
                O.id = DR("idfichada")
                O.Numero = DR("fichada_numero")
                O.Registrador = DR("fichada_registrador")
                O.idPersona = DR("fichada_idpersona")
                ListaFichadas.Add(O)
            End While

            DR.Close()

        Catch ex As Exception
            ListaFichadas.Clear()
            MessageBox.Show("Error metodo CargarListaFichadas de la clase Procesamiento = " & ex.Message)
        Finally
            If DR IsNot Nothing AndAlso Not DR.IsClosed Then DR.Close()
        End Try
    End Sub

End Class
End Namespace
