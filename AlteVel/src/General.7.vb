' Brings an existing Access database, reached through OleDb, up to the layout the rest of the
' program reads and writes. It adds missing columns and tables, widens some text columns, creates
' indexes and corrects a few stored values, using Jet DDL types such as COUNTER, MEMO, BIT and
' LONG. A single function, fControlBD, runs one fixed sequence of statements through a single
' reused OleDbCommand. Most steps are guarded by fControlCampo or fControlTabla, or sit in a Try
' whose Catch drops the error, so running it again on an up-to-date database mostly ends in
' ignored failures. Each successful change is announced in a MessageBox, and new indexes are
' reported together, one box per batch.
Imports AxFP_CLOCKLib
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports System.Data
Imports System.Data.SqlClient

Namespace AlteVel
Partial Module General

    ''' <summary>
    ''' Applies every schema step in order against fCNX and returns bRes. Steps are independent:
    ''' each has its own Try, so a failed statement does not stop the later ones. The exceptions are
    ''' the product-specific concepto update and the per_idperfil null fill, which have no Try. A
    ''' failure there propagates to the caller and skips everything after it.
    ''' </summary>
    Function fControlBD(ByVal fCNX As OleDb.OleDbConnection) As Boolean
        ' One command object serves every step. Each block overwrites CommandText before calling
        ' ExecuteNonQuery, so no statement text carries over from one block to the next.
        Dim fCmd As New OleDb.OleDbCommand
        ' Never reassigned below, so any call that reaches the Return gives True. A caller cannot
        ' use the result to tell whether any step failed.
        Dim bRes As Boolean = True
        ' Collects the names of the indexes that were actually created, so the summary box lists
        ' only new ones. It is reset before each of the two index batches.
        Dim sAux As String

        ' The command is bound to fCNX and the connection is opened only if it is closed. An error
        ' while opening is swallowed here, and each later ExecuteNonQuery then fails inside its
        ' own Try.
        Try
            fCmd.Connection = fCNX
            If fCNX.State = ConnectionState.Closed Then
                fCNX.Open()
            End If
        Catch ex As Exception
        End Try

        ' Pattern used for most columns: ask fControlCampo about the column and table, and run the
        ' ALTER only when it answers False. The confirmation box follows ExecuteNonQuery inside
        ' the same Try, so it appears only when the statement did not throw.
        If fControlCampo("cat_pausa_horario", "categorias", fCNX) = False Then
            Try
                ' ADD COLUMN leaves existing rows with NULL in the new column. This block sets no
                ' default value, unlike the later blocks that follow the ALTER with an UPDATE.
                fCmd.CommandText = "ALTER TABLE categorias ADD COLUMN cat_pausa_horario TEXT(1)"
                fCmd.ExecuteNonQuery()
                MessageBox.Show("Se agrego el campo cat_pausa_horario  en la tabla categorias.", "Actualizacion de base de datos.", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
            End Try
        End If

        ' Adds a one-character permiso column to usuarios. Several more permiso_* columns further
        ' down are added the same way.
        If fControlCampo("permiso_procesos", "usuarios", fCNX) = False Then
            Try
                fCmd.CommandText = "ALTER TABLE usuarios ADD COLUMN permiso_procesos TEXT(1)"
                fCmd.ExecuteNonQuery()
                MessageBox.Show("Se agrego el campo permiso_procesos  en la tabla usuarios.", "Actualizacion de base de datos.", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
            End Try
        End If


        ' Two integer columns are added to cfgAsistencia, each checked and added separately. If
        ' one ALTER fails, the other can still succeed.
        If fControlCampo("asis_extras_maximo", "cfgAsistencia", fCNX) = False Then
            Try
                fCmd.CommandText = "ALTER TABLE cfgAsistencia ADD COLUMN asis_extras_maximo INT"
                fCmd.ExecuteNonQuery()
                MessageBox.Show("Se agrego el campo asis_extras_maximo  en la tabla cfgAsistencia.", "Actualizacion de base de datos.", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
            End Try
        End If

        If fControlCampo("asis_extras_minimo", "cfgAsistencia", fCNX) = False Then
            Try
                fCmd.CommandText = "ALTER TABLE cfgAsistencia ADD COLUMN asis_extras_minimo INT"
                fCmd.ExecuteNonQuery()
                MessageBox.Show("Se agrego el campo asis_extras_minimo  en la tabla cfgAsistencia.", "Actualizacion de base de datos.", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
            End Try
        End If

        ' Adds a one-character column to cfgAsistencia, without filling existing rows.
        If fControlCampo("asis_proceso_en_ejecucion", "cfgAsistencia", fCNX) = False Then
            Try
                fCmd.CommandText = "ALTER TABLE cfgAsistencia ADD COLUMN asis_proceso_en_ejecucion TEXT(1)"
                fCmd.ExecuteNonQuery()
                MessageBox.Show("Se agrego el campo asis_proceso_en_ejecucion  en la tabla cfgAsistencia.", "Actualizacion de base de datos.", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
            End Try
        End If

        ' Adds a one-character column to resultados. Existing rows keep NULL because no UPDATE
        ' follows.
        If fControlCampo("res_sabado_ingles", "resultados", fCNX) = False Then
            Try
                fCmd.CommandText = "ALTER TABLE resultados ADD COLUMN res_sabado_ingles TEXT(1)"
                fCmd.ExecuteNonQuery()
                MessageBox.Show("Se agrego el campo res_sabado_ingles en la tabla resultados.", "Actualizacion de base de datos.", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
            End Try
        End If


        ' The column is eight characters wide. Any value written into it must fit TEXT(8).
        If fControlCampo("per_fecha_baja", "personas", fCNX) = False Then
            Try
                fCmd.CommandText = "ALTER TABLE personas ADD COLUMN per_fecha_baja TEXT(8)"
                fCmd.ExecuteNonQuery()
                MessageBox.Show("Se agrego el campo per_fecha_baja en la tabla personas.", "Actualizacion de base de datos.", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
            End Try
        End If

        ' From here on, table checks are passed oCNX while fCmd still executes on fCNX. Both
        ' connections must refer to the same database, or the check and the CREATE TABLE will look
        ' at different files.
        If fControlTabla("Auditoria", oCNX) = False Then
            Try
                ' The table is created without a primary key or counter column. idAuditoria is a
                ' plain INTEGER, so this statement assigns it no value.
                fCmd.CommandText = "CREATE TABLE Auditoria (aud_Fecha DATETIME, aud_idusuario INTEGER, aud_funcion CHAR(15), aud_operacion CHAR(7), aud_antes CHAR(250), aud_despues CHAR(250), idAuditoria INTEGER);"
                fCmd.ExecuteNonQuery()
                MessageBox.Show("Se agrego con exito la tabla Auditoria", "Confirmacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
            End Try
        End If


        ' The table is created before the fecha column is added to expossjj below and before its
        ' fecha index is built. That order is what lets those later steps find the table.
        If fControlTabla("expoSSJJ", oCNX) = False Then
            Try
                fCmd.CommandText = "CREATE TABLE expoSSJJ (idPersona INTEGER, legajo CHAR(10), apynom CHAR(50), agrupacion1 CHAR(30), agrupacion2 CHAR(30), agrupacion3 CHAR(30), categoria CHAR(25), concepto_etiqueta CHAR(30), concepto_codigo CHAR(6),  concepto_expo CHAR(10) , concepto_tipo CHAR(1), concepto_valor INTEGER);"
                fCmd.ExecuteNonQuery()
                MessageBox.Show("Se agrego la tabla expoSSJJ con exito", "Control de base de datos", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
            End Try
        End If

        ' Table names here are written as expossjj while the table was created as expoSSJJ. Jet
        ' table names are not case-sensitive, so both spellings refer to the same table.
        If fControlCampo("fecha", "expossjj", fCNX) = False Then
            Try
                fCmd.CommandText = "ALTER TABLE expossjj ADD COLUMN fecha TEXT(8)"
                fCmd.ExecuteNonQuery()
                MessageBox.Show("Se agrego el campo fecha  en la tabla expoSSJJ.", "Actualizacion de base de datos.", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
            End Try
        End If

        ' These four ALTER COLUMN statements run on every call with no check first. Each one
        ' resets its rptanorminf column to text(100). Errors, for example a missing table, are
        ' ignored.
        Try
            fCmd.CommandText = "ALTER TABLE rptanorminf ALTER COLUMN anormalidades text(100)"
            fCmd.ExecuteNonQuery()
        Catch ex As Exception
        End Try


        Try
            fCmd.CommandText = "ALTER TABLE rptanorminf ALTER COLUMN justificaciones text(100)"
            fCmd.ExecuteNonQuery()
        Catch ex As Exception
        End Try


        Try
            fCmd.CommandText = "ALTER TABLE rptanorminf ALTER COLUMN fichadas text(100)"
            fCmd.ExecuteNonQuery()
        Catch ex As Exception
        End Try


        Try
            fCmd.CommandText = "ALTER TABLE rptanorminf ALTER COLUMN horario text(100)"
            fCmd.ExecuteNonQuery()
        Catch ex As Exception
        End Try

        ' Starts the first index batch. The first successful index assigns sAux and every later
        ' one appends with &=, so the entries keep the order in which the statements run.
        sAux = ""

        ' Each CREATE INDEX sits in its own Try, and the name is appended only after
        ' ExecuteNonQuery returns. An index whose name already exists on that table throws, so a
        ' repeat run adds nothing for it.
        Try
            fCmd.CommandText = "CREATE INDEX Fecha ON rptAnorminf (fecha)"
            fCmd.ExecuteNonQuery()
            sAux = "Fecha en la tabla rptAnormInf, "
        Catch ex As Exception
        End Try

        Try
            fCmd.CommandText = "CREATE INDEX legajo ON rptAnorminf (legajo)"
            fCmd.ExecuteNonQuery()
            sAux &= "legajo en la tabla rptAnormInf, "
        Catch ex As Exception
        End Try


        Try
            fCmd.CommandText = "CREATE INDEX Apynom ON rptAnorminf (Apynom)"
            fCmd.ExecuteNonQuery()
            sAux &= "apynom en la tabla rptAnormInf, "
        Catch ex As Exception
        End Try

        Try
            fCmd.CommandText = "CREATE INDEX Fecha ON rptEntSaInf (fecha)"
            fCmd.ExecuteNonQuery()
            sAux &= "fecha en la tabla rptEntSaInf, "
        Catch ex As Exception
        End Try

        Try
            fCmd.CommandText = "CREATE INDEX legajo ON rptEntSaInf (legajo)"
            fCmd.ExecuteNonQuery()
            sAux &= "legajo en la tabla rptEntSaInf, "
        Catch ex As Exception
        End Try


        Try
            fCmd.CommandText = "CREATE INDEX Apynom ON rptEntSaInf (Apynom)"
            fCmd.ExecuteNonQuery()
            sAux &= "apynom en la tabla rptEntSaInf, "
        Catch ex As Exception
        End Try


        Try
            fCmd.CommandText = "CREATE INDEX Fecha ON rptFichaInf (fecha)"
            fCmd.ExecuteNonQuery()
            sAux &= "fecha en la tabla rptFichaInf, "
        Catch ex As Exception
        End Try

        Try
            fCmd.CommandText = "CREATE INDEX legajo ON rptFichaInf (legajo)"
            fCmd.ExecuteNonQuery()
            sAux &= "legajo en la tabla rptFichaInf, "
        Catch ex As Exception
        End Try


        Try
            fCmd.CommandText = "CREATE INDEX Apynom ON rptFichaInf (Apynom)"
            fCmd.ExecuteNonQuery()
            sAux &= "apynom en la tabla rptFichaInf, "
        Catch ex As Exception
        End Try

        Try
            fCmd.CommandText = "CREATE INDEX legajo ON rptResHoInf (legajo)"
            fCmd.ExecuteNonQuery()
            sAux &= "legajo en la tabla rptResHoInf, "
        Catch ex As Exception
        End Try


        Try
            fCmd.CommandText = "CREATE INDEX Apynom ON rptResHoInf (Apynom)"
            fCmd.ExecuteNonQuery()
            sAux &= "apynom en la tabla rptResHoInf, "
        Catch ex As Exception
        End Try

        Try
            ' The last entry ends in a period instead of a comma. For example, if only the
            ' rptFichaInf legajo index and this one succeed, the box reads "Se crearon los
            ' indices: legajo en la tabla rptFichaInf, fecha en la tabla expoSSJJ. ".
            fCmd.CommandText = "CREATE INDEX fecha ON expoSSJJ (fecha)"
            fCmd.ExecuteNonQuery()
            sAux &= "fecha en la tabla expoSSJJ. "
        Catch ex As Exception
        End Try

        ' An empty sAux means no index in this batch was created, so no box is shown. On a
        ' database that already has them all, this batch stays silent.
        If sAux.Length > 0 Then
            MessageBox.Show("Se crearon los indices: " & sAux, "Actualizacion de base de datos.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

        ' A legajo TEXT(10) column is added to each of the four rpt*Inf tables, one check per
        ' table. One table failing does not block the others.
        If fControlCampo("legajo", "rptAnorminf", fCNX) = False Then
            Try
                fCmd.CommandText = "ALTER TABLE rptAnorminf ADD COLUMN legajo TEXT(10)"
                fCmd.ExecuteNonQuery()
                MessageBox.Show("Se agrego el campo legajo en la tabla rptAnorminf.", "Actualizacion de base de datos.", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
            End Try
        End If

        If fControlCampo("legajo", "rptEntSaInf", fCNX) = False Then
            Try
                fCmd.CommandText = "ALTER TABLE rptEntSaInf ADD COLUMN legajo TEXT(10)"
                fCmd.ExecuteNonQuery()
                MessageBox.Show("Se agrego el campo legajo en la tabla rptEntSaInf.", "Actualizacion de base de datos.", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
            End Try
        End If

        If fControlCampo("legajo", "rptFichaInf", fCNX) = False Then
            Try
                fCmd.CommandText = "ALTER TABLE rptFichaInf ADD COLUMN legajo TEXT(10)"
                fCmd.ExecuteNonQuery()
                MessageBox.Show("Se agrego el campo legajo en la tabla rptFichaInf.", "Actualizacion de base de datos.", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
            End Try
        End If

        If fControlCampo("legajo", "rptResHoInf", fCNX) = False Then
            Try
                fCmd.CommandText = "ALTER TABLE rptResHoInf ADD COLUMN legajo TEXT(10)"
                fCmd.ExecuteNonQuery()
                MessageBox.Show("Se agrego el campo legajo en la tabla rptResHoInf.", "Actualizacion de base de datos.", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
            End Try
        End If


        ' Two observaciones columns of 25 characters are added, to rptFichaInf and rptEntSaInf
        ' only.
        If fControlCampo("observaciones", "rptFichaInf", fCNX) = False Then
            Try
                fCmd.CommandText = "ALTER TABLE rptFichaInf ADD COLUMN observaciones TEXT(25)"
                fCmd.ExecuteNonQuery()
                MessageBox.Show("Se agrego el campo observaciones en la tabla rptFichaInf.", "Actualizacion de base de datos.", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
            End Try
        End If

        If fControlCampo("observaciones", "rptEntSaInf", fCNX) = False Then
            Try
                fCmd.CommandText = "ALTER TABLE rptEntSaInf ADD COLUMN observaciones TEXT(25)"
                fCmd.ExecuteNonQuery()
                MessageBox.Show("Se agrego el campo observaciones en la tabla rptEntSaInf.", "Actualizacion de base de datos.", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
            End Try
        End If

        ' Adds a column of up to 250 characters to cfgasistencia.
        If fControlCampo("asis_archivo_ssjj", "cfgasistencia", fCNX) = False Then
            Try
                fCmd.CommandText = "ALTER TABLE cfgasistencia ADD COLUMN asis_archivo_ssjj TEXT(250)"
                fCmd.ExecuteNonQuery()
                MessageBox.Show("Se agrego el campo asis_archivo_ssjj en la tabla cfgAsistencia.", "Actualizacion de base de datos.", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
            End Try
        End If

        ' The UPDATE sets 'N' on every row of cfgasistencia, giving a definite value to rows that
        ' already existed when the column was added. It shares the Try with the ALTER, so it runs
        ' only if the column was just created.
        If fControlCampo("asis_nocturnas_discriminar", "cfgasistencia", fCNX) = False Then
            Try
                fCmd.CommandText = "ALTER TABLE cfgasistencia ADD COLUMN asis_nocturnas_discriminar TEXT(1)"
                fCmd.ExecuteNonQuery()
                ' This UPDATE has no WHERE clause. It runs only on the call that adds the column,
                ' so it never overwrites values chosen later.
                fCmd.CommandText = "UPDATE cfgasistencia SET  asis_nocturnas_discriminar = 'N'"
                fCmd.ExecuteNonQuery()
                MessageBox.Show("Se agrego el campo asis_nocturnas_discriminar en la tabla cfgAsistencia.", "Actualizacion de base de datos.", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
            End Try
        End If

        ' Runs on every call and renames the stored aud_funcion value 'Cateforias' to
        ' 'Categorias'. Once no such rows remain, it changes nothing.
        Try
            fCmd.CommandText = "UPDATE auditoria SET  aud_funcion = 'Categorias' where aud_funcion = 'Cateforias'"
            fCmd.ExecuteNonQuery()
        Catch ex As Exception
        End Try


        ' Same add-then-default pattern: the new flag column in feriados is filled with 'N' for
        ' all existing rows.
        If fControlCampo("fer_cruce_dia", "feriados", fCNX) = False Then
            Try
                fCmd.CommandText = "ALTER TABLE feriados ADD COLUMN fer_cruce_dia TEXT(1)"
                fCmd.ExecuteNonQuery()
                fCmd.CommandText = "UPDATE feriados SET  fer_cruce_dia = 'N'"
                fCmd.ExecuteNonQuery()
                MessageBox.Show("Se agrego el campo fer_cruce_dia en la tabla FERIADOS.", "Actualizacion de base de datos.", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
            End Try
        End If


        ' resultados receives two flag columns, each defaulted to 'N' on all current rows. The
        ' defaulting happens only in the call that adds the column.
        If fControlCampo("res_feriado_cruce_dia", "resultados", fCNX) = False Then
            Try
                fCmd.CommandText = "ALTER TABLE resultados ADD COLUMN res_feriado_cruce_dia TEXT(1)"
                fCmd.ExecuteNonQuery()
                fCmd.CommandText = "UPDATE resultados SET  res_feriado_cruce_dia = 'N'"
                fCmd.ExecuteNonQuery()
                MessageBox.Show("Se agrego el campo res_feriado_cruce_dia en la tabla resultados.", "Actualizacion de base de datos.", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
            End Try
        End If


        If fControlCampo("res_feriado_manana", "resultados", fCNX) = False Then
            Try
                fCmd.CommandText = "ALTER TABLE resultados ADD COLUMN res_feriado_manana TEXT(1)"
                fCmd.ExecuteNonQuery()
                fCmd.CommandText = "UPDATE resultados SET  res_feriado_manana = 'N'"
                fCmd.ExecuteNonQuery()
                MessageBox.Show("Se agrego el campo res_feriado_manana en la tabla resultados.", "Actualizacion de base de datos.", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
            End Try
        End If


        ' Adds a flag column to novedades and fills 'N' into existing rows, in the same guarded
        ' way as the feriados column.
        If fControlCampo("nov_fer_cruce_dia", "novedades", fCNX) = False Then
            Try
                fCmd.CommandText = "ALTER TABLE novedades ADD COLUMN nov_fer_cruce_dia TEXT(1)"
                fCmd.ExecuteNonQuery()
                fCmd.CommandText = "UPDATE novedades SET  nov_fer_cruce_dia = 'N'"
                fCmd.ExecuteNonQuery()
                MessageBox.Show("Se agrego el campo nov_fer_cruce_dia en la tabla novedades.", "Actualizacion de base de datos.", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
            End Try
        End If


        ' Runs on every call and marks conceptos 7, 8 and 9 with con_seleccionable = 'N'. Any 'S'
        ' set on those rows elsewhere is reset on each run.
        Try
            fCmd.CommandText = "UPDATE conceptos SET  con_seleccionable = 'N' where idconcepto in (7,8,9) "
            fCmd.ExecuteNonQuery()
        Catch ex As Exception
        End Try


        ' The INSERT and DELETE share one Try, so if the INSERT throws, the DELETE does not run.
        ' The DELETE removes every concepto with idconcepto above 25, whichever rows those are.
        Try
            fCmd.CommandText = "INSERT INTO conceptos (con_etiqueta, con_tipo, con_exportacion, con_codigo, con_UL, con_tolerancia, con_seleccionable)  values ('Hs Ext Feriado Noct','H','','hEFerN',30,5,'N')"
            fCmd.ExecuteNonQuery()

            ' This runs on every call, so any concepto row above 25 is removed each time this
            ' function executes.
            fCmd.CommandText = "DELETE FROM conceptos WHERE idconcepto > 25"
            fCmd.ExecuteNonQuery()
        Catch ex As Exception
        End Try


        ' hNocFeriado and hDescuento are added as LONG columns to both rptreshoinf and
        ' rptfichainf. That makes four separate checks, each with its own box.
        If fControlCampo("hNocFeriado", "rptreshoinf", fCNX) = False Then
            Try
                fCmd.CommandText = "ALTER TABLE rptreshoinf ADD COLUMN hNocFeriado LONG"
                fCmd.ExecuteNonQuery()
                MessageBox.Show("Se agrego el campo hNocFeriado en la tabla rptreshoinf.", "Actualizacion de base de datos.", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
            End Try
        End If

        If fControlCampo("hNocFeriado", "rptfichainf", fCNX) = False Then
            Try
                fCmd.CommandText = "ALTER TABLE rptfichainf ADD COLUMN hNocFeriado LONG"
                fCmd.ExecuteNonQuery()
                MessageBox.Show("Se agrego el campo hNocFeriado en la tabla rptfichainf.", "Actualizacion de base de datos.", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
            End Try
        End If

        If fControlCampo("hDescuento", "rptfichainf", fCNX) = False Then
            Try
                fCmd.CommandText = "ALTER TABLE rptfichainf ADD COLUMN hDescuento LONG"
                fCmd.ExecuteNonQuery()
                MessageBox.Show("Se agrego el campo hDescuento en la tabla rptfichainf.", "Actualizacion de base de datos.", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
            End Try
        End If


        If fControlCampo("hDescuento", "rptreshoinf", fCNX) = False Then
            Try
                fCmd.CommandText = "ALTER TABLE rptreshoinf ADD COLUMN hDescuento LONG"
                fCmd.ExecuteNonQuery()
                MessageBox.Show("Se agrego el campo hDescuento en la tabla rptreshoinf.", "Actualizacion de base de datos.", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
            End Try
        End If

        ' The box is shown before the defaulting UPDATE. If that UPDATE throws, the user has
        ' already been told the column was added but the rows stay NULL.
        If fControlCampo("asis_leer_reloj_al_procesar", "cfgasistencia", fCNX) = False Then
            Try
                fCmd.CommandText = "ALTER TABLE cfgasistencia ADD COLUMN asis_leer_reloj_al_procesar text(1)"
                fCmd.ExecuteNonQuery()
                MessageBox.Show("Se agrego el campo asis_leer_reloj_al_procesar en la tabla cfgAsistencia.", "Actualizacion de base de datos.", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' Fills 'N' into every existing cfgasistencia row, so readers of this flag see a
                ' value rather than NULL.
                fCmd.CommandText = "UPDATE cfgasistencia SET asis_leer_reloj_al_procesar = 'N'"
                fCmd.ExecuteNonQuery()
            Catch ex As Exception
            End Try
        End If

        ' Runs on every call and sets hNocExtras4 in rptreshoinf to LONG. Errors are ignored.
        Try
            fCmd.CommandText = "ALTER TABLE rptreshoinf ALTER COLUMN hNocExtras4 LONG"
            fCmd.ExecuteNonQuery()
        Catch ex As Exception
        End Try


        ' idEstacion is a COUNTER, so Jet assigns its values on insert.
        If fControlTabla("Estaciones", fCNX) = False Then
            Try
                fCmd.CommandText = "CREATE TABLE Estaciones (idEstacion COUNTER, Est_Descripcion CHAR(25)) ;"
                fCmd.ExecuteNonQuery()
                MessageBox.Show("Se agrego con exito la tabla Estaciones", "Confirmacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
            End Try
        End If

        ' rel_estacion is defaulted to 0 on all existing registradores rows, right after the
        ' column is added.
        If fControlCampo("rel_estacion", "registradores", fCNX) = False Then
            Try
                fCmd.CommandText = "ALTER TABLE registradores ADD COLUMN rel_estacion LONG"
                fCmd.ExecuteNonQuery()
                MessageBox.Show("Se agrego el campo rel_estacion en la tabla registradores.", "Actualizacion de base de datos.", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' Runs only when the ALTER above succeeded, because both statements are in one
                ' Try.
                fCmd.CommandText = "UPDATE registradores SET rel_estacion = 0"
                fCmd.ExecuteNonQuery()
            Catch ex As Exception
            End Try
        End If

        ' Huellas is created with hue_dedo and hue_tmp. The unconditional ADD COLUMN statements
        ' for those two columns further down then fail and are ignored on such a database.
        If fControlTabla("Huellas", fCNX) = False Then
            Try
                fCmd.CommandText = "CREATE TABLE Huellas (idPersona LONG, hue_dedo CHAR(1), hue_tmp MEMO) ;"
                fCmd.ExecuteNonQuery()
                MessageBox.Show("Se agrego con exito la tabla Huellas", "Confirmacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
            End Try
        End If

        ' The concatenation builds "UPDATE personas SET  per_privilegio_reloj = 0", which zeroes
        ' the new column for all existing people.
        If fControlCampo("per_privilegio_reloj", "personas", fCNX) = False Then
            Try
                fCmd.CommandText = "ALTER TABLE personas ADD COLUMN per_privilegio_reloj LONG"
                fCmd.ExecuteNonQuery()
                MessageBox.Show("Se agrego el campo per_privilegio_reloj en la tabla personas.", "Actualizacion de base de datos.", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' The numeric 0 is turned into text by the & operator, so the SQL contains a bare
                ' 0 and no quotes.
                fCmd.CommandText = "UPDATE personas SET  per_privilegio_reloj = " & 0
                fCmd.ExecuteNonQuery()
            Catch ex As Exception
            End Try
        End If

        ' Adds a 15-character CHAR column to personas, with no default filled in.
        If fControlCampo("per_clave_reloj", "personas", fCNX) = False Then
            Try
                fCmd.CommandText = "ALTER TABLE personas ADD COLUMN per_clave_reloj CHAR(15)"
                fCmd.ExecuteNonQuery()
                MessageBox.Show("Se agrego el campo per_clave_reloj en la tabla personas.", "Actualizacion de base de datos.", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
            End Try
        End If

        ' Four more one-character permiso columns are added to usuarios below, each with its own
        ' check and box.
        If fControlCampo("permiso_mantenimiento", "usuarios", fCNX) = False Then
            Try
                fCmd.CommandText = "ALTER TABLE usuarios ADD COLUMN permiso_mantenimiento text(1)"
                fCmd.ExecuteNonQuery()
                MessageBox.Show("Se agrego el campo permiso_mantenimiento en la tabla usuarios.", "Actualizacion de base de datos.", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
            End Try
        End If

        If fControlCampo("permiso_estaciones", "usuarios", fCNX) = False Then
            Try
                fCmd.CommandText = "ALTER TABLE usuarios ADD COLUMN permiso_estaciones text(1)"
                fCmd.ExecuteNonQuery()
                MessageBox.Show("Se agrego el campo permiso_estaciones en la tabla usuarios.", "Actualizacion de base de datos.", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
            End Try
        End If

        If fControlCampo("permiso_download", "usuarios", fCNX) = False Then
            Try
                fCmd.CommandText = "ALTER TABLE usuarios ADD COLUMN permiso_download text(1)"
                fCmd.ExecuteNonQuery()
                MessageBox.Show("Se agrego el campo permiso_download en la tabla usuarios.", "Actualizacion de base de datos.", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
            End Try
        End If

        If fControlCampo("permiso_upload", "usuarios", fCNX) = False Then
            Try
                fCmd.CommandText = "ALTER TABLE usuarios ADD COLUMN permiso_upload text(1)"
                fCmd.ExecuteNonQuery()
                MessageBox.Show("Se agrego el campo permiso_upload en la tabla usuarios.", "Actualizacion de base de datos.", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
            End Try
        End If

        If fControlCampo("permiso_conceptos", "usuarios", fCNX) = False Then
            Try
                fCmd.CommandText = "ALTER TABLE usuarios ADD COLUMN permiso_conceptos text(1)"
                fCmd.ExecuteNonQuery()
                MessageBox.Show("Se agrego el campo permiso_conceptos en la tabla usuarios.", "Actualizacion de base de datos.", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
            End Try
        End If

        ' Adds the com_ftp_* columns to cfgComunicacion: a flag, a server name, an INT port, a
        ' user and a clave, each up to 50 characters where it is text.
        If fControlCampo("com_ftp", "cfgComunicacion", fCNX) = False Then
            Try
                fCmd.CommandText = "ALTER TABLE cfgComunicacion ADD COLUMN com_ftp text(1)"
                fCmd.ExecuteNonQuery()
                MessageBox.Show("Se agrego el campo com_ftp en la tabla cfgComunicacion.", "Actualizacion de base de datos.", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
            End Try
        End If

        If fControlCampo("com_ftp_server", "cfgComunicacion", fCNX) = False Then
            Try
                fCmd.CommandText = "ALTER TABLE cfgComunicacion ADD COLUMN com_ftp_server text(50)"
                fCmd.ExecuteNonQuery()
                MessageBox.Show("Se agrego el campo com_ftp_server en la tabla cfgComunicacion.", "Actualizacion de base de datos.", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
            End Try
        End If

        If fControlCampo("com_ftp_puerto", "cfgComunicacion", fCNX) = False Then
            Try
                fCmd.CommandText = "ALTER TABLE cfgComunicacion ADD COLUMN com_ftp_puerto INT"
                fCmd.ExecuteNonQuery()
                MessageBox.Show("Se agrego el campo com_ftp_puerto en la tabla cfgComunicacion.", "Actualizacion de base de datos.", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
            End Try
        End If

        If fControlCampo("com_ftp_usuario", "cfgComunicacion", fCNX) = False Then
            Try
                fCmd.CommandText = "ALTER TABLE cfgComunicacion ADD COLUMN com_ftp_usuario text(50)"
                fCmd.ExecuteNonQuery()
                MessageBox.Show("Se agrego el campo com_ftp_usuario en la tabla cfgComunicacion.", "Actualizacion de base de datos.", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
            End Try
        End If

        If fControlCampo("com_ftp_clave", "cfgComunicacion", fCNX) = False Then
            Try
                fCmd.CommandText = "ALTER TABLE cfgComunicacion ADD COLUMN com_ftp_clave text(50)"
                fCmd.ExecuteNonQuery()
                MessageBox.Show("Se agrego el campo com_ftp_clave en la tabla cfgComunicacion.", "Actualizacion de base de datos.", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
            End Try
        End If

        ' Adds com_formato_sap when it is missing. On a database that has neither this column nor
        ' com_formato_salida, it is created here and then moved into com_formato_salida by the
        ' last block of this function.
        If fControlCampo("com_formato_sap", "cfgComunicacion", fCNX) = False Then
            Try
                fCmd.CommandText = "ALTER TABLE cfgComunicacion ADD COLUMN com_formato_sap text(1)"
                fCmd.ExecuteNonQuery()
                MessageBox.Show("Se agrego el campo com_formato_sap en la tabla cfgComunicacion.", "Actualizacion de base de datos.", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
            End Try
        End If

        ' cfgAccesos is created with acc_SMTP_url already included. The separate check for that
        ' column just below then finds it, and applies only to a cfgAccesos built without it.
        If fControlTabla("cfgAccesos", oCNX) = False Then
            Try
                fCmd.CommandText = "CREATE TABLE cfgAccesos (acc_timeout BYTE, acc_reintentos BYTE, acc_duplicadas BIT, acc_lotecomandos INTEGER, acc_sincroauto BIT, acc_difmax BYTE, acc_mail_act BIT, acc_mail_AT_sincom BIT, acc_mail_AT_fuehor BIT, acc_mail_AT_ficerr BIT, acc_SMTP_url TEXT(255), acc_SMTP_pto LONG, acc_SMTP_usu TEXT(50), acc_SMTP_psw TEXT(50), acc_SMTP_rte TEXT(255), acc_SMTP_des TEXT(255), acc_ET_sincom BYTE, acc_ET_fuehor BYTE,  acc_ET_ficerr BYTE);"
                fCmd.ExecuteNonQuery()
                MessageBox.Show("Se agrego con exito la tabla cfgAccesos", "Confirmacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
            End Try
        End If

        ' Adds acc_SMTP_url to a cfgAccesos table that lacks it.
        If fControlCampo("acc_SMTP_url", "cfgAccesos", fCNX) = False Then
            Try
                fCmd.CommandText = "ALTER TABLE cfgAccesos ADD COLUMN acc_SMTP_url text(255)"
                fCmd.ExecuteNonQuery()
                MessageBox.Show("Se agrego el campo acc_SMTP_url en la tabla cfgAccesos.", "Actualizacion de base de datos.", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
            End Try
        End If

        ' cmd_comando is created at 255 characters, and the later ALTER COLUMN resets it to that
        ' width on every call.
        If fControlTabla("comandos", oCNX) = False Then
            Try
                fCmd.CommandText = "CREATE TABLE comandos (idComando COUNTER, cmd_idReloj LONG, cmd_comando TEXT (255), cmd_descripcion TEXT(50));"
                fCmd.ExecuteNonQuery()
                MessageBox.Show("Se agrego con exito la tabla comandos", "Confirmacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
            End Try
        End If

        ' From this block on, the Catch shows ex.Message in a box instead of dropping it. A
        ' failure here is visible to the user, but execution still continues.
        If fControlTabla("AlertasTEcnicos", oCNX) = False Then
            Try
                fCmd.CommandText = "CREATE TABLE AlertasTEcnicos (alr_fecha TEXT(8), alr_hora TEXT (8), alr_idReloj LONG, alr_descripcion TEXT(50), alr_informacion TEXT(100)); "
                fCmd.ExecuteNonQuery()
                MessageBox.Show("Se agrego con exito la tabla AlertasTEcnicos", "Confirmacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
                ' The text shown comes straight from the OleDb exception.
                MessageBox.Show("alertas tecnicos   " & ex.Message)
            End Try
        End If


        ' The permiso_accesos_* columns are checked through oCNX, while the ALTER still runs on
        ' fCmd over fCNX.
        If fControlCampo("permiso_accesos_cfg", "usuarios", oCNX) = False Then
            Try
                fCmd.CommandText = "ALTER TABLE usuarios ADD COLUMN permiso_accesos_cfg text(1)"
                fCmd.ExecuteNonQuery()
                MessageBox.Show("Se agrego con exito el campo permiso_accesos_cfg en la tabla usuarios", "Confirmacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
                MessageBox.Show("alertas tecnicos   " & ex.Message)
            End Try
        End If

        If fControlCampo("permiso_accesos_horarios", "usuarios", oCNX) = False Then
            Try
                fCmd.CommandText = "ALTER TABLE usuarios ADD COLUMN permiso_accesos_horarios text(1)"
                fCmd.ExecuteNonQuery()
                MessageBox.Show("Se agrego con exito el campo permiso_accesos_horarios en la tabla usuarios", "Confirmacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
                MessageBox.Show("alertas tecnicos   " & ex.Message)
            End Try
        End If


        If fControlCampo("permiso_accesos_accesos", "usuarios", oCNX) = False Then
            Try
                fCmd.CommandText = "ALTER TABLE usuarios ADD COLUMN permiso_accesos_accesos text(1)"
                fCmd.ExecuteNonQuery()
                MessageBox.Show("Se agrego con exito el campo permiso_accesos_accesos en la tabla usuarios", "Confirmacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
                MessageBox.Show("alertas tecnicos   " & ex.Message)
            End Try
        End If


        If fControlCampo("permiso_accesos_perfiles", "usuarios", oCNX) = False Then
            Try
                fCmd.CommandText = "ALTER TABLE usuarios ADD COLUMN permiso_accesos_perfiles text(1)"
                fCmd.ExecuteNonQuery()
                MessageBox.Show("Se agrego con exito el campo permiso_accesos_perfiles en la tabla usuarios", "Confirmacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
                MessageBox.Show("alertas tecnicos   " & ex.Message)
            End Try
        End If


        If fControlCampo("permiso_accesos_notificaciones", "usuarios", oCNX) = False Then
            Try
                fCmd.CommandText = "ALTER TABLE usuarios ADD COLUMN permiso_accesos_notificaciones text(1)"
                fCmd.ExecuteNonQuery()
                MessageBox.Show("Se agrego con exito el campo permiso_accesos_notificaciones en la tabla usuarios", "Confirmacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
                MessageBox.Show("alertas tecnicos   " & ex.Message)
            End Try
        End If


        ' horacc_desde and horacc_hasta are INT. The seven BIT columns hold one yes/no value per
        ' weekday, from lunes to domingo.
        If fControlTabla("AccesosHorarios", oCNX) = False Then
            Try
                fCmd.CommandText = "CREATE TABLE AccesosHorarios (idHorario COUNTER, horacc_codigo  TEXT(1), horacc_descripcion TEXT(30), horacc_desde INT, horacc_hasta INT,  horacc_lunes BIT, horacc_martes BIT, horacc_miercoles BIT, horacc_jueves BIT, horacc_viernes BIT, horacc_sabado BIT, horacc_domingo BIT)"
                fCmd.ExecuteNonQuery()
                MessageBox.Show("Se agrego con exito la tabla AccesosHorarios", "Confirmacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
                MessageBox.Show("Actualizacion de tablas: Creando tabla AccesosHorarios. Error: " & ex.Message)
            End Try
        End If

        ' Reopens oCNX before the product-specific update. That update has no Try, so an exception
        ' from it aborts the rest of fControlBD.
        If oCNX.State = ConnectionState.Closed Then oCNX.Open()
        ' When sPRODUCTO equals pF22, concepto 5 is set to 'N'. When it equals pAsisXXI or
        ' pAsisWP, concepto 5 is set to 'S'. For any other product the row is left untouched. This
        ' runs on every call.
        If sPRODUCTO = pF22 Then
            fCmd.CommandText = "UPDATE conceptos set con_seleccionable = 'N' where idconcepto = 5"
            fCmd.ExecuteNonQuery()
        ElseIf sPRODUCTO = pAsisXXI Or sPRODUCTO = pAsisWP Then
            fCmd.CommandText = "UPDATE conceptos set con_seleccionable = 'S' where idconcepto = 5"
            fCmd.ExecuteNonQuery()
        End If

        ' AccesosAccesos is created already including acc_codigo. The check below adds that column
        ' only to an AccesosAccesos table that lacks it.
        If fControlTabla("AccesosAccesos", oCNX) = False Then
            Try
                fCmd.CommandText = "CREATE TABLE AccesosAccesos(idAcceso COUNTER, acc_descripcion  TEXT(30), acc_codigo TEXT(6))"
                fCmd.ExecuteNonQuery()
                MessageBox.Show("Se agrego con exito la tabla AccesosAccesosos", "Confirmacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
                MessageBox.Show("Actualizacion de tablas: Creando tabla AccesosAccesos. Error: " & ex.Message)
            End Try
        End If

        ' Adds acc_codigo as TEXT(6), the same width used when the table is created.
        If fControlCampo("acc_codigo", "accesosaccesos", oCNX) = False Then
            Try
                fCmd.CommandText = "ALTER TABLE accesosaccesos ADD COLUMN acc_codigo TEXT(6)"
                fCmd.ExecuteNonQuery()
                MessageBox.Show("Se agrego con exito el campo acc_codigo en la tabla accesosaccesos", "Confirmacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
                MessageBox.Show("campo: acc_codigo, tabla: accesosaccesos. Error: " & ex.Message)
            End Try
        End If

        ' Rel_Acceso_Registradores pairs an idAcceso with an idReloj. It has no key or index of
        ' its own.
        If fControlTabla("Rel_Acceso_Registradores", oCNX) = False Then
            Try
                fCmd.CommandText = "CREATE TABLE Rel_Acceso_Registradores (idAcceso LONG, idReloj LONG)"
                fCmd.ExecuteNonQuery()
                MessageBox.Show("Se agrego con exito la tabla Rel_Acceso_Registradores", "Confirmacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
                MessageBox.Show("Actualizacion de tablas: Creando tabla Rel_Acceso_Registradores. Error: " & ex.Message)
            End Try
        End If

        ' Runs on every call and sets rel_ip to TEXT(255). When the ALTER throws, a warning box is
        ' shown but execution continues.
        Try
            If oCNX.State = ConnectionState.Closed Then oCNX.Open()
            fCmd.CommandText = "ALTER TABLE registradores ALTER COLUMN rel_ip TEXT(255)"
            fCmd.ExecuteNonQuery()
        Catch ex As Exception
            MessageBox.Show("No se pudo actualizar la tabla registradores. No se pudo ampliar el campo reg_ÏP a 255 caracteres.", "Control y actualizacion de base de datos", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

        ' Creates AccesosNotificaciones with a COUNTER key and columns of BIT, TEXT and LONG
        ' types.
        If fControlTabla("AccesosNotificaciones", oCNX) = False Then
            Try
                fCmd.CommandText = "CREATE TABLE AccesosNotificaciones (idNotificacion COUNTER, not_activa BIT , not_mail BIT, not_codigo TEXT(6), not_descripcion TEXT(20),  not_pantalla BIT, not_registrador LONG, not_evento TEXT (20), not_persona LONG, not_rtte TEXT(100) , not_dtno TEXT(100))"
                fCmd.ExecuteNonQuery()
                MessageBox.Show("Se agrego con exito la tabla AccesosNotificaciones", "Confirmacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
                MessageBox.Show("Actualizacion de tablas: Creando tabla AccesosNotificaciones. Error: " & ex.Message)
            End Try
        End If


        ' If AccesosPerfiles still has per_idReloj, the whole table is dropped, and all its rows
        ' with it. The next block then rebuilds the table with only idPerfil and per_descripcion.
        ' The drop must come first, or fControlTabla would still find the table and the rebuild
        ' would be skipped.
        If fControlCampo("per_idReloj", "AccesosPerfiles", oCNX) = True Then
            Try
                fCmd.CommandText = "DROP TABLE AccesosPerfiles"
                fCmd.ExecuteNonQuery()
            Catch ex As Exception
                MessageBox.Show("Actualizacion de tablas: Borrando tabla AccesosPerfiles. Errr: " & ex.Message)
            End Try
        End If

        ' Runs after the possible drop, so it creates the table both on a database without
        ' AccesosPerfiles and on one whose AccesosPerfiles was just removed.
        If fControlTabla("AccesosPerfiles", oCNX) = False Then
            Try
                fCmd.CommandText = "CREATE TABLE AccesosPerfiles (idPerfil COUNTER, per_descripcion TEXT(25))"
                fCmd.ExecuteNonQuery()
                MessageBox.Show("Se agrego con exito la tabla AccesosPerfiles", "Confirmacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
                MessageBox.Show("Actualizacion de tablas: Creando tabla AccesosPerfiles. Error: " & ex.Message)
            End Try
        End If

        ' Holds one row per perfil and reloj pair, with up to two horario ids. It starts empty
        ' when created.
        If fControlTabla("AccesosRelPerfilRegistradoresHorarios", oCNX) = False Then
            Try
                fCmd.CommandText = "CREATE TABLE AccesosRelPerfilRegistradoresHorarios (idPerfil LONG, idReloj LONG, idHorario1 LONG, idHorario2 LONG)"
                fCmd.ExecuteNonQuery()
                MessageBox.Show("Se agrego con exito la tabla AccesosRelPerfilRegistradoresHorarios", "Confirmacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
                MessageBox.Show("Actualizacion de tablas: Creando tabla AccesosRelPerfilRegistradoresHorarios. Error: " & ex.Message)
            End Try
        End If

        ' Starts the second index batch, covering resultados, fichadasResultado and fichadas. It
        ' uses the same build-and-report pattern as the first batch.
        sAux = ""

        Try
            fCmd.CommandText = "CREATE INDEX RFecha ON resultados (res_fecha)"
            fCmd.ExecuteNonQuery()
            sAux = "res_Fecha en la tabla resultados, "
        Catch ex As Exception
        End Try

        Try
            fCmd.CommandText = "CREATE INDEX RidPersona ON resultados (res_idPersona)"
            fCmd.ExecuteNonQuery()
            sAux &= "res_idPersona en la tabla resultados, "
        Catch ex As Exception
        End Try

        Try
            fCmd.CommandText = "CREATE INDEX FRfecha ON fichadasResultado (fichada_res_fecha)"
            fCmd.ExecuteNonQuery()
            sAux &= "fichada_res_fecha en la tabla fichadaResultado, "
        Catch ex As Exception
        End Try

        Try
            fCmd.CommandText = "CREATE INDEX FFecha ON fichadas (fichada_fecha)"
            fCmd.ExecuteNonQuery()
            sAux &= "fichada_fecha en la tabla fichada, "
        Catch ex As Exception
        End Try

        ' Shows its own summary box, separate from the first batch, and only if at least one of
        ' these four indexes was created.
        If sAux.Length > 0 Then
            MessageBox.Show("Se crearon los indices: " & sAux, "Actualizacion de base de datos.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

        ' Tries the ADD COLUMN on every call without checking first. On a database that already
        ' has per_idPerfil, the statement throws and is ignored.
        Try
            If oCNX.State = ConnectionState.Closed Then oCNX.Open()
            fCmd.CommandText = "ALTER TABLE personas ADD COLUMN per_idPerfil LONG"
            fCmd.ExecuteNonQuery()
            MessageBox.Show("Se actualizo la tabla personas. Se agrego el campo per_idPerfil.", "Control y actualizacion de base de datos", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
        End Try

        ' Has no Try, runs on every call, and depends on per_idPerfil existing. Rows with NULL get
        ' -1, so later readers of personas never see NULL there. If the statement throws,
        ' fControlBD stops here.
        fCmd.CommandText = "update   personas   set per_idperfil = -1  where per_idperfil is null"
        fCmd.ExecuteNonQuery()


        ' These unconditional ADD COLUMN blocks reopen oCNX if it is closed. They then rely on the
        ' ALTER throwing when the column already exists, so the box appears only the first time.
        Try
            If oCNX.State = ConnectionState.Closed Then oCNX.Open()
            fCmd.CommandText = "ALTER TABLE registradores ADD COLUMN rel_estado TEXT(1)"
            fCmd.ExecuteNonQuery()
            MessageBox.Show("Se actualizo la tabla registradores. Se agrego el campo rel_estado.", "Control y actualizacion de base de datos", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
        End Try

        Try
            If oCNX.State = ConnectionState.Closed Then oCNX.Open()
            fCmd.CommandText = "ALTER TABLE fichadas ADD COLUMN fichada_idreloj LONG"
            fCmd.ExecuteNonQuery()
            MessageBox.Show("Se actualizo la tabla fichadas. Se agrego el campo fichada_idreloj.", "Control y actualizacion de base de datos", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
        End Try

        ' When per_tipo_persona is newly added, every existing person gets 0 through the UPDATE in
        ' the same Try.
        Try
            If oCNX.State = ConnectionState.Closed Then oCNX.Open()
            fCmd.CommandText = "ALTER TABLE personas ADD COLUMN per_tipo_persona INT"
            fCmd.ExecuteNonQuery()
            MessageBox.Show("Se actualizo la tabla personas. Se agrego el campo per_tipo_persona.", "Control y actualizacion de base de datos", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ' Has no WHERE clause, but only runs right after a successful ADD COLUMN, when every
            ' value is NULL.
            fCmd.CommandText = "UPDATE personas SET per_tipo_persona = 0"
            fCmd.ExecuteNonQuery()
        Catch ex As Exception
        End Try

        ' Runs on every call and fills 0 into any per_tipo_persona that is NULL, such as rows
        ' inserted without it. A failure is shown in a box.
        Try
            fCmd.CommandText = "UPDATE personas SET per_tipo_persona = 0 where  per_tipo_persona is null"
            fCmd.ExecuteNonQuery()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

        ' com_comunicacion_en_ejecucion is a BIT column. Existing rows get no explicit value here.
        Try
            If oCNX.State = ConnectionState.Closed Then oCNX.Open()
            fCmd.CommandText = "ALTER TABLE CfgComunicacion ADD COLUMN com_comunicacion_en_ejecucion BIT"
            fCmd.ExecuteNonQuery()
            MessageBox.Show("Se actualizo la tabla CfgComunicacion. Se agrego el campo com_comunicacion_en_ejecucion.", "Control y actualizacion de base de datos", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
        End Try

        ' The hue_dedo and hue_tmp blocks cover a Huellas table created without those columns. If
        ' the columns already exist, the ALTER throws and nothing is shown.
        Try
            If oCNX.State = ConnectionState.Closed Then oCNX.Open()
            fCmd.CommandText = "ALTER TABLE huellas ADD COLUMN hue_dedo TEXT(1)"
            fCmd.ExecuteNonQuery()
            MessageBox.Show("Se actualizo la tabla huellas. Se agrego el campo hue_dedo.", "Control y actualizacion de base de datos", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
        End Try


        Try
            If oCNX.State = ConnectionState.Closed Then oCNX.Open()
            fCmd.CommandText = "ALTER TABLE huellas ADD COLUMN hue_tmp MEMO"
            fCmd.ExecuteNonQuery()
            MessageBox.Show("Se actualizo la tabla huellas. Se agrego el campo hue_tmp.", "Control y actualizacion de base de datos", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
        End Try

        ' The next three blocks run on every call. They set fichada_evento to TEXT(3), cmd_comando
        ' to TEXT(255) and aud_operacion to TEXT(15), and ignore errors.
        Try
            If oCNX.State = ConnectionState.Closed Then oCNX.Open()
            fCmd.CommandText = "ALTER TABLE fichadas ALTER COLUMN fichada_evento TEXT(3)"
            fCmd.ExecuteNonQuery()
        Catch ex As Exception
        End Try

        Try
            If oCNX.State = ConnectionState.Closed Then oCNX.Open()
            fCmd.CommandText = "ALTER TABLE comandos ALTER COLUMN cmd_comando TEXT(255)"
            fCmd.ExecuteNonQuery()
        Catch ex As Exception
        End Try


        ' aud_operacion is created as CHAR(7) in the Auditoria block above, and this resets it to
        ' TEXT(15).
        Try
            If oCNX.State = ConnectionState.Closed Then oCNX.Open()
            fCmd.CommandText = "ALTER TABLE auditoria ALTER COLUMN aud_operacion TEXT(15)"
            fCmd.ExecuteNonQuery()
        Catch ex As Exception
        End Try


        ' The table and its nine indexes share one Try. If any index fails, the ones after it are
        ' skipped, the table still exists, and the next run's fControlTabla check skips this whole
        ' block.
        If fControlTabla("rptAccEventos", oCNX) = False Then
            Try
                fCmd.CommandText = "CREATE TABLE rptAccEventos (idPersona LONG, Apynom TEXT(40), Agrupacion1 TEXT(20), Agrupacion2 TEXT(20), Agrupacion3 TEXT(20), Categoria TEXT(25), Fecha TEXT(8), FechaDate DATETIME,  Evento TEXT(25), Observacion TEXT(30))"
                fCmd.ExecuteNonQuery()
                MessageBox.Show("Se agrego con exito la tabla rptAccEventos", "Confirmacion", MessageBoxButtons.OK, MessageBoxIcon.Information)

                ' Each index is built only after the table has been created inside the same Try,
                ' so every index targets a table that exists.
                fCmd.CommandText = "CREATE INDEX idPersona ON rptAccEventos (idPersona)"
                fCmd.ExecuteNonQuery()
                fCmd.CommandText = "CREATE INDEX apynom ON rptAccEventos (apynom)"
                fCmd.ExecuteNonQuery()
                fCmd.CommandText = "CREATE INDEX agrp1 ON rptAccEventos (agrupacion1)"
                fCmd.ExecuteNonQuery()
                fCmd.CommandText = "CREATE INDEX agrp2 ON rptAccEventos (agrupacion2)"
                fCmd.ExecuteNonQuery()
                fCmd.CommandText = "CREATE INDEX agrp3 ON rptAccEventos (agrupacion3)"
                fCmd.ExecuteNonQuery()
                fCmd.CommandText = "CREATE INDEX Categoria ON rptAccEventos (Categoria)"
                fCmd.ExecuteNonQuery()
                fCmd.CommandText = "CREATE INDEX Fecha ON rptAccEventos (Fecha)"
                fCmd.ExecuteNonQuery()
                fCmd.CommandText = "CREATE INDEX FechaDate ON rptAccEventos (FechaDate)"
                fCmd.ExecuteNonQuery()
                fCmd.CommandText = "CREATE INDEX Evento ON rptAccEventos (Evento)"
                fCmd.ExecuteNonQuery()

            Catch ex As Exception
                ' CommandText still holds the statement that threw, so the box names the exact
                ' CREATE that failed. For example, if the agrp2 index fails, the box ends with ".
                ' CMD= CREATE INDEX agrp2 ON rptAccEventos (agrupacion2)".
                MessageBox.Show("Actualizacion de tablas: Creando tabla rptAccEventos. Error: " & ex.Message & ". CMD= " & fCmd.CommandText)
            End Try
        End If

        ' per_destino and per_empresa_visita are tried on every call. Their boxes appear only on
        ' the run that adds them.
        Try
            If oCNX.State = ConnectionState.Closed Then oCNX.Open()
            fCmd.CommandText = "ALTER TABLE personas ADD COLUMN per_destino LONG"
            fCmd.ExecuteNonQuery()
            MessageBox.Show("Se actualizo la tabla personas. Se agrego el campo per_destino.", "Control y actualizacion de base de datos", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
        End Try

        Try
            If oCNX.State = ConnectionState.Closed Then oCNX.Open()
            fCmd.CommandText = "ALTER TABLE personas ADD COLUMN per_empresa_visita TEXT (25)"
            fCmd.ExecuteNonQuery()
            MessageBox.Show("Se actualizo la tabla personas. Se agrego el campo per_empresa_visita.", "Control y actualizacion de base de datos", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
        End Try

        ' The index on fichada_visitado is created only in the same Try as the column, so it is
        ' built only on the run that adds the column.
        Try
            If oCNX.State = ConnectionState.Closed Then oCNX.Open()
            fCmd.CommandText = "ALTER TABLE fichadas ADD COLUMN fichada_visitado LONG"
            fCmd.ExecuteNonQuery()
            MessageBox.Show("Se actualizo la tabla fichadas. Se agrego el campo fichada_visitado.", "Control y actualizacion de base de datos", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ' If this CREATE INDEX throws, the column stays, and later runs do not retry the index
            ' because their ALTER fails first.
            fCmd.CommandText = "CREATE INDEX idVisitado ON fichadas (fichada_visitado)"
            fCmd.ExecuteNonQuery()
        Catch ex As Exception
        End Try


        ' The four rptAccEventos columns that follow each pair an ADD COLUMN with its own index,
        ' using the same one-Try pattern as fichada_visitado.
        Try
            If oCNX.State = ConnectionState.Closed Then oCNX.Open()
            fCmd.CommandText = "ALTER TABLE rptAccEventos ADD COLUMN hora TEXT(5)"
            fCmd.ExecuteNonQuery()
            MessageBox.Show("Se actualizo la tabla rptAccEventos. Se agrego el campo hora.", "Control y actualizacion de base de datos", MessageBoxButtons.OK, MessageBoxIcon.Information)
            fCmd.CommandText = "CREATE INDEX indHORA ON rptAccEventos (hora)"
            fCmd.ExecuteNonQuery()
        Catch ex As Exception
        End Try

        Try
            If oCNX.State = ConnectionState.Closed Then oCNX.Open()
            fCmd.CommandText = "ALTER TABLE rptAccEventos ADD COLUMN EmpresaVisita TEXT(25)"
            fCmd.ExecuteNonQuery()
            MessageBox.Show("Se actualizo la tabla rptAccEventos. Se agrego el campo EmpresaVisita.", "Control y actualizacion de base de datos", MessageBoxButtons.OK, MessageBoxIcon.Information)
            fCmd.CommandText = "CREATE INDEX indEmpVISITA ON rptAccEventos (EmpresaVisita)"
            fCmd.ExecuteNonQuery()
        Catch ex As Exception
        End Try

        Try
            If oCNX.State = ConnectionState.Closed Then oCNX.Open()
            fCmd.CommandText = "ALTER TABLE rptAccEventos ADD COLUMN Visitado TEXT(40)"
            fCmd.ExecuteNonQuery()
            MessageBox.Show("Se actualizo la tabla rptAccEventos. Se agrego el campo Visitado.", "Control y actualizacion de base de datos", MessageBoxButtons.OK, MessageBoxIcon.Information)
            fCmd.CommandText = "CREATE INDEX indVISITADO ON rptAccEventos (visitado)"
            fCmd.ExecuteNonQuery()
        Catch ex As Exception
        End Try

        Try
            If oCNX.State = ConnectionState.Closed Then oCNX.Open()
            fCmd.CommandText = "ALTER TABLE rptAccEventos ADD COLUMN Registrador TEXT(30)"
            fCmd.ExecuteNonQuery()
            MessageBox.Show("Se actualizo la tabla rptAccEventos. Se agrego el campo Registrador.", "Control y actualizacion de base de datos", MessageBoxButtons.OK, MessageBoxIcon.Information)
            fCmd.CommandText = "CREATE INDEX indREGISTRADOR ON rptAccEventos (registrador)"
            fCmd.ExecuteNonQuery()
        Catch ex As Exception
        End Try

        ' The three alertasTecnicos indexes are tried on every call, with no check and no box. An
        ' existing index makes the statement throw, and the error is ignored.
        Try
            fCmd.CommandText = "CREATE INDEX indFECHA ON alertasTecnicos (alr_fecha)"
            fCmd.ExecuteNonQuery()

        Catch ex As Exception
        End Try

        Try
            fCmd.CommandText = "CREATE INDEX indHORA ON alertasTecnicos (alr_hora)"
            fCmd.ExecuteNonQuery()

        Catch ex As Exception
        End Try

        Try
            fCmd.CommandText = "CREATE INDEX indRELOJ ON alertasTecnicos (alr_idreloj)"
            fCmd.ExecuteNonQuery()

        Catch ex As Exception
        End Try

        ' per_vencimiento1 and per_vencimiento2 are 30-character text columns, each indexed in the
        ' same Try as its column.
        Try
            If oCNX.State = ConnectionState.Closed Then oCNX.Open()
            fCmd.CommandText = "ALTER TABLE personas ADD COLUMN per_vencimiento1 TEXT(30)"
            fCmd.ExecuteNonQuery()
            MessageBox.Show("Se actualizo la tabla personas. Se agrego el campo per_vencimiento1.", "Control y actualizacion de base de datos", MessageBoxButtons.OK, MessageBoxIcon.Information)
            fCmd.CommandText = "CREATE INDEX indVencimiento1 ON personas (per_vencimiento1)"
            fCmd.ExecuteNonQuery()
        Catch ex As Exception
        End Try


        Try
            If oCNX.State = ConnectionState.Closed Then oCNX.Open()
            fCmd.CommandText = "ALTER TABLE personas ADD COLUMN per_vencimiento2 TEXT(30)"
            fCmd.ExecuteNonQuery()
            MessageBox.Show("Se actualizo la tabla personas. Se agrego el campo per_vencimiento2.", "Control y actualizacion de base de datos", MessageBoxButtons.OK, MessageBoxIcon.Information)
            fCmd.CommandText = "CREATE INDEX indVencimiento2 ON personas (per_vencimiento2)"
            fCmd.ExecuteNonQuery()
        Catch ex As Exception
        End Try


        ' Moves com_formato_sap into com_formato_salida in three steps: add the new column, copy
        ' each row's value across, then drop the old column. All three share one Try, so if the
        ' copy fails the old column is not dropped.
        If fControlCampo("com_formato_salida", "cfgcomunicacion", oCNX) = False Then
            Try
                If oCNX.State = ConnectionState.Closed Then oCNX.Open()
                fCmd.CommandText = "ALTER TABLE cfgComunicacion ADD COLUMN com_formato_salida TEXT(1)"
                fCmd.ExecuteNonQuery()
                ' Copies row by row within cfgcomunicacion. It must run before the DROP, or the
                ' source values would be gone.
                fCmd.CommandText = "UPDATE cfgcomunicacion SET com_formato_salida = com_formato_sap"
                fCmd.ExecuteNonQuery()
                ' Removes the old column only after its values have been copied.
                fCmd.CommandText = "ALTER TABLE cfgcomunicacion DROP COLUMN com_formato_sap"
                fCmd.ExecuteNonQuery()
                MessageBox.Show("Se actualizo la tabla cfgComunicacion. Se actualizo el campo campo com_formato_salida.", "Control y actualizacion de base de datos", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
            End Try
        End If

        ' Reached after every step that did not raise an exception, and always gives the initial
        ' True of bRes.
        Return bRes
    End Function


End Module
End Namespace
