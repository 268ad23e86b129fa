' Keeps the program's shared state and code tables, and provides the startup and person routines
' built on them. pInicializarAplicacion creates every global object and then calls
' pLeerInfoBasicaAplicacion, which fills oSistemaCFG and oComunicacionCFG from info.cfg. That
' order is required, because the reader writes into objects that must already exist. The constants
' are mostly pairs of a stored code and a display label (t… and msg…). CargarListaPersona and
' fAltaPersona both work on a persona table through an OleDb connection passed in, and
' fAltaPersona scopes its checks with oSistemaCFG.EmpresaID.
Option Strict Off
Option Explicit On

Imports System.IO
Namespace AlteVel
Partial Module General
    ''' <summary>
    ''' Created in pInicializarAplicacion and filled by pLeerInfoBasicaAplicacion; its EmpresaID
    ''' scopes the duplicate checks and the insert in fAltaPersona.
    ''' </summary>
    Public oSistemaCFG As sistemaCFG
    Public oAccesosCFG As cAccesosCFG
    ''' <summary>
    ''' Module-wide connection. CargarListaPersona and fAltaPersona take a parameter with the same
    ''' name, which hides this field inside them.
    ''' </summary>
    Public oCNX As OleDb.OleDbConnection
    ''' <summary>
    ''' Receives the output format and the three only-fingerprints, only-attendance and only-access
    ''' flags from info.cfg.
    ''' </summary>
    Public oComunicacionCFG As comunicacionCFG
    Public oAsistenciaCFG As cAsistenciaCFG
    Public oPersona As persona
    Public oRegistrador As cRegistrador
    Public oUsuarioLogueado As cUsuario
    Public oUsuario As cUsuario
    Public oGrupo As cGrupo
    Public oJustificacion As cJustificacion
    Public oFeriado As cFeriado
    Public oCategoria As cCatergoria
    Public oNovedad As cNovedad
    Public oHorario As cHorario
    Public oJornada As cJornada
    ''' <summary>
    ''' Its Fichadas and lConceptosExpo lists are created at startup, so callers can add to them
    ''' without creating them first.
    ''' </summary>
    Public oResultadoMMD As cResultado
    Public oFiltro As cFiltroReporte
    Public oConceptos As List(Of cConcepto)
    Public oEstacion As cEstacion
    Public sPRODUCTO As String
    Public oRockey As cLlaveProteccion

    Public oHorarioAccesos As cHorarioAccesos
    Public oAcceso As cAcceso
    Public oNotificacion As cNotificacion
    Public oPerfilAcceso As cPerfilAcceso
    Public operfilaccesodetalle As cPerfilAccesoDetalle
    Public bTimerMonitoreo As Boolean

    ''' <summary>
    ''' Product names, compared with values such as sPRODUCTO.
    ''' </summary>
    Public Const pOpcom As String = "Opcom XXI"
    Public Const pF22 As String = "F22 Net"
    Public Const pAsisXXI As String = "Asis XXI"
    Public Const pAsisWP As String = "Asis WP"
    Public Const pChekinXXI As String = "Chekin XXI"
    Public Const pAsisChekinXXI As String = "Asis / Chekin XXI"
    Public Const pF22ChekinXXI As String = "F22net / Chekin XXI"
    Public Const pAlteVel As String = "AlteVel"

    ''' <summary>
    ''' Time unit codes, kept as strings rather than numbers.
    ''' </summary>
    Public Const tMIN As String = "1"
    Public Const tHORA As String = "0"
    Public Const tSEG As String = "2"
    Public Const tONLINE As String = "3"

    Public Const tHORAS As String = "H"
    Public Const tVECES As String = "V"

    ''' <summary>
    ''' Form modes (view, new, edit, refresh), each paired with a caption where one exists.
    ''' </summary>
    Public Const tVIEW As Int32 = 0
    Public Const tNEW As Int32 = 1
    Public Const tEDIT As Int32 = 2
    Public Const msgNEW As String = "Alta"
    Public Const msgEDIT As String = "Edicion"
    Public Const tREFRESH As Int32 = 3

    ''' <summary>
    ''' Result codes are zero or negative, so fAltaPersona can return either one of them or a
    ''' positive new id; callers test the result against eOK.
    ''' </summary>
    Public Const eID As Int32 = -1
    Public Const eApynom As Int32 = -2
    Public Const eTarjeta As Int32 = -3
    Public Const eIDEnroll As Int32 = -4
    Public Const eNombreCorto As Int32 = -5
    Public Const eDES As Int32 = -6
    Public Const eIP As Int32 = -7
    Public Const eLOGIN As Int32 = -8
    Public Const eCODIGO As Int32 = -9
    Public Const eLEGAJO As Int32 = -10
    Public Const eDESCONOCIDO As Int32 = -11
    Public Const eOK As Int32 = 0
    Public Const strOK As String = "OK"

    ''' <summary>
    ''' Numeric device model ids with their display names below.
    ''' </summary>
    Public Const mOPTUM As Int32 = 1
    Public Const mCHK2 As Int32 = 2
    Public Const mRUGBY As Int32 = 3
    Public Const mTEMPUS As Int32 = 4
    Public Const mPE As Int32 = 5
    Public Const mTFT As Int32 = 7
    Public Const mBW As Int32 = 8
    Public Const mCHK3 As Int32 = 9
    Public Const mCHK34 As Int32 = 10
    Public Const mSBXPC As Int32 = 11
    Public Const mFPCLOCK As Int32 = 12
    Public Const mFPVL As Int32 = 13

    Public Const msgOPTUM As String = "OPTUM"
    Public Const msgTEMPUS As String = "TEMPUS"
    Public Const msgRUGBY As String = "RUGBY"
    Public Const msgBW As String = "ZK - BW"
    Public Const msgTFT As String = "ZK - TFT"
    Public Const msgCHK2 As String = "Chekin II"
    Public Const msgCHK3 As String = "Chekin XXI"
    Public Const msgCHK34 As String = "Chekin 34"
    Public Const msgSBXPC As String = "Cronos FC"
    Public Const msgFP_CLOCK As String = "Cronos FP"
    Public Const msgFP_VL As String = "Cronos VL"
    Public Const msgPE As String = "Punto de Entrada"

    ''' <summary>
    ''' Connection type codes paired with their labels.
    ''' </summary>
    Public Const tSERIE As Int32 = 1
    Public Const tETH As Int32 = 2
    Public Const tUSB As Int32 = 3
    Public Const msgSERIE As String = "Serie"
    Public Const msgETH As String = "Ethernet"
    Public Const msgUSB As String = "USB"

    Public Const tPEN As Int32 = 2

    Public Const pVIEW As Int32 = 1
    Public Const pABM As Int32 = 0
    Public Const pCOM As Int32 = 2
    '   label
    Public Const tEMPRESA As String = "E"
    Public Const tPERSONA As String = "P"
    Public Const msgCambioHorario As String = "Cambio de horario"
    Public Const msgJustificacion As String = "Justificacion"
    Public Const msgAutorizacion As String = "Autorizacion"
    Public Const msgFeriado As String = "Feriado"
    '  horario = 11**
    Public Const tJUS As String = "J"
    Public Const tCH As String = "H"
    Public Const tFER As String = "F"
    Public Const tAUT As String = "A"
    ' tipos de horarios
    Public Const tFP As String = "1"
    Public Const tFC As String = "2"
    Public Const tFF As String = "3"
    Public Const tRP As String = "4"
    Public Const tRC As String = "5"
    Public Const tRF As String = "6"
    Public Const tSH As String = "7"
    Public Const msgFP As String = "F.Partido"
    Public Const msgFC As String = "F.Corrido"
    Public Const msgFF As String = "F.Flexible"
    Public Const msgRP As String = "R.Partido"
    Public Const msgRC As String = "R.Corrido"
    Public Const msgRF As String = "R.Flexible"
    Public Const msgSH As String = "Sin horario"
    ' asistencia
    Public Const tTEO As String = "T"
    Public Const tREAL As String = "R"
    Public Const tNO As String = "N"
    Public Const tSI As String = "S"
    ' tipo para pausas
    Public Const tPARCIAL As String = "P"
    Public Const tTOTAL As String = "T"
    ' mensajes
    Public Const msgPARCIAL As String = "Parcial"
    Public Const msgTOTAL As String = "Total"
    Public Const msgTEO As String = "Teorica"
    Public Const msgREAL As String = "Real"
    Public Const msgNODES As String = "No descontar"
    ' detalles
    Public Const tAUSENTE As String = "A"
    Public Const tIMPAR As String = "I"
    Public Const tTARDE As String = "T"
    Public Const tANTICIPADO As String = "S"
    Public Const tFALTAREG As String = "R"
    Public Const tPSP As String = "P"
    Public Const tPAUSA_HORARIO As String = "H"
    Public Const tPAUSA_EXCESO As String = "E"

    Public Const msgAUSENTE As String = "A"
    Public Const msgIMPAR As String = "I"
    Public Const msgTARDE As String = "T"
    Public Const msgANTICIPADO As String = "S"
    Public Const msgFALTAREG As String = "R"
    Public Const msgPSP As String = "P"
    Public Const msgPAUSA_HORARIO As String = "H"
    Public Const smgPAUSA_EXCESO As String = "E"
    ' conceptos
    Public Const cptoNormales As Int32 = 1
    Public Const cptoExtrasId3 As Int32 = 3
    Public Const cptoExtrasId4 As Int32 = 4
    Public Const cptoExtrasId5 As Int32 = 5
    Public Const cptoExtrasFeriado As Int32 = 6

    Public Const cptoNocturnas As Int32 = 24

    Public Const cptoNocturnasNormales As Int32 = 2
    Public Const cptoNocturnasExtrasId3 As Int32 = 7
    Public Const cptoNocturnasExtrasId4 As Int32 = 8
    Public Const cptoNocturnasExtrasId5 As Int32 = 9
    Public Const cptoPausa As Int32 = 10
    Public Const cptoPausaExceso As Int32 = 11
    Public Const cptoTarde As Int32 = 12
    Public Const cptoAnticipada As Int32 = 13
    Public Const cptoAusencia As Int32 = 14
    Public Const cptoPosibles As Int32 = 15
    Public Const cptoReales As Int32 = 16
    Public Const cptoDAusencia As Int32 = 17
    Public Const cptoVTarde As Int32 = 18
    Public Const cptoVAnticipada As Int32 = 19
    Public Const cptoDTrabajados As Int32 = 20
    Public Const cptoDFeriadoNoTrabajado As Int32 = 21
    Public Const cptoDFeriado As Int32 = 22
    Public Const cptoPremio As Int32 = 23
    Public Const cptoExtrasFeriadoNocturnas As Int32 = 25
    '   herramientas
    ' 1000 reportes
    Public Const tENTSAINF As String = "Entradas y Salidas"
    Public Const tANORMINF As String = "Parte Diario"
    Public Const tRESHOINF As String = "Resumen de horas a liquidar"
    Public Const tFICHAINF As String = "Ficha Individual"
    ' 2000 exportacion
    Public Const tSSJJ As String = "Exportacion a SSJJ"
    Public Const tASISPRO As String = "AsisPRO-10"
    Public Const tASISPRO9 As String = "AsisPRO-9"
    Public Const tASISXXI As String = "AsisXXI"
    ' 3000 conexiones
    '4000 otros
    Public Const tEXCEL As String = "EXCEL"
    Public Const tPDF As String = "PDF"

    Public Const tPERIODO As String = "Periodo"
    Public Const tFECHA As String = "Fecha"
    Public Const tPER As String = "Persona"
    ' ordenamiento
    Public Const ordLEGAJO As String = "Legajo"
    Public Const ordFECHA As String = "Fecha"
    Public Const ordAPYNOM As String = "Apellido, nombre"
    Public Const ordVISITADO As String = "Visitado"
    Public Const ordEmpVISITA As String = "Empresa visita"
    Public Const ordREGISTRADOR As String = "Registrador"
    ' emulacion
    Public Const frmCRONOS As String = "C"
    Public Const frmPEN As String = "P"
    Public Const frmCRONOS8 As String = "8"
    Public Const frmCRONOS10 As String = "0"
    Public Const frmSAP As String = "S"
    Public Const frmSAP1 As String = "Z"
    Public Const frmSAP2 As String = "L"
    Public Const frmNN As String = "N"
    Public Const frmSOFTLAND As String = "T"
    Public Const frmWELROVO As String = "F"
    Public Const frmZK2008 As String = "Z"
    Public Const msgZK2008 As String = "ZK-2008"
    Public Const msgCRONOS As String = "CRONOS"
    Public Const msgPEN As String = "PEN-ZK"
    Public Const msgNN As String = "REIWIN"
    Public Const msgCRONOS8 As String = "CRONOS 8"
    Public Const msgCRONOS10 As String = "CRONOS 10"
    Public Const msgSAP As String = "SAP Dalsalor"
    Public Const msgSAP1 As String = "SAP JalviRo"
    Public Const msgSAP2 As String = "SAP JalviRo 2"
    Public Const msgSOFTLAND As String = "SOFTLAND"
    Public Const msgWELROVO As String = "WELROVO"

    ''' <summary>
    ''' Status filter codes: missing justification, with anomalies, without anomalies and all.
    ''' </summary>
    Public Const estFALTAJUS As String = "F"
    Public Const estCONANOR As String = "C"
    Public Const estSINANOR As String = "S"
    Public Const estTODOS As String = "T"

    ' definicion de roles
    Public Const tFICHADOR As Int32 = 0
    Public Const tENROLADOR As Int32 = 1
    Public Const tADMINISTRADOR As Int32 = 2
    Public Const tSUPERVISOR As Int32 = 3
    '   label
    Public Const msgFichador As String = "Fichador"
    Public Const msgEnrolador As String = "Enrolador"
    Public Const msgAdministrador As String = "Administrador"
    Public Const msgSupervisor As String = "Supervisor"
    '   alerta
    Public Const altOK As Int32 = 0
    Public Const altERR As Int32 = 1
    Public Const altADV As Int32 = 2
    '  evento text
    Public Const tEZK As String = "0"
    Public Const tSZK As String = "1"
    Public Const tEPZK As String = "2"
    Public Const tSPZK As String = "3"
    Public Const tSEZK As String = "255"
    Public Const tEH As String = "11"
    Public Const tEI As String = "12"
    Public Const tSaH As String = "21"
    Public Const tSaI As String = "22"
    Public Const tPA As String = "13"
    Public Const tPSU As String = "15"
    Public Const tPF As String = "14"
    Public Const tASC As String = "30"
    Public Const tAFH As String = "31"
    Public Const tARE As String = "32"
    Public Const tABD As String = "33"
    Public Const tAFI As String = "34"
    Public Const tEM As String = "42"
    Public Const tSM As String = "43"
    Public Const tEO As String = "20"
    Public Const tSO As String = "21"
    '   consola
    Public Const tEPersonas As String = "100"
    Public Const tEAlertas As String = "101"
    '   label
    Public Const msgEM As String = "E-Manual"
    Public Const msgSM As String = "S-Manual"
    Public Const msgEZK As String = "Entrada ZK"
    Public Const msgSZK As String = "Salida ZK"
    Public Const msgEPZK As String = "Sale pausa ZK"
    Public Const msgSPZK As String = "Entra pausa ZK"
    Public Const msgSEZK As String = "Sin evento ZK"
    Public Const msgEH As String = "E-Habilitada"
    Public Const msgEI As String = "E-Inhabilitada"
    Public Const msgSaH As String = "S-Habilitada"
    Public Const msgSaI As String = "S-Inhabilitada"
    Public Const msgPA As String = "P-Abierta"
    Public Const msgPSU As String = "P-Sin Uso"
    Public Const msgPF As String = "P-Forzada"
    Public Const msgASC As String = "AT-Sin Comunicacion"
    Public Const msgAFH As String = "AT-F.Hora"
    Public Const msgARE As String = "AT-Reg. Erroneos"
    Public Const msgEPersonas As String = "Eventos de Personas"
    Public Const msgEAlarmas As String = "Eventos de Alarmas"
    Public Const msgABD As String = "AT-Insercion BD"
    Public Const msgAFI As String = "AT-Fichada Invalida"
    '   EO
    Public Const msgEO As String = "E-Optum"
    Public Const msgSO As String = "S-Optum"

    '$$$ PARA ACCESOS $$$
    ' definicion de estados para persona
    Public Const estHAB As Int32 = 1
    Public Const estINH As Int32 = 2
    Public Const estACC As Int32 = 3
    '   label
    Public Const msgHAB As String = "Habilitado"
    Public Const msgINH As String = "Inhabilitado"
    Public Const msgACC As String = "Por accesos"
    ' definicion de tipos de persona
    Public Const tEMPLEADO As Int32 = 0
    Public Const tPERMANENTE As Int32 = 1
    Public Const tVISITA As Int32 = 2
    Public Const ttodos As Int32 = 3
    '   label
    Public Const msgEMPLEADO As String = "Empleado"
    Public Const msgPERMANENTE As String = "Permanente"
    Public Const msgVISITA As String = "Visita"

    '$$$ PARA ACCOP $$$
    Public Const bdSQL As String = "SQL-Server"
    Public Const bdPG As String = "PostgreSQL"
    Public Const bdORACLE As String = "Oracle"
    Public Const bdFB As String = "Firebird"

    ''' <summary>
    ''' Ways to show durations; frmHORA is a .NET custom time format string.
    ''' </summary>
    Public Const frmHORA As String = "HH:mm"
    Public Const frmDECIMAL As String = "Decimal"
    Public Const frmMINUTO As String = "Minutos"

    ''' <summary>
    ''' Reads info.cfg from the executable's folder into oSistemaCFG and oComunicacionCFG. If the
    ''' file is missing, it first creates one with defaults. It must run after
    ''' pInicializarAplicacion has created both objects.
    ''' </summary>
    Public Sub pLeerInfoBasicaAplicacion()
        Dim strNAmeFileInfo As String = My.Application.Info.DirectoryPath & "\info.cfg"  'Ruta y archivo donde crear el INI
        Dim strLineaInfo As String    ' Cadena de texto para meter las lineas
        Dim sTMP() As String

        ' The default file has thirteen lines in the same fixed order that the reader below
        ' consumes them.
        If Not File.Exists(strNAmeFileInfo) Then
            Dim myWriter As New System.IO.StreamWriter(strNAmeFileInfo)
            myWriter.WriteLine("Estacion=Sin Estacion")
            myWriter.WriteLine("serverCC=localhost")
            myWriter.WriteLine("motorCC=PostgreSQL")
            myWriter.WriteLine("passCC=masterkey")
            myWriter.WriteLine("userCC=SYSDBA")
            myWriter.WriteLine("bdCC=cronos")
            myWriter.WriteLine("Cerrar=N")
            myWriter.WriteLine("LogTimerComunicacion=S")
            myWriter.WriteLine("FormatoSalida=C")
            myWriter.WriteLine("SoloHuellas=N")
            myWriter.WriteLine("SoloAsistencia=N")
            myWriter.WriteLine("SoloAccesos=N")
            myWriter.WriteLine("PuertoCC=5432")
            myWriter.Close()
        End If

        ' Values are read by position, not by key, so a reordered or missing line puts values into
        ' the wrong settings.
        Dim myReader As New System.IO.StreamReader(strNAmeFileInfo)

        strLineaInfo = myReader.ReadLine()
        ' At end of file ReadLine returns Nothing, which VB treats as equal to "", so both a blank
        ' line and a short file fall back to the default shown.
        If strLineaInfo = "" Then strLineaInfo = "Estacion=Sin Estacion"
        ' Split has no limit here, so only the text between the first and second "=" is kept; a
        ' line with no "=" yields one element, and sTMP(1) then throws, with nothing in this
        ' routine to catch it.
        sTMP = Split(strLineaInfo, "=")
        oSistemaCFG.Estacion = sTMP(1)

        strLineaInfo = myReader.ReadLine()
        If strLineaInfo = "" Then strLineaInfo = "serverCC=localhost"
        sTMP = Split(strLineaInfo, "=")
        oSistemaCFG.serverCC = sTMP(1)

        strLineaInfo = myReader.ReadLine()
        If strLineaInfo = "" Then strLineaInfo = "motorCC=PostgreSQL"
        sTMP = Split(strLineaInfo, "=")
        oSistemaCFG.motorCC = sTMP(1)

        strLineaInfo = myReader.ReadLine()
        If strLineaInfo = "" Then strLineaInfo = "passCC=masterkey"
        ' A limit of 2 keeps every "=" after the first inside the value: "passCC=a=b" gives "a=b",
        ' where the other lines would give "a".
        sTMP = Split(strLineaInfo, "=", 2)
        oSistemaCFG.passCC = sTMP(1)

        strLineaInfo = myReader.ReadLine()
        If strLineaInfo = "" Then strLineaInfo = "userCC=SYSDBA"
        sTMP = Split(strLineaInfo, "=")
        oSistemaCFG.userCC = sTMP(1)

        strLineaInfo = myReader.ReadLine()
        If strLineaInfo = "" Then strLineaInfo = "bdCC=cronos"
        sTMP = Split(strLineaInfo, "=")
        oSistemaCFG.bdCC = sTMP(1)

        strLineaInfo = myReader.ReadLine()
        If strLineaInfo = "" Then strLineaInfo = "Cerrar=N"
        sTMP = Split(strLineaInfo, "=")
        ' Only an exact uppercase "S" turns the flag on; "s", "Y" or anything else gives False.
        If sTMP(1) = "S" Then
            oSistemaCFG.CerrarAlterminar = True
        Else
            oSistemaCFG.CerrarAlterminar = False
        End If

        strLineaInfo = myReader.ReadLine()
        If strLineaInfo = "" Then strLineaInfo = "LogTimerComunicacion=S"
        sTMP = Split(strLineaInfo, "=")
        ' Same rule as above: only "S" enables communication timer logging.
        If sTMP(1) = "S" Then
            oSistemaCFG.LogTimerComunicacion = True
        Else
            oSistemaCFG.LogTimerComunicacion = False
        End If

        strLineaInfo = myReader.ReadLine()
        If strLineaInfo = "" Then strLineaInfo = "FormatoSalida=C"
        sTMP = Split(strLineaInfo, "=")
        ' Stored as the raw single-character code, to be matched against the frm… constants.
        oComunicacionCFG.FormatoSalida = sTMP(1)

        strLineaInfo = myReader.ReadLine()
        If strLineaInfo = "" Then strLineaInfo = "SoloHuellas=N"
        sTMP = Split(strLineaInfo, "=")
        ' The three Solo… settings are copied as text ("N" by default) and not turned into
        ' Booleans.
        oComunicacionCFG.SoloHuellas = sTMP(1)

        strLineaInfo = myReader.ReadLine()
        If strLineaInfo = "" Then strLineaInfo = "SoloAsistencia=N"
        sTMP = Split(strLineaInfo, "=")
        oComunicacionCFG.SoloAsistencia = sTMP(1)

        strLineaInfo = myReader.ReadLine()
        If strLineaInfo = "" Then strLineaInfo = "SoloAccesos=N"
        sTMP = Split(strLineaInfo, "=")
        oComunicacionCFG.SoloAccesos = sTMP(1)

        strLineaInfo = myReader.ReadLine()
        If strLineaInfo = "" Then strLineaInfo = "PuertoCC=5432"
        sTMP = Split(strLineaInfo, "=")
        ' The port is the thirteenth line; the default file writes the standard PostgreSQL port.
        oSistemaCFG.puertoCC = sTMP(1)

        ' Marks startup as in progress once the configuration has been loaded.
        oSistemaCFG.Inicializando = True
        myReader.Close()

        ' These labels on frmPrincipal report progress. Each Refresh repaints at once, so the text
        ' shows during startup. " OK " is reached only if every line above ran without throwing.
        frmPrincipal.lblProcesando.Text = "Leer info basica"
        frmPrincipal.lblProcesando.Refresh()
        frmPrincipal.lblInfo.Text = " OK "
        frmPrincipal.lblInfo.Refresh()
    End Sub

    ''' <summary>
    ''' Creates every shared object, resets the change flags and the communication error counter,
    ''' and reads the configuration last.
    ''' </summary>
    Public Sub pInicializarAplicacion()
        oSistemaCFG = New sistemaCFG
        oSistemaCFG.CambioAgr = False
        oSistemaCFG.CambioCFG = False
        oComunicacionCFG = New comunicacionCFG
        oComunicacionCFG.Cambio = False
        oComunicacionCFG.contadorErroresComunicacion = 0
        oAsistenciaCFG = New cAsistenciaCFG
        oAsistenciaCFG.Cambio = False

        oAccesosCFG = New cAccesosCFG
        oAccesosCFG.Cambio = False
        oPersona = New persona
        oRegistrador = New cRegistrador
        oUsuarioLogueado = New cUsuario
        oUsuario = New cUsuario
        oGrupo = New cGrupo
        oJustificacion = New cJustificacion
        oFeriado = New cFeriado
        oCategoria = New cCatergoria
        oNovedad = New cNovedad
        oHorario = New cHorario
        oJornada = New cJornada
        oResultadoMMD = New cResultado
        ' cResultado's lists are created here rather than by the object itself, so they start
        ' empty and not Nothing.
        oResultadoMMD.Fichadas = New List(Of cFichada)
        oResultadoMMD.lConceptosExpo = New List(Of cConceptoExpo)
        oFiltro = New cFiltroReporte
        oConceptos = New List(Of cConcepto)
        oEstacion = New cEstacion
        oRockey = New cLlaveProteccion

        oHorarioAccesos = New cHorarioAccesos
        oAcceso = New cAcceso
        oNotificacion = New cNotificacion
        oPerfilAcceso = New cPerfilAcceso
        operfilaccesodetalle = New cPerfilAccesoDetalle
        ' Both objects run their own setup right after construction, before any configuration is
        ' read.
        oAcceso.Inicializar()
        oPerfilAcceso.Inicializar()

        ' Must stay last, because it writes into oSistemaCFG and oComunicacionCFG, which are
        ' created above.
        pLeerInfoBasicaAplicacion()
    End Sub

    ''' <summary>
    ''' Rebuilds lvPersonas from the rows that sComando returns. The query must return the columns
    ''' Id_Persona, legajo, apellido, nombre, nombre_corto, tarjeta and tarjeta_zk, or the read
    ''' fails and the error is shown.
    ''' </summary>
    Public Sub CargarListaPersona(ByVal sComando As String, ByRef lvPersonas As ListView, ByVal oCNX As System.Data.OleDb.OleDbConnection)
        Dim dr As OleDb.OleDbDataReader
        Dim cmd As New OleDb.OleDbCommand
        Try
            Dim iCuenta As Integer
            ' Columns and items are cleared on every call, so the view always matches the latest
            ' query only.
            lvPersonas.Columns.Clear()
            lvPersonas.Clear()
            ' Seven columns; the order of the SubItems.Add calls below must match them.
            lvPersonas.Columns.Add("ID", 45, HorizontalAlignment.Left)
            lvPersonas.Columns.Add(ordLEGAJO, 90, HorizontalAlignment.Left)
            lvPersonas.Columns.Add("Apellido", 150, HorizontalAlignment.Left)
            lvPersonas.Columns.Add("Nombre", 150, HorizontalAlignment.Left)
            lvPersonas.Columns.Add("Nombre Corto", 100, HorizontalAlignment.Left)
            lvPersonas.Columns.Add("ID Fichada", 90, HorizontalAlignment.Left)
            lvPersonas.Columns.Add("Tarjeta ZK", 80, HorizontalAlignment.Left)
            ' Opens the connection only when it is closed, and leaves it open afterwards for later
            ' callers.
            If oCNX.State = ConnectionState.Closed Then
                oCNX.Open()
            End If
            cmd.Connection = oCNX

            'Ejecutamos la consulta, para eso lo usamos.
            cmd.CommandText = sComando
            dr = cmd.ExecuteReader
            iCuenta = 0

            While dr.Read
                Dim lvi As New ListViewItem
                ' Id_Persona is read without a null check, unlike the other columns.
                lvi.Text = dr("Id_Persona") ' y lenamos las columnas con mas datos
                ' Null columns become "" so every row keeps exactly six subitems, which the
                ' indexes 1 to 6 below rely on.
                If Not IsDBNull(dr("legajo")) Then lvi.SubItems.Add(dr("legajo")) Else lvi.SubItems.Add("")
                If Not IsDBNull(dr("apellido")) Then lvi.SubItems.Add(dr("apellido")) Else lvi.SubItems.Add("")
                If Not IsDBNull(dr("nombre")) Then lvi.SubItems.Add(dr("nombre")) Else lvi.SubItems.Add("")
                If Not IsDBNull(dr("nombre_corto")) Then lvi.SubItems.Add(dr("nombre_corto")) Else lvi.SubItems.Add("")
                If Not IsDBNull(dr("tarjeta")) Then
                    ' tarjeta fills the "ID Fichada" column; values comparing at or below "0",
                    ' such as "0", show as blank.
                    If Not (dr("tarjeta") <= "0") Then lvi.SubItems.Add(dr("tarjeta")) Else lvi.SubItems.Add("")
                Else
                    lvi.SubItems.Add("")
                End If
                If Not IsDBNull(dr("tarjeta_zk")) Then lvi.SubItems.Add(dr("tarjeta_zk")) Else lvi.SubItems.Add("")

                ' iCuenta is the zero-based row index passed to Funciones.fEsImpar; when that
                ' returns True, the item and all six subitems are painted light gray.
                If Funciones.fEsImpar(iCuenta) Then
                    lvi.BackColor = Color.LightGray
                    lvi.SubItems(1).BackColor = Color.LightGray
                    lvi.SubItems(2).BackColor = Color.LightGray
                    lvi.SubItems(3).BackColor = Color.LightGray
                    lvi.SubItems(4).BackColor = Color.LightGray
                    lvi.SubItems(5).BackColor = Color.LightGray
                    lvi.SubItems(6).BackColor = Color.LightGray
                End If
                lvPersonas.Items.Add(lvi)
                iCuenta = iCuenta + 1
            End While
            dr.Close()
        Catch ex As Exception
            ' Any failure, including a missing column, ends the loading; rows already added stay,
            ' and the message includes the SQL that was run.
            MessageBox.Show("error " & ex.Message & " CMD: " & cmd.CommandText, "Rutina CargarListaPersona", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Inserts a person and returns the new id_persona, or a negative e… code when a duplicate is
    ''' found or eDESCONOCIDO on a database error. bControl adds the name and legajo checks. Checks
    ''' run in order: name, short name, ZK card, enrol id, legajo. The name, short name and card
    ''' checks return as soon as they match.
    ''' </summary>
    Public Function fAltaPersona(ByVal oCNX As OleDb.OleDbConnection, ByVal oPersona As persona, ByVal bControl As Boolean) As Int32
        ' Starts at eOK (0); each check overwrites it only when a matching row exists.
        Dim ok As Int32 = 0
        Dim cmd As New OleDb.OleDbCommand
        Dim dr As OleDb.OleDbDataReader
        Try
            If oCNX.State = ConnectionState.Closed Then
                oCNX.Open()
            End If
            cmd.Connection = oCNX
            ' With bControl, rejects an active person (fecha_baja null) of the same company with
            ' identical surname and first name.
            If bControl Then
                ' Single quotes are doubled so names such as O'Neil stay inside the SQL string
                ' literal.
                cmd.CommandText = "select * from persona WHERE fecha_baja is null AND id_empresa = " & oSistemaCFG.EmpresaID & " AND apellido = '" & Replace(oPersona.Apellido, "'", "''") & "' and nombre  = '" & Replace(oPersona.Nombre, "'", "''") & "'"

                dr = cmd.ExecuteReader
                ' Any row returned is enough; the loop only records that a match exists.
                While dr.Read
                    ok = eApynom
                End While
                dr.Close()
                If ok < eOK Then Return ok
            End If
            ' An empty short name skips this check, so several people may share the empty value.
            If oPersona.NombreCorto <> "" Then
                cmd.CommandText = "select * from persona WHERE fecha_baja is null AND id_empresa = " & oSistemaCFG.EmpresaID & " AND nombre_corto = '" & Replace(oPersona.NombreCorto, "'", "''") & "'"
                dr = cmd.ExecuteReader
                While dr.Read
                    ok = eNombreCorto
                End While
                dr.Close()
                If ok < eOK Then Return ok
            End If
            ' Rows whose tarjeta_zk is '0' or null are left out, so an unset card never counts as
            ' a duplicate.
            cmd.CommandText = "select * from persona WHERE fecha_baja is null AND id_empresa = " & oSistemaCFG.EmpresaID & " AND  tarjeta_zk = '" & Replace(oPersona.Tarjeta, "'", "''") & "' and not (tarjeta_zk = '0'  or tarjeta_zk is null)"
            dr = cmd.ExecuteReader
            While dr.Read
                ok = eTarjeta
            End While
            dr.Close()
            If ok < eOK Then Return ok

            ' -1 means no enrol id. The id is matched as stored and padded to five digits (42 and
            ' '00042'), as fBuscarPersonaIdEnroll does.
            If oPersona.IDEnroll <> -1 Then
                cmd.CommandText = "select * from persona WHERE fecha_baja is null AND id_empresa = " & oSistemaCFG.EmpresaID & " AND (tarjeta = ? or tarjeta = ?)"
                cmd.Parameters.AddWithValue("?", CStr(oPersona.IDEnroll))
                cmd.Parameters.AddWithValue("?", Format(oPersona.IDEnroll, "00000"))
                dr = cmd.ExecuteReader
                ' Parameters are cleared right away, because the same command object is reused
                ' below with SQL that has no placeholders.
                cmd.Parameters.Clear()
                ' This match does not return here: ok keeps eIDEnroll, unless the legajo check
                ' below overwrites it with eLEGAJO, and the test after that check returns it.
                While dr.Read
                    ok = eIDEnroll
                End While
                dr.Close()
            End If

            ' si viene del servidor no controlo legajo
            If bControl Then
                ' The legajo check covers every row in persona, including other companies and
                ' people with a fecha_baja.
                cmd.CommandText = "select * from persona where legajo = '" & Replace(oPersona.Legajo, "'", "''") & "'"
                dr = cmd.ExecuteReader
                While dr.Read
                    ok = eLEGAJO
                End While
                dr.Close()
            End If

            ' Returns eIDEnroll or eLEGAJO from the two checks above; if both matched, eLEGAJO is
            ' returned.
            If ok < eOK Then Return ok
            ' Every person added here is stored as permanent, whatever type the caller set; the
            ' caller's object is changed as well.
            oPersona.TipoPersona = tPERMANENTE
            'aca  el IDEnroll esta en Fingerprint
            Dim sTarjeta As String
            ' An enrol id of zero or less is stored as SQL null; 42 is stored as '42', not padded,
            ' although the check above also matches '00042'.
            If oPersona.IDEnroll <= 0 Then sTarjeta = "null" Else sTarjeta = "'" & oPersona.IDEnroll & "'"
            ' The enrol id goes into the tarjeta column and oPersona.Tarjeta into tarjeta_zk; the
            ' id comes from PostgreSQL's seq_persona sequence.
            cmd.CommandText = "insert into persona (id_persona, apellido, nombre, nombre_corto, tarjeta, tarjeta_zk, fecha_alta, legajo, id_tipo_persona, tipo_privilegio_reloj, id_empresa) values " & _
            "(NEXTVAL('seq_persona'),'" & Replace(oPersona.Apellido, "'", "''") & "','" & Replace(oPersona.Nombre, "'", "''") & "','" & Replace(oPersona.NombreCorto, "'", "''") & "'," & sTarjeta & ",'" & Replace(oPersona.Tarjeta, "'", "''") & "','" & Replace(oPersona.FechaAlta, "'", "''") & "','" & Replace(oPersona.Legajo, "'", "''") & "'," & oPersona.TipoPersona & ", " & oPersona.PrivilegioReloj & ", " & oSistemaCFG.EmpresaID & ")"
            ' One affected row means success; if none, ok stays 0.
            If cmd.ExecuteNonQuery > 0 Then
                ok = eOK
            End If
            If ok = eOK Then
                ' The new id is the value NEXTVAL gave this connection's insert, whatever other
                ' stations insert meanwhile, and becomes the return value.
                cmd.CommandText = "select currval('seq_persona') as ultimoID"
                dr = cmd.ExecuteReader
                While dr.Read
                    ' The sequence value is converted implicitly to Int32, which Option Strict Off
                    ' allows, and becomes the return value.
                    ok = dr("ultimoID")
                End While
                dr.Close()
            End If
        Catch oEx As OleDb.OleDbException
            ok = eDESCONOCIDO
            MessageBox.Show("Se ha producido el error: " & oEx.Message & ". cmd: " & cmd.CommandText, "Rutina fAltaPersona", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
        Return ok
    End Function

End Module
End Namespace
