' Builds the module rows a new Profij class gets from its course matrix, and the dictionary of
' teaching units a professor holds across classes, modules and shifts. Both paths follow the same
' steps. They query matrix rows, collect the distinct module ids, and load the matching
' Cursos_Ufcd records in one IN query into a dictionary keyed by id. They then walk the rows again
' and take names from that dictionary. DaListaUNovaTurma puts the discipline list first and the
' module list after it. The professor method adds labels for shifts, option groups and joint-class
' groups, and can add an entry that stands for all of a module's shifts.
Imports InovarDal
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data

Namespace InovarProfij
Partial Public Class TurmasService
    ''' <summary>
    ''' Funçao utilizada para Listar os modulos de uma nova turma com matriz em Profij.
    ''' </summary>
    Function DaListaModuloNovaTurma(ByVal pkCurso As Integer, ByVal pkAno As Integer) As List(Of DALDTOs.DTODisciplinasTurmaProfij)

        Dim listaDisciplinasUnidades = New List(Of DALDTOs.DTODisciplinasTurmaProfij)

        Dim util As GLOBAL_.UtilService = New GLOBAL_.UtilService()

        ' Joins each matrix row of the course to its distribution rows, so a module that is
        ' distributed over several years appears once per distribution row. Ordering by Ordem lets
        ' the later de-duplication keep the lowest-ordered row of each module.
        Dim query = DALENSINOBASICO.DB.Select(DALENSINOBASICO.MatrizModular.Columns.Fk_Curso,
                          DALENSINOBASICO.MatrizModular.Columns.Fk_Modulo,
                          DALENSINOBASICO.MatrizModular.Columns.CargaHorariaTotal,
                          DALENSINOBASICO.MatrizModular.Columns.Fk_GrupoOpcaoModular,
                          DALENSINOBASICO.MatrizModular.Columns.Pk_MatrizModular,
                          DALENSINOBASICO.MatrizModular.OrdemColumn.QualifiedName,
                          DALENSINOBASICO.MatrizModular.Columns.MostraModuloNaPauta,
                          DALENSINOBASICO.DistribuicaoModular.Columns.Pk_DistribuicaoModulos,
                          DALENSINOBASICO.DistribuicaoModular.Columns.CargaHoraria) _
        .From(DALENSINOBASICO.MatrizModular.Schema) _
        .InnerJoin(DALENSINOBASICO.DistribuicaoModular.Fk_MatrizModularColumn, DALENSINOBASICO.MatrizModular.Pk_MatrizModularColumn) _
        .Where(DALENSINOBASICO.MatrizModular.Columns.Fk_Curso).IsEqualTo(pkCurso) _
        .OrderAsc(DALENSINOBASICO.MatrizModular.OrdemColumn.QualifiedName)

        ' Zero or a negative year leaves the year filter off, so distribution rows of every year
        ' are returned.
        If (pkAno > 0) Then
            query.And(DALENSINOBASICO.DistribuicaoModular.Columns.Fk_Ano).IsEqualTo(pkAno)
        End If

        Dim registos = query.ExecuteDataSet()

        Dim dt As DataTable = registos.Tables(0)

        ' Module ids already emitted. It makes each module appear once in the result, whatever
        ' number of distribution rows it has.
        Dim listaDup_Cert As New List(Of Integer)
        Dim listaModulos As New List(Of Integer)
        For Each row As DataRow In dt.Rows
            ' A null Fk_Modulo becomes 0 here, so 0 can end up in the IN list below.
            listaModulos.Add(row.Try(Of Integer)(DALENSINOBASICO.MatrizModular.Columns.Fk_Modulo, 0))
        Next

        Dim idsModulos As IEnumerable(Of Integer)
        ' De-duplicating keeps the IN clause short. Each id must still map to a single Cursos_Ufcd
        ' row, because Dictionary.Add throws on a repeated key.
        idsModulos = listaModulos.Distinct()

        ' One round trip fetches every module's Cursos_Ufcd record, so the row loop below makes no
        ' further queries.
        Dim cursoUfcd As DALMISI.Cursos_UfcdCollection = DALMISI.DB.Select().From(DALMISI.Cursos_Ufcd.Schema).Where(DALMISI.Cursos_Ufcd.Columns.Pk_Curso_Ufcd).In(idsModulos).ExecuteAsCollection(Of DALMISI.Cursos_UfcdCollection)()
        Dim dicUfcd As New Dictionary(Of Integer, DALMISI.Cursos_Ufcd)
        For Each registo As DALMISI.Cursos_Ufcd In cursoUfcd
            dicUfcd.Add(registo.Pk_Curso_Ufcd, registo)
        Next

        For Each row As DataRow In dt.Rows

            ' Here the module id is read directly, not through Try, so this line expects a
            ' non-null Fk_Modulo.
            Dim disciplinaID As Integer = row.Item(DALENSINOBASICO.MatrizModular.Columns.Fk_Modulo)
            ' A missing option group becomes 0, which later means the module belongs to no option
            ' group.
            Dim grupoOpcao As Integer = util.TryGetValue(Of Integer)(row.Item(DALENSINOBASICO.MatrizModular.Columns.Fk_GrupoOpcaoModular), 0)
            Dim key As Integer = disciplinaID
            ' Later rows of an already emitted module are skipped. With ordering by Ordem, a
            ' module seen at positions 3 and 7 keeps only its position-3 row.
            If listaDup_Cert.Contains(key) Then
            Else

                ' Every module id in the rows needs a Cursos_Ufcd record. The dictionary indexer
                ' throws KeyNotFoundException for an id that has none.
                Dim moduloDescricao = dicUfcd(disciplinaID).Ufcd

                ' The Ufcd text is passed twice, and the hours come from the distribution row, not
                ' from the matrix total.
                listaDisciplinasUnidades.Add(New DALDTOs.DTODisciplinasTurmaProfij(disciplinaID, 0, row.Item(DALENSINOBASICO.MatrizModular.Columns.Pk_MatrizModular),
                                                                                    row.Item(DALENSINOBASICO.DistribuicaoModular.Columns.Pk_DistribuicaoModulos),
                                                                                   grupoOpcao, moduloDescricao, dicUfcd(disciplinaID).Ufcd, row.Item(DALENSINOBASICO.MatrizModular.Columns.Ordem), "", 1, 1,
                                                                                              row.Item(DALENSINOBASICO.DistribuicaoModular.Columns.CargaHoraria), False, "", True))
                ' Recording the id only after the DTO is built means a row that throws during the
                ' build is not counted as emitted.
                listaDup_Cert.Add(key)
            End If
        Next
        ' The result keeps the matrix order, with one entry for each distinct module.
        Return listaDisciplinasUnidades
    End Function
    ''' <summary>
    ''' Obter lista de disciplias e módulos de uan matriz de profij.
    ''' </summary>
    Public Function DaListaUNovaTurma(ByVal pkCurso As Integer, ByVal pkAno As Integer) As List(Of DALDTOs.DTODisciplinasTurmaProfij)

        Dim listaDisciplinasUnidades = New List(Of DALDTOs.DTODisciplinasTurmaProfij)
        ' The list created on the line before is replaced at once. The result starts from the
        ' discipline list for the same course and year.
        listaDisciplinasUnidades = Me.DaListaDisciplinasNovaTurma(pkCurso, pkAno)

        ' AddRange appends the modules to the list object that DaListaDisciplinasNovaTurma
        ' returned, so disciplines always come before modules.
        listaDisciplinasUnidades.AddRange(Me.DaListaModuloNovaTurma(pkCurso, pkAno))
        Return listaDisciplinasUnidades

    End Function

    ''' <summary>
    ''' Keys are "turma#module#shiftOffer" for plain units, the same key plus "#i" for joint-class
    ''' units, and "turma#module#0" for the all-shifts unit.
    ''' </summary>
    Function DaListaTurmasModulosProfessorAulasConjuntas(ByVal idProfessor As Integer, ByVal idEscola As Integer, ByVal anoLectivo As Integer, ByVal pkGestor As Integer) As Dictionary(Of String, DALDTOs.DTOIdentificadoresUnidadeLectiva)
        Dim listaUnidadesAulaPorProfessor = New Dictionary(Of String, DALDTOs.DTOIdentificadoresUnidadeLectiva)
        Dim turmaNovoLayout As EnsinoBasico.TurmaServiceNovoLayout = New EnsinoBasico.TurmaServiceNovoLayout()
        Dim util As EnsinoBasico.UtilService = New EnsinoBasico.UtilService()

        ' Loads the school-year record, whose P1 start and P3 end dates bound the
        ' active-assignment test in the query.
        Dim anoLectivoRegisto As New DALIDENT.AnoLectivo(DALIDENT.AnoLectivo.Columns.Ano, anoLectivo)

        ' The join part comes from the builder and the WHERE clause is added as text with named
        ' parameters. Aliases give the DataTable stable column names such as Fk_Modulo and Numero.
        ' The left join keeps assignments that have no joint-class group and leaves Grupo null for
        ' them.
        Dim sb As String = DALENSINOBASICO.DB.Select(DALENSINOBASICO.OfertaModuloProfessor.Columns.Fk_OfertaTurnoModulo + " AS Fk_OfertaTurno",
                        DALENSINOBASICO.MatrizModular.Columns.Pk_MatrizModular + " AS Pk_MatrizModular",
                        DALENSINOBASICO.GrupoAulasConjunta.Columns.Pk_GrupoAulasConjuntas + " AS Pk_GrupoAulasConjuntas",
                        DALENSINOBASICO.GrupoAulasConjunta.Columns.Grupo + " AS Grupo",
                        DALENSINOBASICO.OfertaTurnoModulo.Columns.Numero + " AS Numero",
                        DALENSINOBASICO.MatrizModular.Columns.Fk_Modulo + " AS Fk_Modulo",
                        DALENSINOBASICO.OfertaModular.Columns.Fk_Turma + " AS Fk_Turma",
                        DALENSINOBASICO.Turma.Columns.Designacao + " AS Designacao",
                        DALENSINOBASICO.Turma.Columns.Fk_Ano + " AS Fk_Ano",
                        DALENSINOBASICO.MatrizModular.Columns.Fk_GrupoOpcaoModular + " AS Fk_GrupoOpcaoModular") _
                                            .From(DALENSINOBASICO.OfertaTurnoModulo.Schema) _
                                            .InnerJoin(DALENSINOBASICO.OfertaModuloProfessor.Fk_OfertaTurnoModuloColumn, DALENSINOBASICO.OfertaTurnoModulo.Pk_OfertaTurnoModuloColumn) _
                                            .InnerJoin(DALENSINOBASICO.OfertaModular.Pk_OfertaModularColumn, DALENSINOBASICO.OfertaTurnoModulo.Fk_OfertaModularColumn) _
                                            .InnerJoin(DALENSINOBASICO.MatrizModular.Pk_MatrizModularColumn, DALENSINOBASICO.OfertaModular.Fk_MatrizModularColumn) _
                                            .InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.OfertaModular.Fk_TurmaColumn) _
                                            .LeftOuterJoin(DALENSINOBASICO.GrupoAulasConjunta.Fk_OfertaProfessorColumn, DALENSINOBASICO.OfertaModuloProfessor.Pk_OfertaModuloProfessorColumn) _
                                            .BuildSqlStatement() & " WHERE " & DALENSINOBASICO.OfertaModuloProfessor.Columns.Fk_Professor & " = @idProfessor " &
            " AND " & DALENSINOBASICO.Turma.Columns.Fk_Escola & " = @idEscola " &
            " AND " & DALENSINOBASICO.Turma.Columns.AnoLectivo & " = @anoLectivo " &
            " AND " & DALENSINOBASICO.OfertaModular.Columns.CargaHorariaSemanal & " <> 0" &
        " AND " & DALENSINOBASICO.OfertaModuloProfessor.Columns.Activo & " = 1 AND " & DALENSINOBASICO.OfertaModuloProfessor.Columns.Inicio & " <= CONVERT(DATETIME, @P3DataFim, 105) AND " & DALENSINOBASICO.OfertaModuloProfessor.Columns.Fim & " >= CONVERT(DATETIME, @P1DataInicio, 105)"
        ' A zero or negative gestor adds no filter. The pkGestor parameter is still passed below,
        ' and the SQL then does not use it.
        If pkGestor > 0 Then
            sb = sb & " AND " & DALENSINOBASICO.Turma.Columns.Fk_Gestor & " = @pkGestor "
        End If
        ' Sorting by year and then class designation gives the dictionary its insertion order.
        sb = sb & " ORDER BY " & DALENSINOBASICO.Turma.Columns.Fk_Ano & ", " & DALENSINOBASICO.Turma.Columns.Designacao
        Dim lista As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico,
                sb,
                SQL.Parameter("idProfessor", idProfessor),
                SQL.Parameter("idEscola", idEscola),
                SQL.Parameter("anoLectivo", anoLectivo),
                SQL.Parameter("P3DataFim", anoLectivoRegisto.P3DataFim.Date),
                SQL.Parameter("P1DataInicio", anoLectivoRegisto.P1DataInicio.Date),
                SQL.Parameter("pkGestor", pkGestor))

        ' Looks up the shift counts for the distinct modules and classes in the result. The
        ' returned table is searched later by Fk_Disciplina, Fk_Turma and Turnos.
        Dim numTurnos = turmaNovoLayout.DaNumeroMaximoTurnos(lista.Distinct(Of Integer)("Fk_Modulo").ToList, lista.Distinct(Of Integer)("Fk_Turma").ToList)

        ' Maps "turma#module" to every shift number seen in the rows, repeats included. Rows 7/12
        ' with shifts 1 and 2 give "7#12" → [1, 2].
        Dim turmas_Disciplina As New Dictionary(Of String, List(Of Integer))
        Dim listaDisciplinas As New List(Of Integer)
        For Each row As DataRow In lista.Rows
            listaDisciplinas.Add(row.Try(Of Integer)(DALENSINOBASICO.MatrizModular.Columns.Fk_Modulo, 0))
        Next

        Dim idsDisciplinas As IEnumerable(Of Integer)
        idsDisciplinas = listaDisciplinas.Distinct

        Dim cursoUfcd As DALMISI.Cursos_UfcdCollection = DALMISI.DB.Select().From(DALMISI.Cursos_Ufcd.Schema).Where(DALMISI.Cursos_Ufcd.Columns.Pk_Curso_Ufcd).In(idsDisciplinas).ExecuteAsCollection(Of DALMISI.Cursos_UfcdCollection)()
        Dim dicUfcd As New Dictionary(Of Integer, DALMISI.Cursos_Ufcd)
        For Each registo As DALMISI.Cursos_Ufcd In cursoUfcd
            dicUfcd.Add(registo.Pk_Curso_Ufcd, registo)
        Next

        For Each row As DataRow In lista.Rows
            ' This loop must finish before the main loop, because the all-shifts check needs the
            ' full shift list of each class and module.
            Dim keyT_D As String = row.Try(Of Integer)("Fk_Turma", 0) & "#" & row.Try(Of Integer)("Fk_Modulo", 0)
            If turmas_Disciplina.ContainsKey(keyT_D) Then
                turmas_Disciplina(keyT_D).Add(row.Try(Of Integer)("Numero", 0))
            Else
                turmas_Disciplina(keyT_D) = {row.Try(Of Integer)("Numero", 0)}.ToList
            End If
        Next

        ' Tells, for each shift offer, whether it belongs to a shifted module. Only those offers
        ' get the " (Tn)" suffix.
        Dim verificaTurnos As Dictionary(Of Integer, Boolean) = turmaNovoLayout.VerificaListaDisciplinasTeemTurno(lista.Distinct(Of Integer)("Fk_OfertaTurno").ToList)
        ' Counter that makes each joint-class key unique.
        Dim i As Integer = 0

        For Each row As DataRow In lista.Rows
            Dim f = New With {.Fk_Disciplina = CInt(row("Fk_Modulo")),
                    .Fk_Turma = CInt(row("Fk_Turma")),
                    .Fk_OfertaTurno = CInt(row("Fk_OfertaTurno")),
                    .Fk_Ano = CInt(row("Fk_Ano")),
                    .Designacao = CStr(row("Designacao")),
                    .Numero = CInt(row("Numero")),
                    .Fk_GrupoOpcaoDisciplinar = row.Try(Of Integer)("Fk_GrupoOpcaoModular", 0),
                    .Pk_MatrizModular = CInt(row("Pk_MatrizModular"))}

            ' One plain unit per class, module and shift offer. The first row of each key wins and
            ' later rows are skipped.
            Dim keyU = f.Fk_Turma & "#" & f.Fk_Disciplina & "#" & f.Fk_OfertaTurno

            If Not listaUnidadesAulaPorProfessor.ContainsKey(keyU) Then
                ' A non-null Grupo means the left join found a joint-class group for this
                ' assignment.
                Dim isAulaConjunta As Boolean = Not row("Grupo") Is DBNull.Value
                Dim anoDesignacao As String = EnsinoBasico.UtilService.DaDesignacaoAno(f.Fk_Ano)
                Dim aulaConjunta As Boolean = False
                Dim grupo As Integer = 0
                Dim disciplinaDescricao = dicUfcd(f.Fk_Disciplina).Ufcd
                ' The module's abbreviation, with the option suffix, labels the all-shifts entry.
                Dim sigla As String = dicUfcd(f.Fk_Disciplina).Sigla

                ' Option groups 22 and 24 add the LE1 and LE2 suffixes to both the description and
                ' the abbreviation.
                Select Case f.Fk_GrupoOpcaoDisciplinar
                    Case 22
                        disciplinaDescricao = disciplinaDescricao & " (LE1)"
                        sigla = sigla & " (LE1)"
                    Case 24
                        disciplinaDescricao = disciplinaDescricao & " (LE2)"
                        sigla = sigla & " (LE2)"
                End Select

                ' Every shift offer in the rows needs a key in verificaTurnos, because the indexer
                ' throws when a key is missing.
                If verificaTurnos(f.Fk_OfertaTurno) Then
                    disciplinaDescricao = disciplinaDescricao & " (T" & f.Numero & ")"
                End If

                ' Joint-class handling. Each unit already stored for the same class, module and
                ' group is marked joint and takes this shift offer and this class.
                If isAulaConjunta Then
                    grupo = CInt(row("Grupo"))
                    disciplinaDescricao = disciplinaDescricao & " (G" & grupo & ")"
                    For Each e As KeyValuePair(Of String, DALDTOs.DTOIdentificadoresUnidadeLectiva) In listaUnidadesAulaPorProfessor.Where(Function(o) o.Value.ID_Turma = f.Fk_Turma AndAlso o.Value.ID_Disciplina = f.Fk_Disciplina AndAlso o.Value.Grupo = grupo)
                        aulaConjunta = True
                        listaUnidadesAulaPorProfessor(e.Key).Aula_Conjunta = True
                        listaUnidadesAulaPorProfessor(e.Key).ConstroiTexto(anoDesignacao, f.Designacao, disciplinaDescricao)
                        listaUnidadesAulaPorProfessor(e.Key).AddIDOfertaTurno(f.Fk_OfertaTurno)
                        listaUnidadesAulaPorProfessor(e.Key).AddPkTurma(f.Fk_Turma)
                    Next
                    ' A separate entry is added for each joint-class row under a key ending in
                    ' "#i". The first row of a group therefore leaves both this entry and the
                    ' plain keyU entry below.
                    Dim und As New DALDTOs.DTOIdentificadoresUnidadeLectiva(f.Fk_Turma, f.Designacao, f.Fk_Disciplina, dicUfcd(f.Fk_Disciplina).Ufcd, f.Fk_OfertaTurno, f.Numero, f.Fk_Ano, anoDesignacao, grupo, False, f.Fk_GrupoOpcaoDisciplinar, f.Pk_MatrizModular, isAulaConjunta)
                    und.ConstroiTexto(anoDesignacao, f.Designacao, disciplinaDescricao)
                    und.AddIDOfertaTurno(f.Fk_OfertaTurno)
                    und.AddPkTurma(f.Fk_Turma)
                    listaUnidadesAulaPorProfessor.Add(keyU & "#" & i, und)
                    i = i + 1
                End If
                ' When an earlier unit of the group took this row, no plain keyU entry is written.
                ' A later row with the same keyU can then be processed again.
                If aulaConjunta Then
                    Continue For
                End If

                ' The plain unit for this class, module and shift offer. Its key is now present,
                ' so duplicate rows are skipped by the check above.
                Dim listaUnidades As New DALDTOs.DTOIdentificadoresUnidadeLectiva(f.Fk_Turma, f.Designacao, f.Fk_Disciplina, dicUfcd(f.Fk_Disciplina).Ufcd, f.Fk_OfertaTurno, f.Numero, f.Fk_Ano, anoDesignacao, grupo, isAulaConjunta, f.Fk_GrupoOpcaoDisciplinar, f.Pk_MatrizModular, isAulaConjunta)
                listaUnidades.ConstroiTexto(anoDesignacao, f.Designacao, disciplinaDescricao)
                listaUnidades.AddIDOfertaTurno(f.Fk_OfertaTurno)
                listaUnidades.AddPkTurma(f.Fk_Turma)
                listaUnidadesAulaPorProfessor.Add(keyU, listaUnidades)

                Dim numTurno As Integer = 0
                ' Only shift counts above 1 are taken. numTurno stays 0 for modules without
                ' shifts, so they never get an all-shifts entry.
                Dim listaX As DataRow() = numTurnos.Select("Fk_Disciplina = " & f.Fk_Disciplina & " AND Fk_Turma = " & f.Fk_Turma & " AND Turnos > 1")
                If listaX.Count > 0 Then
                    numTurno = CInt(listaX(0)("Turnos"))
                End If
                ' The count is of rows, repeats included. Shifts [1, 2] against a Turnos of 2
                ' match and add the entry; [1] against 2 does not.
                If (turmas_Disciplina(f.Fk_Turma & "#" & f.Fk_Disciplina).Count = numTurno) Then
                    disciplinaDescricao = "<Todos os Turnos (" & sigla & ")>"
                    keyU = f.Fk_Turma & "#" & f.Fk_Disciplina & "#" & 0
                    ' Shift offer 0 and matrix 0 mark the unit as covering every shift of the
                    ' class and module.
                    Dim undT As New DALDTOs.DTOIdentificadoresUnidadeLectiva(f.Fk_Turma, f.Designacao, f.Fk_Disciplina, dicUfcd(f.Fk_Disciplina).Ufcd, 0, f.Numero, f.Fk_Ano, anoDesignacao, grupo, Nothing, f.Fk_GrupoOpcaoDisciplinar, 0, isAulaConjunta)
                    undT.ConstroiTexto(anoDesignacao, f.Designacao, disciplinaDescricao)
                    undT.AddIDOfertaTurno(0)
                    undT.AddPkTurma(f.Fk_Turma)
                    ' The indexer assigns rather than adds, so each later matching row overwrites
                    ' this entry instead of throwing.
                    listaUnidadesAulaPorProfessor(keyU) = undT
                End If
            End If
        Next

        ' Plain, joint and all-shifts units come back together in insertion order.
        Return listaUnidadesAulaPorProfessor

    End Function
End Class
End Namespace
