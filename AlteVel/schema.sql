-- Database schema for PostgreSQL: the tables and columns that the SQL in 001_AlteVel/src reads
-- and writes. No data.
-- Dates are stored in the text forms the code writes (for example 'YYYYMMDD' or 'dd/MM/yyyy'), so
-- date columns are varchar. The one exception is log_agente.fecha, which takes the DateTime of the
-- agent log record.
-- A serial id appears only where the code inserts rows without giving the id.

-- ---------------------------------------------------------------------------------------------
-- Current tables
-- ---------------------------------------------------------------------------------------------

CREATE TABLE empresa (
    id_empresa      integer PRIMARY KEY,
    razon_social    varchar,
    cuit            varchar
);

-- One row per agent (PC). frmPrincipal.pLeerCFG finds it by estacion, the Estacion= line of info.cfg.
CREATE TABLE agente (
    id_agente                   integer PRIMARY KEY,
    id_empresa                  integer,
    estacion                    varchar,
    frecuencia_prog             integer,
    tipo_frecuencia_prog        varchar,
    hora_inicio                 varchar,
    hora_fin                    varchar,
    id_tipo_ejecucion_agente    integer,
    envia_reg_ftp               varchar,
    envia_tareas_ftp            varchar,
    envia_reg_mail              varchar,
    envia_tareas_mail           varchar,
    mail_destino_tareas         varchar,
    mail_remitente              varchar,
    depurar                     varchar,
    depurar_log_reg_erroneas    varchar,
    depurar_log_tareas          varchar,
    depurar_log_registrador     varchar,
    depurar_log_general         varchar,
    cantidad_dias_depuracion    integer,
    hora_depuracion             integer,
    directorio_log              varchar,
    id_tipo_agente              integer,
    max_comandos_reloj          integer,
    fecha_baja                  varchar
);

-- The agent's log. The columns hold the fields of the cLogAgente record (idAgente, fecha,
-- RelojDescripcion, Descripcion) that modProsesamiento.fGrabarLogAgente writes.
CREATE TABLE log_agente (
    id_agente           integer,
    fecha               timestamp,
    reloj_descripcion   varchar,
    descripcion         varchar
);

CREATE TABLE parametro_general (
    id_parametro_general            integer PRIMARY KEY,
    id_empresa                      integer,
    timeout_lectura                 integer,
    timeout_serie                   integer,
    timeout_tcp                     integer,
    timeout_modem                   integer,
    reintentos                      integer,
    diff_hora_pc_reloj              integer,
    error_tecnico_comunicacion      integer,
    error_tecnico_registros         integer,
    error_fuera_hora                integer,
    elimina_horarios_duplicadas     varchar,
    elimina_accesos_duplicadas      varchar,
    elimina_genericos_duplicadas    varchar,
    elimina_comedor_duplicadas      varchar,
    diff_duplicada_horarios         integer,
    diff_duplicada_accesos          integer,
    diff_duplicada_comedor          integer,
    diff_duplicada_generico         integer,
    smtp_host                       varchar,
    smtp_puerto                     integer,
    ftp_host                        varchar,
    ftp_puerto                      integer,
    ftp_login                       varchar,
    ftp_clave                       varchar,
    smtp_ssl_tls                    varchar,
    timeout_session                 integer,
    paginacion                      integer,
    usuario_autenticacion           varchar,
    clave_autenticacion             varchar,
    ocultar_foto                    varchar,
    digitos_tarjeta                 integer,
    remitente                       varchar,
    sincro_huellas_bio_acc          varchar,
    sincro_huellas_bio_hor          varchar,
    fecha_baja                      varchar
);

CREATE TABLE usuario (
    id_usuario                  integer PRIMARY KEY,
    id_perfil                   integer,
    id_empresa                  integer,
    nombre                      varchar,
    apellido                    varchar,
    login                       varchar,
    clave                       varchar,
    id_idioma                   integer,
    usuario_alta                varchar,
    usuario_modif               varchar,
    mensajes_popup              varchar,
    cambiar_clave               varchar,
    email                       varchar,
    id_tipo_asignacion_grupo    integer,
    id_superior_inmediato       integer,
    es_usuario_ad               varchar,
    fecha_baja                  varchar
);

-- General.fAltaPersona takes the id from this sequence.
CREATE SEQUENCE seq_persona;

CREATE TABLE persona (
    id_persona              integer PRIMARY KEY,
    id_empresa              integer,
    id_tipo_persona         integer,
    nombre                  varchar,
    apellido                varchar,
    tarjeta                 varchar,
    email                   varchar,
    foto                    bytea,
    id_destino_sector       integer,
    id_perfil_acceso        integer,
    es_comensal             varchar,
    lista_exclusion         varchar,
    id_destino_empleado     integer,
    empresa_visita          varchar,
    control_personal        varchar,
    control_comedor         varchar,
    observacion             varchar,
    tarjeta_zk              varchar,
    legajo                  varchar,
    login                   varchar,
    clave                   varchar,
    control_acceso          varchar,
    nombre_corto            varchar,
    tipo_privilegio_reloj   integer,
    clave_reloj             varchar,
    id_superior_inmediato   integer,
    fecha_alta              varchar,
    fecha_baja              varchar,
    rostro_template         text,
    rostro_longitud         integer,
    rostro_template_fc      text,
    rostro_longitud_fc      integer,
    rostro_template_fpvl    text,
    rostro_longitud_fpvl    integer,
    -- cProcesamiento.CargarListaPersonas filters persona on these two older-style columns.
    per_fecha_alta          varchar,
    per_horario             integer
);

CREATE TABLE huella_persona (
    id_persona  integer,
    dedo        integer,
    huella      text
);

CREATE TABLE huella_persona_fc (
    id_persona  integer,
    dedo        integer,
    huella      text
);

CREATE TABLE huella_persona_fpvl (
    id_persona  integer,
    dedo        integer,
    huella      text
);

CREATE TABLE reloj (
    id_reloj                integer PRIMARY KEY,
    id_empresa              integer,
    id_agente               integer,
    id_fabrica              varchar,
    id_tipo_reloj           integer,
    id_tipo_comunicacion    varchar,
    descripcion             varchar,
    velocidad               varchar,
    touch                   varchar,
    activo                  varchar,
    filtro                  varchar,
    puerto_serie            varchar,
    ip_tcp                  varchar,
    puerto_tcp              integer,
    modelo_modem            varchar,
    telefono_modem          varchar,
    archivo_reg             varchar,
    archivo_mascara         varchar,
    actualizar_hora         varchar,
    envia_reg_mail          varchar,
    envia_reg_ftp           varchar,
    mail_destino            varchar,
    ftp_login               varchar,
    ftp_clave               varchar,
    domingo_uno             varchar,
    controla_permanencia    varchar,
    estado_default          varchar,
    clave_comunicacion      varchar,
    id_tipo_acceso_reloj    integer,
    borrar_al_descargar     varchar DEFAULT 'N',   -- read as text by the reading passes; the clock screen doesn't set it
    tiempo_acceso           integer,
    es_lector               varchar,
    id_reloj_asoc           integer,
    reloj_asistencia        varchar,
    es_enrolador            varchar DEFAULT 'N',   -- likewise
    fecha_baja              varchar
);

-- Commands queued for a clock, run in id_lote, orden order and deleted by id_lote.
CREATE TABLE lote_agente (
    id_lote     integer,
    id_reloj    integer,
    orden       integer,
    cmd         varchar,
    params      varchar
);

CREATE TABLE grupo (
    id_grupo    integer PRIMARY KEY,
    descripcion varchar,
    fecha_baja  varchar
);

CREATE TABLE agrupacion (
    id_empresa  integer,
    descripcion varchar,
    fecha_baja  varchar
);

CREATE TABLE rel_grupo_persona (
    id_grupo    integer,
    id_persona  integer
);

CREATE TABLE rel_grupo_usuario (
    id_grupo    integer,
    id_usuario  integer
);

CREATE TABLE rel_reloj_usuario (
    id_reloj    integer,
    id_usuario  integer
);

-- ---------------------------------------------------------------------------------------------
-- Older tables that code still reads or writes
-- ---------------------------------------------------------------------------------------------

CREATE TABLE personas (
    idpersona               serial PRIMARY KEY,
    per_apellido            varchar,
    per_nombre              varchar,
    per_nombre_corto        varchar,
    per_numero              integer,
    per_tarjeta             bigint,
    per_agrupacion1         integer,
    per_agrupacion2         integer,
    per_agrupacion3         integer,
    per_horario             integer,
    per_legajo              varchar,
    per_categoria           integer,
    per_inicio_rotacion     varchar,
    per_extras              varchar,
    per_sabado_ingles       varchar,
    per_primera_ultima      varchar,
    per_fecha_alta          varchar,
    per_fecha_baja          varchar,
    per_idperfil            integer,
    per_tipo_persona        integer,
    per_privilegio_reloj    integer,
    per_destino             integer,
    per_empresa_visita      varchar,
    per_vencimiento1        varchar,
    per_vencimiento2        varchar,
    per_tipo                integer
);

CREATE TABLE huella (
    id_persona  integer
);

CREATE TABLE registradores (
    idreloj                 serial PRIMARY KEY,
    rel_descripcion         varchar,
    rel_numero              varchar,
    rel_modelo              varchar,
    rel_tipo_comunicacion   integer,
    rel_ip                  varchar,
    rel_tcp                 integer,
    rel_serie               varchar,
    rel_velocidad           varchar,
    rel_archivo             varchar,
    rel_clave               varchar,
    rel_activo              boolean,
    rel_estacion            integer,
    rel_estado              varchar
);

CREATE TABLE comandos (
    cmd_idreloj     integer,
    cmd_comando     varchar,
    cmd_descripcion varchar
);

CREATE TABLE estaciones (
    idestacion      serial PRIMARY KEY,
    est_descripcion varchar
);

CREATE TABLE usuarios (
    usuario_id          integer PRIMARY KEY,
    usuario_apellido    varchar,
    usuario_nombre      varchar,
    usuario_login       varchar
);

CREATE TABLE auditoria (
    aud_fecha       varchar,
    aud_idusuario   integer,
    aud_funcion     varchar,
    aud_antes       varchar,
    aud_despues     varchar,
    aud_operacion   varchar
);

-- Punches: fichada_fecha is 'YYYYMMDD', fichada_hora is minutes since midnight.
CREATE TABLE fichadas (
    idfichada           serial PRIMARY KEY,
    fichada_fecha       varchar,
    fichada_hora        integer,
    fichada_numero      varchar,
    fichada_registrador varchar,
    fichada_evento      varchar,
    fichada_estado      varchar,
    fichada_idpersona   integer,
    fichada_idreloj     integer
);

CREATE TABLE resultados (
    idresultado             serial PRIMARY KEY,
    res_fecha               varchar,
    res_idpersona           integer,
    res_tipo_horario        varchar,
    res_calculo             varchar,
    res_tole1               integer,
    res_tole2               integer,
    res_tols1               integer,
    res_tols2               integer,
    res_pausa_descontar     varchar,
    res_pausa_paga_extras   varchar,
    res_e1                  integer,
    res_e2                  integer,
    res_s1                  integer,
    res_s2                  integer,
    res_exe                 integer,
    res_exs                 integer,
    res_paue                integer,
    res_paus                integer,
    res_paut                integer,
    res_ext1                integer,
    res_ext2                integer,
    res_ext3                integer,
    res_anore1              varchar,
    res_anore2              varchar,
    res_anors1              varchar,
    res_anors2              varchar,
    res_cantidad1           integer,
    res_cantidad2           integer,
    res_cantidad3           integer,
    res_concepto1           integer,
    res_concepto2           integer,
    res_concepto3           integer,
    res_entrada_tope        integer,
    res_feriadoextras       varchar,
    res_feriadonormales     varchar,
    res_autorizacion_extras varchar,
    res_idferiado           integer,
    res_justificacion1      integer,
    res_justificacion2      integer,
    res_justificacion3      integer,
    res_justificacion4      integer,
    res_cambio_dia          integer,
    res_idhorario           integer,
    res_sabado_ingles       varchar,
    res_primera_ultima      varchar,
    res_feriado_cruce_dia   varchar,
    res_feriado_manana      varchar,
    res_observacion         varchar
);

CREATE TABLE fichadasresultado (
    idresultado         integer,
    fichada_res_fecha   varchar,
    fichada_res_hora    integer
);

CREATE TABLE horarios (
    idhorario               integer PRIMARY KEY,
    hor_codigo              varchar,
    hor_descripcion         varchar,
    hor_tipo                varchar,
    hor_calculo             varchar,
    hor_tole1               integer,
    hor_tole2               integer,
    hor_tols1               integer,
    hor_tols2               integer,
    hor_pausa_descontar     varchar,
    hor_pausa_paga_extra    varchar
);

CREATE TABLE jornadas_partidas (
    idjornada       integer PRIMARY KEY,
    jor_idhorario   integer,
    jor_diasstr     varchar,
    jor_diasnum     integer,
    jor_e1          integer,
    jor_e2          integer,
    jor_s1          integer,
    jor_s2          integer,
    jor_exe         integer,
    jor_exs         integer,
    jor_ext1        integer,
    jor_ext2        integer,
    jor_ext3        integer
);

CREATE TABLE jornadas_corridas (
    idjornada           integer PRIMARY KEY,
    jor_idhorario       integer,
    jor_diasstr         varchar,
    jor_diasnum         integer,
    jor_e1              integer,
    jor_s1              integer,
    jor_exe             integer,
    jor_exs             integer,
    jor_ext1            integer,
    jor_ext2            integer,
    jor_ext3            integer,
    jor_pausa_e         integer,
    jor_pausa_s         integer,
    jor_pausa_tiempo    integer
);

CREATE TABLE jornadas_flexibles (
    idjornada           integer PRIMARY KEY,
    jor_idhorario       integer,
    jor_diasstr         varchar,
    jor_diasnum         integer,
    jor_concepto1       integer,
    jor_concepto2       integer,
    jor_concepto3       integer,
    jor_cantidad1       integer,
    jor_cantidad2       integer,
    jor_cantidad3       integer,
    jor_entrada_tope    integer,
    jor_cambio_dia      integer
);

CREATE TABLE categorias (
    idcategoria         serial PRIMARY KEY,
    cat_descripcion     varchar,
    cat_ausencia        varchar,
    cat_tarde           varchar,
    cat_anticipada      varchar,
    cat_psp             varchar,
    cat_pausa           varchar,
    cat_pausa_horario   varchar,
    cat_feriado         varchar,
    cat_franco          varchar
);

CREATE TABLE justificaciones (
    idjustificacion         serial PRIMARY KEY,
    jus_codigo              varchar,
    jus_descripcion         varchar,
    jus_pagahoras           varchar,
    jus_exportacion_horas   varchar,
    jus_exportacion_veces   varchar,
    jus_premio              integer
);

CREATE TABLE feriados (
    idferiado           serial PRIMARY KEY,
    fer_fecha           varchar,
    fer_fechastr        varchar,
    fer_descripcion     varchar,
    fer_paganormales    varchar,
    fer_pagaferiado     varchar,
    fer_cruce_dia       varchar
);

CREATE TABLE novedades (
    idnovedad               serial PRIMARY KEY,
    nov_descripcion         varchar,
    nov_desde               varchar,
    nov_hasta               varchar,
    nov_desdestr            varchar,
    nov_hastastr            varchar,
    nov_tipo                varchar,
    nov_afecta              varchar,
    nov_horario             integer,
    nov_justificacion       integer,
    nov_anormalidad         integer,
    nov_fer_paga_normales   varchar,
    nov_fer_paga_extras     varchar,
    nov_fer_cruce_dia       varchar
);

CREATE TABLE rel_novedad_persona (
    idnovedad   integer,
    idpersona   integer
);

CREATE TABLE conceptos (
    idconcepto          serial PRIMARY KEY,
    con_etiqueta        varchar,
    con_tipo            varchar,
    con_exportacion     varchar,
    con_codigo          varchar,
    con_ul              integer,
    con_tolerancia      integer,
    con_seleccionable   varchar
);

CREATE TABLE agrupacion1 (
    idagrupacion1       integer PRIMARY KEY,
    agrup1_codigo       varchar,
    agrup1_descripcion  varchar
);

CREATE TABLE agrupacion2 (
    idagrupacion2       integer PRIMARY KEY,
    agrup2_descripcion  varchar
);

CREATE TABLE agrupacion3 (
    idagrupacion3       integer PRIMARY KEY,
    agrup3_descripcion  varchar
);

-- Access control (horacc_desde/hasta are minutes since midnight).
CREATE TABLE accesoshorarios (
    idhorario           serial PRIMARY KEY,
    horacc_codigo       varchar,
    horacc_descripcion  varchar,
    horacc_desde        integer,
    horacc_hasta        integer,
    horacc_lunes        boolean,
    horacc_martes       boolean,
    horacc_miercoles    boolean,
    horacc_jueves       boolean,
    horacc_viernes      boolean,
    horacc_sabado       boolean,
    horacc_domingo      boolean
);

CREATE TABLE accesosaccesos (
    idacceso        integer PRIMARY KEY,
    acc_descripcion varchar,
    acc_codigo      varchar
);

CREATE TABLE rel_acceso_registradores (
    idacceso    integer,
    idreloj     integer
);

CREATE TABLE accesosperfiles (
    idperfil        integer PRIMARY KEY,
    per_descripcion varchar
);

CREATE TABLE accesosrelperfilregistradoreshorarios (
    idperfil    integer,
    idreloj     integer,
    idhorario1  integer,
    idhorario2  integer
);

CREATE TABLE accesosnotificaciones (
    idnotificacion  integer PRIMARY KEY,
    not_codigo      varchar,
    not_descripcion varchar,
    not_mail        boolean,
    not_pantalla    boolean
);

-- Settings tables that only General.fControlBD (the table upgrade routine) updates.
CREATE TABLE cfgasistencia (
    asis_nocturnas_discriminar  varchar,
    asis_leer_reloj_al_procesar varchar
);

CREATE TABLE cfgcomunicacion (
    com_formato_salida  varchar,
    com_formato_sap     varchar
);
