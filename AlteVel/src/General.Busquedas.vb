Option Strict Off
Option Explicit On

Imports System.Data.OleDb

Namespace AlteVel
Partial Module General

#Region "Estados y tipos"
    ''' <summary>
    ''' Edit state of a record on screen. The values are those of tVIEW, tNEW and tEDIT.
    ''' </summary>
    Public Enum gEstado As Integer
        eNavegacion = 0
        eAgregar = 1
        eModificar = 2
    End Enum

    ''' <summary>
    ''' Permission level of a user: 0 is full control, as frmRegistradores and formRegistraciones
    ''' test it; 1 only lets the user see (frmPrincipal's communication panel).
    ''' </summary>
    Public Enum gePermiso As Integer
        FullControl = pABM
    End Enum

    ''' <summary>
    ''' Operation of a record. Cancelling leaves the record with no operation (0), the same value
    ''' btnCancelar_Click and the save check in frmRegistradores use.
    ''' </summary>
    Public Enum Operacion As Integer
        NULO = 0
        Cancelar = 0
    End Enum

    ''' <summary>
    ''' id_tipo_agente of the agente table.
    ''' </summary>
    Public Enum EnuTipoAgente As Integer
        Generico = 1
        Accesos = 2
        Horarios = 3
        Comedor = 4
    End Enum
#End Region

#Region "Personas y huellas"
    ' Columns read from persona. The enroll id is kept in tarjeta and the card in tarjeta_zk.
    Private Const selPersona As String = "select id_persona, legajo, apellido, nombre, nombre_corto, tarjeta, tarjeta_zk, " &
                                         "fecha_alta, fecha_baja, id_tipo_persona, tipo_privilegio_reloj, clave_reloj, " &
                                         "id_perfil_acceso, empresa_visita, rostro_template, rostro_longitud, " &
                                         "rostro_template_fc, rostro_longitud_fc, rostro_template_fpvl, rostro_longitud_fpvl " &
                                         "from persona "

    ''' <summary>
    ''' Copies the current row of a reader built on selPersona into a new persona. NULL columns
    ''' keep the values of Inicializar. The three template lists start empty.
    ''' </summary>
    Private Function fLeerPersona(ByVal dr As OleDbDataReader) As persona
        Dim p As persona = fNuevaPersona()
        p.IDPersona = dr("id_persona")
        If Not IsDBNull(dr("legajo")) Then p.Legajo = CStr(dr("legajo"))
        If Not IsDBNull(dr("apellido")) Then p.Apellido = CStr(dr("apellido"))
        If Not IsDBNull(dr("nombre")) Then p.Nombre = CStr(dr("nombre"))
        If Not IsDBNull(dr("nombre_corto")) Then p.NombreCorto = CStr(dr("nombre_corto"))
        If Not IsDBNull(dr("tarjeta")) Then
            If IsNumeric(dr("tarjeta")) Then p.IDEnroll = CInt(dr("tarjeta"))
        End If
        If Not IsDBNull(dr("tarjeta_zk")) Then
            If IsNumeric(dr("tarjeta_zk")) Then p.Tarjeta = CLng(dr("tarjeta_zk"))
        End If
        If Not IsDBNull(dr("fecha_alta")) Then p.FechaAlta = CStr(dr("fecha_alta"))
        If Not IsDBNull(dr("fecha_baja")) Then p.FechaBaja = CStr(dr("fecha_baja"))
        If Not IsDBNull(dr("id_tipo_persona")) Then p.TipoPersona = dr("id_tipo_persona")
        If Not IsDBNull(dr("tipo_privilegio_reloj")) Then p.PrivilegioReloj = dr("tipo_privilegio_reloj")
        If Not IsDBNull(dr("clave_reloj")) Then p.ClaveReloj = CStr(dr("clave_reloj"))
        If Not IsDBNull(dr("id_perfil_acceso")) Then p.idPerfil = dr("id_perfil_acceso")
        If Not IsDBNull(dr("empresa_visita")) Then p.EmpresaVisita = CStr(dr("empresa_visita"))
        If Not IsDBNull(dr("rostro_template")) Then p.sFaceTmp = CStr(dr("rostro_template"))
        If Not IsDBNull(dr("rostro_longitud")) Then p.iFacelen = dr("rostro_longitud")
        If Not IsDBNull(dr("rostro_template_fc")) Then p.sFaceTmpFC = CStr(dr("rostro_template_fc"))
        If Not IsDBNull(dr("rostro_longitud_fc")) Then p.iFacelenFC = dr("rostro_longitud_fc")
        If Not IsDBNull(dr("rostro_template_fpvl")) Then p.sFaceTmpVL = CStr(dr("rostro_template_fpvl"))
        If Not IsDBNull(dr("rostro_longitud_fpvl")) Then p.iFacelenVL = dr("rostro_longitud_fpvl")
        Return p
    End Function

    ''' <summary>
    ''' Person by id_persona. When no row matches, or on error, the returned person has
    ''' IDPersona -1. The templates are not loaded here: the callers load them with fBuscarHuellas*.
    ''' </summary>
    Public Function fBuscarPersona(ByVal idPersona As Long, ByVal oCNX As OleDbConnection, ByVal oSistema As sistemaCFG) As persona
        Return fBuscarFila("fBuscarPersona", oCNX, fNuevaPersona(), AddressOf fLeerPersona, selPersona & "where id_persona = ?", idPersona)
    End Function

    ''' <summary>
    ''' Active person (fecha_baja null) of the configured company whose enroll id is idEnroll.
    ''' The enroll id is text in persona.tarjeta and the code writes it both plain and padded to
    ''' five digits, so both forms match. Not found gives IDPersona -1.
    ''' </summary>
    Public Function fBuscarPersonaIdEnroll(ByVal idEnroll As Integer, ByVal oCNX As OleDbConnection, ByVal oSistema As sistemaCFG) As persona
        Return fBuscarFila("fBuscarPersonaIdEnroll", oCNX, fNuevaPersona(), AddressOf fLeerPersona,
                           selPersona & "where fecha_baja is null and id_empresa = ? and (tarjeta = ? or tarjeta = ?)",
                           oSistema.EmpresaID, CStr(idEnroll), Format(idEnroll, "00000"))
    End Function

    ''' <summary>
    ''' A person with the values of Inicializar, no clock password and the three template lists empty.
    ''' </summary>
    Private Function fNuevaPersona() As persona
        Dim p As New persona
        p.Inicializar()
        p.ClaveReloj = ""
        p.Huellas = New List(Of cHuella)
        p.HuellasFC = New List(Of cHuella)
        p.HuellasFPVL = New List(Of cHuella)
        Return p
    End Function

    ''' <summary>
    ''' Runs sComando with its ? values in order and gives the last row it returns, read by fLeer,
    ''' or oRet when no row matches. An error is written to the log under sRutina and gives what
    ''' was read before it.
    ''' </summary>
    Private Function fBuscarFila(Of T)(ByVal sRutina As String, ByVal oCNX As OleDbConnection, ByVal oRet As T, ByVal fLeer As Func(Of OleDbDataReader, T),
                                       ByVal sComando As String, ByVal ParamArray aValores() As Object) As T
        Dim cmd As New OleDbCommand
        Dim dr As OleDbDataReader

        Try
            If oCNX.State = ConnectionState.Closed Then oCNX.Open()
            cmd.Connection = oCNX
            cmd.CommandText = sComando
            For Each o As Object In aValores
                cmd.Parameters.AddWithValue("?", o)
            Next
            dr = cmd.ExecuteReader
            While dr.Read
                oRet = fLeer(dr)
            End While
            dr.Close()
        Catch ex As Exception
            fEscribirExcepcion(ex.Message, sRutina, cmd.CommandText)
        End Try
        Return oRet
    End Function

    ''' <summary>
    ''' Templates of one person from sTabla (id_persona, dedo, huella), ordered by finger. An
    ''' unknown person or an error gives an empty list.
    ''' </summary>
    Private Function fBuscarHuellasTabla(ByVal sTabla As String, ByVal idPersona As Long, ByVal oCNX As OleDbConnection) As List(Of cHuella)
        Dim cmd As New OleDbCommand
        Dim dr As OleDbDataReader
        Dim lRet As New List(Of cHuella)

        Try
            If oCNX.State = ConnectionState.Closed Then oCNX.Open()
            cmd.Connection = oCNX
            cmd.CommandText = "select dedo, huella from " & sTabla & " where id_persona = ? order by dedo"
            cmd.Parameters.AddWithValue("?", idPersona)
            dr = cmd.ExecuteReader
            While dr.Read
                Dim h As New cHuella
                If Not IsDBNull(dr("dedo")) Then h.Dedo = dr("dedo")
                If Not IsDBNull(dr("huella")) Then h.Tmp = CStr(dr("huella")) Else h.Tmp = ""
                lRet.Add(h)
            End While
            dr.Close()
        Catch ex As Exception
            fEscribirExcepcion(ex.Message, "fBuscarHuellas", cmd.CommandText)
        End Try
        Return lRet
    End Function

    ''' <summary>ZK templates (Base64 text), table huella_persona.</summary>
    Public Function fBuscarHuellas(ByVal idPersona As Long, ByVal oCNX As OleDbConnection) As List(Of cHuella)
        Return fBuscarHuellasTabla("huella_persona", idPersona, oCNX)
    End Function

    ''' <summary>Cronos FC templates ('+'-separated integers), table huella_persona_fc.</summary>
    Public Function fBuscarHuellasFC(ByVal idPersona As Long, ByVal oCNX As OleDbConnection) As List(Of cHuella)
        Return fBuscarHuellasTabla("huella_persona_fc", idPersona, oCNX)
    End Function

    ''' <summary>Cronos FP / VL templates, table huella_persona_fpvl.</summary>
    Public Function fBuscarHuellasFPVL(ByVal idPersona As Long, ByVal oCNX As OleDbConnection) As List(Of cHuella)
        Return fBuscarHuellasTabla("huella_persona_fpvl", idPersona, oCNX)
    End Function

    ''' <summary>
    ''' Text of a clock privilege (persona.tipo_privilegio_reloj), as listed in cbTipoEnroll.
    ''' </summary>
    Public Function fTipoMsgEnroll(ByVal iPrivilegio As Integer) As String
        Select Case iPrivilegio
            Case tFICHADOR
                Return msgFichador
            Case tENROLADOR
                Return msgEnrolador
            Case tADMINISTRADOR
                Return msgAdministrador
            Case tSUPERVISOR
                Return msgSupervisor
            Case Else
                Return ""
        End Select
    End Function
#End Region

#Region "Registradores y justificaciones"
    Private Const selRegistrador As String = "select id_reloj, descripcion, id_fabrica, id_tipo_reloj, id_tipo_comunicacion, ip_tcp, puerto_tcp, " &
                                             "puerto_serie, velocidad, clave_comunicacion, archivo_reg, activo, borrar_al_descargar, " &
                                             "actualizar_hora, id_agente, estado_default, es_lector, es_enrolador from reloj "

    ''' <summary>
    ''' Copies the current reloj row into a new cRegistrador, with the same defaults the reading
    ''' routines use (COM1, "N" for the reader and enroller flags).
    ''' </summary>
    Private Function fLeerRegistrador(ByVal dr As OleDbDataReader) As cRegistrador
        Dim r As New cRegistrador
        r.IDRegistrador = dr("id_reloj")
        If Not IsDBNull(dr("descripcion")) Then r.Descripcion = CStr(dr("descripcion")) Else r.Descripcion = ""
        If Not IsDBNull(dr("id_fabrica")) Then r.Numero = CStr(dr("id_fabrica")) Else r.Numero = ""
        If Not IsDBNull(dr("id_tipo_reloj")) Then r.Modelo = CStr(dr("id_tipo_reloj")) Else r.Modelo = ""
        If Not IsDBNull(dr("id_tipo_comunicacion")) Then r.TipoComunicacion = dr("id_tipo_comunicacion")
        If Not IsDBNull(dr("ip_tcp")) Then r.IP = Trim(CStr(dr("ip_tcp"))) Else r.IP = ""
        If Not IsDBNull(dr("puerto_tcp")) Then r.TCP = dr("puerto_tcp")
        If Not IsDBNull(dr("puerto_serie")) Then r.serie = CStr(dr("puerto_serie")) Else r.serie = "COM1"
        If Not IsDBNull(dr("velocidad")) Then r.Velocidad = CStr(dr("velocidad")) Else r.Velocidad = ""
        If Not IsDBNull(dr("clave_comunicacion")) Then r.Clave = CStr(dr("clave_comunicacion")) Else r.Clave = "0"
        If Not IsDBNull(dr("archivo_reg")) Then r.Archivo = CStr(dr("archivo_reg")) Else r.Archivo = ""
        r.Activo = Not IsDBNull(dr("activo")) AndAlso CStr(dr("activo")) = "S"
        r.Borrar = Not IsDBNull(dr("borrar_al_descargar")) AndAlso CStr(dr("borrar_al_descargar")) = "S"
        r.ActualizarFechaHora = Not IsDBNull(dr("actualizar_hora")) AndAlso CStr(dr("actualizar_hora")) = "S"
        If Not IsDBNull(dr("id_agente")) Then r.Estacion = dr("id_agente") Else r.Estacion = -1
        If Not IsDBNull(dr("estado_default")) Then r.Estado = CStr(dr("estado_default")) Else r.Estado = ""
        If Not IsDBNull(dr("es_lector")) Then r.EsLector = CStr(dr("es_lector")) Else r.EsLector = "N"
        If Not IsDBNull(dr("es_enrolador")) Then r.esEnrolador = CStr(dr("es_enrolador")) Else r.esEnrolador = "N"
        r.Operacion = 0
        r.Cambio = False
        r.CambioClave = False
        Return r
    End Function

    ''' <summary>
    ''' Clock by id_reloj. Not found gives IDRegistrador -1.
    ''' </summary>
    Public Function fBuscarRegistrador(ByVal idRegistrador As Long, ByVal oCNX As OleDbConnection) As cRegistrador
        Return fBuscarFila("fBuscarRegistrador", oCNX, fRegistradorNoEncontrado(), AddressOf fLeerRegistrador, selRegistrador & "where id_reloj = ?", idRegistrador)
    End Function

    ''' <summary>
    ''' Clock of the configured company, not removed, by its exact description. Not found gives
    ''' IDRegistrador -1.
    ''' </summary>
    Public Function fBuscarRegistradorPorDES(ByVal sDescripcion As String, ByVal oCNX As OleDbConnection) As cRegistrador
        Return fBuscarFila("fBuscarRegistradorPorDES", oCNX, fRegistradorNoEncontrado(), AddressOf fLeerRegistrador,
                           selRegistrador & "where fecha_baja is null and id_empresa = ? and descripcion = ?", oSistemaCFG.EmpresaID, If(sDescripcion, ""))
    End Function

    Private Function fRegistradorNoEncontrado() As cRegistrador
        Dim r As New cRegistrador
        r.IDRegistrador = -1
        Return r
    End Function

    ''' <summary>
    ''' Text of a clock state code (reloj.estado_default), as listed in cbEstado.
    ''' </summary>
    Public Function fTextoEstado(ByVal sEstado As String) As String
        Select Case Trim(sEstado)
            Case CStr(estHAB)
                Return msgHAB
            Case CStr(estINH)
                Return msgINH
            Case CStr(estACC)
                Return msgACC
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Inverse of fTextoEstado: "Habilitado" gives "1", "Inhabilitado" "2", "Por accesos" "3".
    ''' </summary>
    Public Function fCodigoEstado(ByVal sTexto As String) As String
        Select Case sTexto
            Case msgHAB
                Return CStr(estHAB)
            Case msgINH
                Return CStr(estINH)
            Case msgACC
                Return CStr(estACC)
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Justification by idjustificacion; with an id of zero or less, by jus_descripcion. Not
    ''' found gives IDJustificacion -1 and empty texts.
    ''' </summary>
    Public Function fBuscarJustificacion(ByVal idJustificacion As Long, ByVal sDescripcion As String, ByVal oCNX As OleDbConnection) As cJustificacion
        Dim cmd As New OleDbCommand
        Dim dr As OleDbDataReader
        Dim oRet As New cJustificacion
        oRet.Inicializar()

        Try
            If oCNX.State = ConnectionState.Closed Then oCNX.Open()
            cmd.Connection = oCNX
            If idJustificacion > 0 Then
                cmd.CommandText = "select * from justificaciones where idjustificacion = ?"
                cmd.Parameters.AddWithValue("?", idJustificacion)
            Else
                cmd.CommandText = "select * from justificaciones where jus_descripcion = ?"
                cmd.Parameters.AddWithValue("?", If(sDescripcion, ""))
            End If
            dr = cmd.ExecuteReader
            While dr.Read
                oRet.IDJustificacion = dr("idjustificacion")
                If Not IsDBNull(dr("jus_codigo")) Then oRet.Codigo = CStr(dr("jus_codigo"))
                If Not IsDBNull(dr("jus_descripcion")) Then oRet.Descripcion = CStr(dr("jus_descripcion"))
                If Not IsDBNull(dr("jus_exportacion_horas")) Then oRet.ExpoHoras = CStr(dr("jus_exportacion_horas"))
                If Not IsDBNull(dr("jus_exportacion_veces")) Then oRet.ExpoVeces = CStr(dr("jus_exportacion_veces"))
                If Not IsDBNull(dr("jus_pagahoras")) Then oRet.PagaHoras = CStr(dr("jus_pagahoras"))
                If Not IsDBNull(dr("jus_premio")) Then oRet.Premio = dr("jus_premio")
            End While
            dr.Close()
        Catch ex As Exception
            fEscribirExcepcion(ex.Message, "fBuscarJustificacion", cmd.CommandText)
        End Try
        Return oRet
    End Function
#End Region

#Region "Fichadas"
    ''' <summary>
    ''' Name of an export format code (FormatoSalida), as the configuration screen shows it.
    ''' </summary>
    Public Function fTipoMsgFormato(ByVal sFormato As String) As String
        Select Case sFormato
            Case frmCRONOS
                Return msgCRONOS
            Case frmPEN
                Return msgPEN
            Case frmCRONOS8
                Return msgCRONOS8
            Case frmCRONOS10
                Return msgCRONOS10
            Case frmSAP
                Return msgSAP
            Case frmSAP1
                Return msgSAP1
            Case frmSAP2
                Return msgSAP2
            Case frmNN
                Return msgNN
            Case frmSOFTLAND
                Return msgSOFTLAND
            Case frmWELROVO
                Return msgWELROVO
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Digits a numeric value is padded to, in the given format. Text that is not a whole number is
    ''' written as it is.
    ''' </summary>
    Private Function fRellenar(ByVal sValor As String, ByVal iDigitos As Integer) As String
        Dim l As Long
        If Long.TryParse(sValor, l) And l >= 0 Then Return Format(l, New String("0"c, iDigitos))
        Return If(sValor, "")
    End Function

    ''' <summary>
    ''' Inverse of fRellenar: a zero-padded whole number loses its padding ("00042" gives "42").
    ''' </summary>
    Private Function fSinRelleno(ByVal sValor As String) As String
        Dim l As Long
        If Long.TryParse(sValor, l) And l >= 0 Then Return CStr(l)
        Return sValor
    End Function

    ''' <summary>
    ''' One line of the punch file. Fecha is yyyyMMdd and Hora minutes since midnight. Layouts:
    ''' "P" (PEN-ZK): numero TAB yyyy-MM-dd HH:mm:ss TAB registrador TAB evento.
    ''' "N" (REIWIN): numero;yyyyMMdd;HHmm;registrador;evento.
    ''' "8" and "0" (CRONOS 8 / 10): as CRONOS with the number padded to 8 / 10 digits.
    ''' "C" (CRONOS), and every other code: numero(5) dd/MM/yyyy HH:mm registrador(2) evento,
    ''' separated by one space, the shape of the reading routines' log lines.
    ''' fFormatearFichada reads each layout back.
    ''' </summary>
    Public Function fFormatearFichadaSalida(ByVal oFichada As cFichada, ByVal sFormato As String) As String
        Dim sFecha As String = If(oFichada.Fecha, "")
        Dim sHora As String = fHoraIntStr(oFichada.Hora)
        Dim sAnio As String = Mid(sFecha, 1, 4)
        Dim sMes As String = Mid(sFecha, 5, 2)
        Dim sDia As String = Mid(sFecha, 7, 2)
        Dim sEvento As String = If(oFichada.Evento, "")

        Select Case sFormato
            Case frmPEN
                Return fSinRelleno(oFichada.Numero) & vbTab & sAnio & "-" & sMes & "-" & sDia & " " & sHora & ":00" & vbTab & If(oFichada.Registrador, "") & vbTab & sEvento
            Case frmNN
                Return fSinRelleno(oFichada.Numero) & ";" & sFecha & ";" & Replace(sHora, ":", "") & ";" & If(oFichada.Registrador, "") & ";" & sEvento
            Case frmCRONOS8
                Return fRellenar(oFichada.Numero, 8) & " " & sDia & "/" & sMes & "/" & sAnio & " " & sHora & " " & fRellenar(oFichada.Registrador, 2) & " " & sEvento
            Case frmCRONOS10
                Return fRellenar(oFichada.Numero, 10) & " " & sDia & "/" & sMes & "/" & sAnio & " " & sHora & " " & fRellenar(oFichada.Registrador, 2) & " " & sEvento
            Case Else
                Return fRellenar(oFichada.Numero, 5) & " " & sDia & "/" & sMes & "/" & sAnio & " " & sHora & " " & fRellenar(oFichada.Registrador, 2) & " " & sEvento
        End Select
    End Function

    ''' <summary>
    ''' Reads one line written by fFormatearFichadaSalida with the same format code. On success id
    ''' is 0, Fecha yyyyMMdd, Hora minutes since midnight, Numero and Registrador without their
    ''' zero padding. A line that does not fit gives id -1 and the reason in Fecha.
    ''' </summary>
    Public Function fFormatearFichada(ByVal sLinea As String, ByVal sFormato As String) As cFichada
        Dim oRet As New cFichada
        Dim aCampos() As String
        Dim sFecha As String = ""
        Dim sHora As String = ""
        Dim dFecha As Date
        oRet.Inicializar()

        If sLinea Is Nothing Then sLinea = ""
        Select Case sFormato
            Case frmPEN
                aCampos = sLinea.Split(ControlChars.Tab)
                If aCampos.Length = 4 Then
                    Dim aFechaHora() As String = aCampos(1).Split(" "c)
                    If aFechaHora.Length = 2 And aFechaHora(1).Length = 8 Then
                        If Date.TryParseExact(aFechaHora(0), "yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, dFecha) Then
                            sFecha = Format(dFecha, "yyyyMMdd")
                        End If
                        sHora = Mid(aFechaHora(1), 1, 5)
                    End If
                    ReDim Preserve aCampos(4)
                    aCampos(4) = aCampos(3)
                    aCampos(3) = aCampos(2)
                End If
            Case frmNN
                aCampos = sLinea.Split(";"c)
                If aCampos.Length = 5 Then
                    If Date.TryParseExact(aCampos(1), "yyyyMMdd", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, dFecha) Then
                        sFecha = aCampos(1)
                    End If
                    If aCampos(2).Length = 4 Then sHora = Mid(aCampos(2), 1, 2) & ":" & Mid(aCampos(2), 3, 2)
                End If
            Case Else
                aCampos = sLinea.Trim.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                ' A punch without an event has only four fields.
                If aCampos.Length = 4 Then
                    ReDim Preserve aCampos(4)
                    aCampos(4) = ""
                End If
                If aCampos.Length = 5 Then
                    If Date.TryParseExact(aCampos(1), "dd/MM/yyyy", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, dFecha) Then
                        sFecha = Format(dFecha, "yyyyMMdd")
                    End If
                    sHora = aCampos(2)
                End If
        End Select

        If aCampos.Length <> 5 Then
            oRet.id = -1
            oRet.Fecha = "Cantidad de campos invalida"
            Return oRet
        End If
        If sFecha = "" Then
            oRet.id = -1
            oRet.Fecha = "Fecha invalida"
            Return oRet
        End If
        If sHora.Length <> 5 OrElse Not IsNumeric(Mid(sHora, 1, 2)) OrElse Not IsNumeric(Mid(sHora, 4, 2)) OrElse Mid(sHora, 3, 1) <> ":" _
                OrElse CInt(Mid(sHora, 1, 2)) > 23 OrElse CInt(Mid(sHora, 4, 2)) > 59 Then
            oRet.id = -1
            oRet.Fecha = "Hora invalida"
            Return oRet
        End If
        Dim lNumero As Long
        If Not Long.TryParse(aCampos(0), lNumero) Then
            oRet.id = -1
            oRet.Fecha = "Numero invalido"
            Return oRet
        End If

        oRet.id = 0
        oRet.Fecha = sFecha
        oRet.Hora = fHoraStrInt(sHora)
        oRet.Numero = fSinRelleno(aCampos(0))
        oRet.Registrador = fSinRelleno(aCampos(3))
        oRet.Evento = aCampos(4)
        Return oRet
    End Function

    ''' <summary>
    ''' Stores one punch in fichadas with estado 'N', as pLeerArchivo does, so the attendance
    ''' processing picks it up. The person is the active one whose enroll id is the punch number
    ''' (-1 when none: an unassigned punch). Returns True when stored. On False the reason is left in
    ''' oFichada.Fecha: "Duplicado" when fControlFichadaDuplicada finds the same number within the
    ''' duplicate window, otherwise the error text.
    ''' </summary>
    Public Function fGrabarCC(ByVal oFichada As cFichada, ByVal oCNX As OleDbConnection) As Boolean
        Dim cmd As New OleDbCommand
        Dim lPersona As Long = -1
        Dim iNumero As Integer

        Try
            If oCNX.State = ConnectionState.Closed Then oCNX.Open()

            If fControlFichadaDuplicada(oFichada, oCNX) Then
                oFichada.Fecha = "Duplicado"
                Return False
            End If

            If Integer.TryParse(oFichada.Numero, iNumero) Then
                lPersona = fBuscarPersonaIdEnroll(iNumero, oCNX, oSistemaCFG).IDPersona
            End If
            oFichada.idPersona = lPersona

            cmd.Connection = oCNX
            cmd.CommandText = "insert into fichadas (fichada_fecha, fichada_hora, fichada_numero, fichada_registrador, fichada_evento, fichada_estado, fichada_idpersona, fichada_idreloj) values (?, ?, ?, ?, ?, 'N', ?, ?)"
            cmd.Parameters.AddWithValue("?", If(oFichada.Fecha, ""))
            cmd.Parameters.AddWithValue("?", oFichada.Hora)
            cmd.Parameters.AddWithValue("?", If(oFichada.Numero, ""))
            cmd.Parameters.AddWithValue("?", If(oFichada.Registrador, ""))
            cmd.Parameters.AddWithValue("?", CStr(oFichada.Evento))
            cmd.Parameters.AddWithValue("?", lPersona)
            cmd.Parameters.AddWithValue("?", oFichada.idReloj)
            Return cmd.ExecuteNonQuery() > 0
        Catch ex As Exception
            oFichada.Fecha = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Fills the punch list. The query must return idfichada, fichada_fecha, fichada_hora,
    ''' fichada_numero, fichada_registrador, fichada_estado, per_apellido and per_nombre. Column
    ''' order matches the sorting in formRegistraciones: 0 id, 1 fecha, 2 hora, 3 numero,
    ''' 4 registrador, 5 apellido y nombre, 6 estado.
    ''' </summary>
    Public Sub pCargarRegistraciones(ByVal sComando As String, ByVal lvRegistraciones As ListView, Optional ByVal sRegistrador As String = Nothing)
        Dim cmd As New OleDbCommand
        Dim dr As OleDbDataReader

        lvRegistraciones.Columns.Clear()
        lvRegistraciones.Items.Clear()
        lvRegistraciones.Columns.Add("ID", 50, HorizontalAlignment.Left)
        lvRegistraciones.Columns.Add("Fecha", 80, HorizontalAlignment.Left)
        lvRegistraciones.Columns.Add("Hora", 50, HorizontalAlignment.Left)
        lvRegistraciones.Columns.Add("Numero", 60, HorizontalAlignment.Left)
        lvRegistraciones.Columns.Add("Registrador", 70, HorizontalAlignment.Left)
        lvRegistraciones.Columns.Add("Apellido y nombre", 220, HorizontalAlignment.Left)
        lvRegistraciones.Columns.Add("Estado", 50, HorizontalAlignment.Left)
        lvRegistraciones.View = View.Details

        Try
            If oCNX.State = ConnectionState.Closed Then oCNX.Open()
            cmd.Connection = oCNX
            cmd.CommandText = sComando
            If sRegistrador IsNot Nothing Then cmd.Parameters.AddWithValue("?", sRegistrador)
            dr = cmd.ExecuteReader
            Dim iCont As Integer = 0
            While dr.Read
                Dim lvi As New ListViewItem
                Dim sFecha As String = ""
                Dim sNombre As String = ""
                lvi.Text = dr("idfichada").ToString
                If Not IsDBNull(dr("fichada_fecha")) Then sFecha = CStr(dr("fichada_fecha"))
                lvi.SubItems.Add(Mid(sFecha, 7, 2) & "/" & Mid(sFecha, 5, 2) & "/" & Mid(sFecha, 1, 4))
                If Not IsDBNull(dr("fichada_hora")) Then lvi.SubItems.Add(fHoraIntStr(dr("fichada_hora"))) Else lvi.SubItems.Add("")
                If Not IsDBNull(dr("fichada_numero")) Then lvi.SubItems.Add(CStr(dr("fichada_numero"))) Else lvi.SubItems.Add("")
                If Not IsDBNull(dr("fichada_registrador")) Then lvi.SubItems.Add(CStr(dr("fichada_registrador"))) Else lvi.SubItems.Add("")
                If Not IsDBNull(dr("per_apellido")) Then sNombre = CStr(dr("per_apellido"))
                If Not IsDBNull(dr("per_nombre")) Then
                    If sNombre <> "" And CStr(dr("per_nombre")) <> "" Then sNombre &= ", "
                    sNombre &= CStr(dr("per_nombre"))
                End If
                lvi.SubItems.Add(sNombre)
                If Not IsDBNull(dr("fichada_estado")) Then lvi.SubItems.Add(CStr(dr("fichada_estado"))) Else lvi.SubItems.Add("")

                If fEsImpar(iCont) Then
                    lvi.BackColor = Color.LightGray
                    For Each si As ListViewItem.ListViewSubItem In lvi.SubItems
                        si.BackColor = Color.LightGray
                    Next
                End If
                lvRegistraciones.Items.Add(lvi)
                iCont += 1
            End While
            dr.Close()
        Catch ex As Exception
            MessageBox.Show("Error: " & ex.Message & ". CMD: " & cmd.CommandText, "Rutina pCargarRegistraciones", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Recomputes the anomalies of every result of the last processed day (res_fecha yyyyMMdd),
    ''' the same way pProcesarFichadas does after it links a punch: anomalies, then the
    ''' justification novelties, then the result is saved. That day may have been processed before
    ''' it ended.
    ''' </summary>
    Public Sub pRecalcularAnormalidadesUltimoProceso(ByVal sFecha As String, ByVal oCNX As OleDbConnection)
        Dim cmd As New OleDbCommand
        Dim dr As OleDbDataReader
        Dim lResultados As New List(Of Long)
        Dim res As cResultado
        Dim oPer As persona

        Try
            If oCNX.State = ConnectionState.Closed Then oCNX.Open()
            cmd.Connection = oCNX
            cmd.CommandText = "select idresultado from resultados where res_fecha = ? order by idresultado"
            cmd.Parameters.AddWithValue("?", If(sFecha, ""))
            dr = cmd.ExecuteReader
            While dr.Read
                lResultados.Add(dr("idresultado"))
            End While
            dr.Close()

            For Each lId As Long In lResultados
                Application.DoEvents()
                frmPrincipal.lblInfo.Text = "Recalculando anormalidades del " & Mid(sFecha, 7, 2) & "/" & Mid(sFecha, 5, 2) & "/" & Mid(sFecha, 1, 4)
                frmPrincipal.lblInfo.Refresh()
                res = fBuscarResultado(lId, oCNX)
                oPer = fBuscarPersona(res.idPersona, oCNX, oSistemaCFG)
                pActualizarResultado(fAplicarNovedadesJustificacion(fCalcularAnormalidades(res, oPer, oCNX), oCNX), oCNX, False)
            Next
        Catch ex As Exception
            MessageBox.Show("Error: " & ex.Message & ". CMD: " & cmd.CommandText, "Rutina pRecalcularAnormalidadesUltimoProceso", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub
#End Region

#Region "Agente"
    ''' <summary>
    ''' Name of an agent type (agente.id_tipo_agente).
    ''' </summary>
    Public Function fTipoAgenteIntStr(ByVal iTipo As Integer) As String
        Select Case iTipo
            Case EnuTipoAgente.Generico
                Return "Generico"
            Case EnuTipoAgente.Accesos
                Return "Accesos"
            Case EnuTipoAgente.Horarios
                Return "Horarios"
            Case EnuTipoAgente.Comedor
                Return "Comedor"
            Case Else
                Return "Sin tipo"
        End Select
    End Function

    ''' <summary>
    ''' Next time of day, HH:mm:ss, at which a scheduled task may run: now plus the frequency
    ''' (tipo "0" hours, "1" minutes, "2" seconds; "3", online, adds nothing), kept inside
    ''' Inicio–Fin. A time before Inicio, after Fin or past midnight becomes Inicio, so the task
    ''' waits for the start of the next window. sTarea "C" is the communication (comunicacionCFG);
    ''' any other value the automatic processing (cAsistenciaCFG, whose limits are minutes).
    ''' </summary>
    Public Function fCalcularProximaEjecucion(ByVal oAsistencia As cAsistenciaCFG, ByVal oComunicacion As comunicacionCFG, ByVal sTarea As String) As String
        Dim sInicio, sFin, sTipo As String
        Dim iCantidad As Integer
        Dim dAhora As Date = Now
        Dim dProxima As Date

        If sTarea = "C" Then
            sInicio = oComunicacion.Inicio
            sFin = oComunicacion.Fin
            sTipo = CStr(oComunicacion.FrecuenciaTipo)
            iCantidad = oComunicacion.FrecuenciaCantidad
        Else
            sInicio = fHoraIntStr(oAsistencia.ProcesoAutomaticoDesde) & ":00"
            sFin = fHoraIntStr(oAsistencia.ProcesoAutomaticoHasta) & ":00"
            sTipo = oAsistencia.ProcesoAutomaticoFrecuenciaTipo
            iCantidad = oAsistencia.ProcesoAutomaticoFrecuenciaCantidad
        End If

        Select Case sTipo
            Case tHORA
                dProxima = dAhora.AddHours(iCantidad)
            Case tMIN
                dProxima = dAhora.AddMinutes(iCantidad)
            Case tSEG
                dProxima = dAhora.AddSeconds(iCantidad)
            Case Else
                dProxima = dAhora
        End Select

        Dim sProxima As String = Format(dProxima, "HH:mm:ss")
        If dProxima.Date > dAhora.Date Or sProxima < sInicio Or sProxima > sFin Then
            sProxima = sInicio
        End If
        Return sProxima
    End Function
#End Region

End Module
End Namespace
