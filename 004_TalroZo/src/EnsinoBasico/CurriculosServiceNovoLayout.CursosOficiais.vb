' Builds curriculum and course lists for a school from courses, curricular matrix rows and their
' per-year distribution rows, and turns them into DTO lists. The CEF and PRE discipline methods
' both query the course's active matrix rows joined to their disciplines first. They then fetch
' the distribution rows for all those matrix ids in one query and match them back to each row in
' memory. The course lists filter by school, teaching level, official flag, Azores curriculum and
' academic-year window. UpdateNomeCurso writes a course name to Nome or DecretoLei depending on
' the level, and VerificaCurriculoJaExistente searches the column chosen by its cef flag, so
' callers must pass cef consistently with the course's level.
Imports System.Data.SqlClient
Imports InovarDal.DALENSINOBASICO
Imports InovarDal
Imports MilaLia.E360WsProxy
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Strings
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Types
Imports MilaLia.Core.SQL

Namespace EnsinoBasico
Partial Public Class CurriculosServiceNovoLayout

    ''' <summary>
    ''' The level check from TurmaServiceNovoLayout is indexed by NivelEnsino. For CEF or vocational
    ''' levels the name goes to Nome, and for every other level to DecretoLei; the other column is
    ''' left untouched. The instance passed in is changed and returned, and nothing is saved here.
    ''' </summary>
    Private Function UpdateNomeCurso(curso As Curso, nome As String) As Curso
        Dim check = (New TurmaServiceNovoLayout).VerificaNivel(curso.Fk_NivelEnsino)
        If check(NivelEnsino.CEF) OrElse check(NivelEnsino.Vocacional) Then
            curso.Nome = nome
        Else
            curso.DecretoLei = nome
        End If
        Return curso
    End Function
    ''' <summary>
    ''' Returns True when another non-official course of the same school and level already uses the
    ''' name. Excluding idCurso lets an edited course keep its own name. Official courses
    ''' (CursoOficial &lt;&gt; 0) are ignored, so a name that matches only an official course is
    ''' accepted.
    ''' </summary>
    Public Function VerificaCurriculoJaExistente(idCurso As Integer, idNivelEnsino As Integer, nomeCurriculo As String, idEscola As Integer, cef As Boolean) As Boolean

        Dim dtCurriculosEscola = DB.Select(Curso.Columns.Pk_Curso)
        dtCurriculosEscola.From(Curso.Schema)
        dtCurriculosEscola.Where(Curso.Columns.Fk_Escola).IsEqualTo(idEscola)
        ' The name is looked up in Nome for CEF and in DecretoLei otherwise, matching where
        ' UpdateNomeCurso stores it. The name is compared as plain text, not as a pattern.
        dtCurriculosEscola.And(If(cef, Curso.Columns.Nome, Curso.Columns.DecretoLei)).IsEqualTo(nomeCurriculo)
        dtCurriculosEscola.And(Curso.Columns.Pk_Curso).IsNotEqualTo(idCurso)
        dtCurriculosEscola.And(Curso.Columns.Fk_NivelEnsino).IsEqualTo(idNivelEnsino)
        dtCurriculosEscola.And(Curso.Columns.CursoOficial).IsEqualTo(0)

        ' Only whether a row exists matters; the selected Pk_Curso values are never read.
        Return dtCurriculosEscola.ExecuteDataSet.Tables(0).Rows.Count > 0
    End Function

    ''' <summary>
    ''' Lista as disciplinas a que um aluno pode opcionalmente ter matricula associada
    ''' </summary>
    ''' <param name="idCurso">O curso a pesquisar</param>
    Public Function DaListaDisciplinasECargaHorariaCEF(idCurso As Integer, Optional usaUFCDs As Boolean = False) As List(Of DALDTOs.DTODisciplinasTurmasCEF)

        ' Each active matrix row of the course yields one DTO, in matrix Ordem order. Hours come
        ' either from UFCD module totals or from the distribution rows, and the first and last
        ' distribution ids are mapped into the DTO's dc1 and dc2 slots.
        Dim listaDisciplinas As New List(Of DALDTOs.DTODisciplinasTurmasCEF)

        ' The aliases let each row be read by these plain names below, and DISTINCT collapses
        ' duplicate joined rows. Categoria is exposed as Componente. DisciplinaActiva <> 0 keeps a
        ' row whose flag has any nonzero value.
        Dim dtdisciplinas As DataTable = DB.Select _
            (
                "DISTINCT " & MatrizCurricular.Columns.Fk_Curso & " Fk_Curso",
                MatrizCurricular.Columns.Fk_Disciplina & " Fk_Disciplina",
                Disciplina.Columns.NomeExtenso & " NomeExtenso",
                MatrizCurricular.Columns.CargaHorariaTotal & " CargaHorariaTotal",
                MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " Fk_GrupoOpcaoDisciplinar",
                MatrizCurricular.Columns.Pk_MatrizCurricular & " Pk_MatrizCurricular",
                MatrizCurricular.Columns.Ordem & " Ordem",
                MatrizCurricular.Columns.MostraDisciplinaNaPauta & " MostraDisciplinaNaPauta",
                MatrizCurricular.Columns.Categoria & " Componente",
                MatrizCurricular.Columns.MostraEmRegistosAvaliacao & " MostraEmRegistosAvaliacao"
            ) _
            .From(GalmelioDal.DALENSINOBASICO.Disciplina.Schema) _
            .InnerJoin(MatrizCurricular.Fk_DisciplinaColumn, Disciplina.Pk_DisciplinaColumn) _
            .Where(MatrizCurricular.Columns.Fk_Curso).IsEqualTo(idCurso) _
            .And(MatrizCurricular.Columns.DisciplinaActiva).IsNotEqualTo(0) _
            .OrderAsc(MatrizCurricular.Columns.Ordem) _
        .ExecuteDataSet.Tables(0)

        ' One query loads the distribution rows of every matrix row of the course at once, ordered
        ' by year. They are then filtered per discipline in memory instead of being queried per
        ' row.
        Dim dtDistribuicao As DistribuicaoCurricularCollection = DB.Select() _
        .From(DistribuicaoCurricular.Schema) _
        .Where(DistribuicaoCurricular.Columns.Fk_MatrizCurricular) _
            .In(dtdisciplinas.Distinct(Of Integer)("Pk_MatrizCurricular")) _
        .OrderAsc(DistribuicaoCurricular.Columns.Fk_Ano) _
        .ExecuteAsCollection(Of DistribuicaoCurricularCollection)()
        Dim cursoService As New EnsinoBasico.Vocacional.CursoService

        For Each r As DataRow In dtdisciplinas.Rows

            ' ch1 and dc1 are only filled when there are exactly two distribution rows. d1 and dc2
            ' take the single row or the later of the two.
            Dim ch1 = 0.0

            Dim dc1 = 0
            Dim dc2 = 0
            Dim d1 = 0.0

            Dim idMatrizCurricular = CInt(r("Pk_MatrizCurricular"))

            ' dcFilter is a deferred LINQ query over the loaded collection, so Any, Count, First
            ' and Last each evaluate it again.
            Dim dcFilter = dtDistribuicao.Where(Function(d) d.Fk_MatrizCurricular = idMatrizCurricular)

            ' ordem starts at 1 and is replaced by the first distribution row's Fk_TipoAvaliacao
            ' when there are one or two rows. It reaches the DTO as the evaluation type, while the
            ' matrix Ordem is passed separately.
            Dim ordem = 1
            Dim cargaHorariaTotal = 0.0
            Dim componente = r.Try("Componente")
            Dim chr1 = 0.0
            Dim chr2 = 0.0

            ' The UFCD path needs both the caller's request and the discipline's own setting.
            ' Because of AndAlso, GetDisciplinaUsaUFCDs is only called when usaUFCDs is True.
            Dim usaUFCDsproclassificacao = usaUFCDs AndAlso ServiceCEF.GetDisciplinaUsaUFCDs(idMatrizCurricular)

            If usaUFCDsproclassificacao Then
                ' Only the first two of the three per-year module totals are used. The total is
                ' their sum, for example 50 and 75 hours give 125, and the matrix
                ' CargaHorariaTotal is ignored on this path.
                Dim module1 As Tuple(Of EnsinoBasico.Vocacional.CursoService.CargaHorariaAno,
                                                                 EnsinoBasico.Vocacional.CursoService.CargaHorariaAno,
                                                                 EnsinoBasico.Vocacional.CursoService.CargaHorariaAno) =
                                                                 cursoService.ListarCargaHorariaModuloPorAno(idMatrizCurricular)
                chr1 = module1.Item1.CargaHoraria
                chr2 = module1.Item2.CargaHoraria
                cargaHorariaTotal = chr1 + chr2
            Else
                ' dtDistribuicao is ordered by Fk_Ano, so First is the earliest year and Last the
                ' latest. With a single row both are the same record. A matrix row with no
                ' distribution rows leaves both at 0.
                If dcFilter.Any() Then
                    chr1 = dcFilter.First.CargaHoraria
                    chr2 = dcFilter.Last.CargaHoraria
                End If
                ' Outside the UFCD path the total is the matrix's own CargaHorariaTotal, falling
                ' back to 0, not the sum of the distribution hours.
                cargaHorariaTotal = r.Try("CargaHorariaTotal", 0)
            End If

            ' Rows for two years with 60 and 40 hours give ch1=60, dc1=first id, d1=40 and
            ' dc2=second id. A single row leaves ch1 and dc1 at 0. Three or more rows leave every
            ' slot at 0 and ordem at 1. On the UFCD path the hours come from the modules, but the
            ' ids still come from the distribution rows.
            If dcFilter.Count = 1 Then
                d1 = chr1
                dc2 = dcFilter.First.Pk_DistribuicaoCurricular
                ordem = dcFilter.First.Fk_TipoAvaliacao
            ElseIf dcFilter.Count = 2 Then
                ch1 = chr1
                dc1 = dcFilter.First.Pk_DistribuicaoCurricular
                d1 = chr2
                dc2 = dcFilter.Last.Pk_DistribuicaoCurricular
                ordem = dcFilter.First.Fk_TipoAvaliacao
            End If

            ' The second argument of each Try is its fallback. MostraEmRegistosAvaliacao falls
            ' back to True, while MostraDisciplinaNaPauta falls back to False.
            listaDisciplinas.Add(New DALDTOs.DTODisciplinasTurmasCEF(
                                 r.Try("Fk_Curso", 0),
                                 r.Try("Fk_Disciplina", 0),
                                 r.Try("NomeExtenso"),
                                 cargaHorariaTotal,
                                 r.Try("Fk_GrupoOpcaoDisciplinar", 0),
                                 r.Try("Pk_MatrizCurricular", 0),
                                 ch1,
                                 dc1,
                                 d1,
                                 dc2,
                                 r.Try("Ordem", 0),
                                 r.Try(Of Boolean)("MostraDisciplinaNaPauta", False),
                                 ordem,
                                 componente,
                                 r.Try(Of Boolean)("MostraEmRegistosAvaliacao", True)
                                 ))
        Next

        Return listaDisciplinas

    End Function


    ''' <summary>
    ''' Returns the official courses of one level and school that are in force in anoLectivo,
    ''' ordered by name. Only the Azores fragment is concatenated into the SQL; the three values go
    ''' in as parameters. Level 5 skips the Azores filter, and for any other level escolaAcores
    ''' selects courses with CurriculoAcores nonzero, otherwise zero. A null start counts as 0, and
    ''' a null or 0 end means open-ended. With start 3 and end 6, years 3 to 6 match and year 7 does
    ''' not.
    ''' </summary>
    Public Function DaListaCursosOficiais(idNivelEnsino As Integer, pkEscola As Integer, escolaAcores As Boolean, anoLectivo As Integer) As List(Of DALDTOs.DTOCursos)
        Dim mylist As List(Of DALDTOs.DTOCursos) = Q(2, (DB.Select().From(Curso.Schema)).BuildSqlStatement() &
                                                     " WHERE " & Curso.Columns.Fk_NivelEnsino & " = @idNivelEnsino " &
                                                     " AND " & Curso.Columns.Fk_Escola & " = @pkEscola " &
                                                     " AND " & Curso.Columns.CursoOficial & " <> 0" &
                                                     If(idNivelEnsino <> 5, " AND " & Curso.Columns.CurriculoAcores & If(escolaAcores, " <> ", " = ") & "0", "") &
                                                     " AND Isnull(" & Curso.Columns.AnoLectivoInicio & ",0) <= @anoLectivo " &
                                                     " AND (Isnull(" & Curso.Columns.AnoLectivoFim & ",0) = 0 OR Isnull(" & Curso.Columns.AnoLectivoFim & ",0) >= @anoLectivo )" &
                                                     " ORDER BY " & Curso.Columns.Nome,
                                                     Parameter(Of Integer)("idNivelEnsino", idNivelEnsino),
                                                     Parameter(Of Integer)("pkEscola", pkEscola), Parameter(Of Integer)("anoLectivo", anoLectivo)).ToTypedList(Of DALDTOs.DTOCursos)()

        If idNivelEnsino = 39 Then 'É o nível do Ensino vocacional. Só os temos em modo lista, não têm entradas em BD. Estão definidos no projecto InvasModelos apenas

            Dim cursovoc As Cursos.Curso
            Dim listavoc As List(Of Cursos.Curso) = (New Cursos.Curso).ListaCursos()
            For Each cursovoc In listavoc
                ' The list-only courses are appended after the SQL rows, so they are not sorted by
                ' name with them. Each has Pk 0, reuses its name as abbreviation, is marked
                ' official, and puts its ID where other DTOs carry Codigo_Interno.
                mylist.Add(New DALDTOs.DTOCursos(0, cursovoc.Nome, cursovoc.Nome, "", idNivelEnsino, "", "", True, "", 0, False, False, 0, 0, 0, cursovoc.ID, False, False))
            Next
        End If
        Return mylist
    End Function

    ''' <summary>
    ''' Returns official level-5 courses whose Codigo_Interno is in the fixed list and that are in
    ''' force in anoLectivo, ordered by name.
    ''' </summary>
    Public Function DaListaCursosOficiaisGaia(anoLectivo As Integer) As List(Of DALDTOs.DTOCursos)
        ' As in DaListaCursosOficiais, a null AnoLectivoInicio counts as 0 and a null
        ' AnoLectivoFim means open-ended. No school filter
        ' is applied.
        Dim mylist As List(Of DALDTOs.DTOCursos) = Q(2, (DB.Select().From(Curso.Schema)).BuildSqlStatement() &
                                                     " WHERE " & Curso.Columns.Fk_NivelEnsino & " = 5 " &
                                                     " AND " & Curso.Columns.Codigo_Interno & " IN (488,489,490,491,492,493,494,495,496,497,498,499,500,501,502,503,504,505,506,507,508,509,510) " &
                                                     " AND " & Curso.Columns.CursoOficial & " <> 0 AND Isnull(" & Curso.Columns.AnoLectivoInicio & ",0) <= @anoLectivo " &
                                                     " AND (Isnull(" & Curso.Columns.AnoLectivoFim & ",0) = 0 OR " & Curso.Columns.AnoLectivoFim & " >= @anoLectivo)" &
                                                     " ORDER BY " & Curso.Columns.Nome, Parameter(Of Integer)("anoLectivo", anoLectivo)).ToTypedList(Of DALDTOs.DTOCursos)()

        Return mylist
    End Function

    ''' <summary>
    ''' Groups the school's courses under their teaching levels, with levels in their Ordem order. A
    ''' level with no courses adds nothing, and a course whose level is not in the loaded level
    ''' collection is dropped. soNaoOficial limits the list to CursoOficial = 0.
    ''' </summary>
    Public Function DaListaNivelEnsinoECursos(pkEscola As Integer, soNaoOficial As Boolean, escolaAcores As Boolean, soActivos As Boolean, anolectivo As Integer) As List(Of DALDTOs.DTOCursos)

        Dim DToCursos As New List(Of DALDTOs.DTOCursos)

        ' pkEscola is passed as a query parameter; only the optional official-course condition is
        ' concatenated into the SQL text.
        Dim cursos As CursoCollection = New InlineQuery("SubSonicProviderEnsinoBasico").ExecuteAsCollection(Of DALENSINOBASICO.CursoCollection)((DB.Select() _
          .From(DALENSINOBASICO.Curso.Schema)).BuildSqlStatement() & " WHERE " & Curso.Columns.Fk_Escola & " = @pkEscola " & If(soNaoOficial, " AND " & Curso.Columns.CursoOficial & " = 0", ""), pkEscola)

        Dim utilService As New GLOBAL_.UtilService
        Dim curriculoservice As New CurriculosService
        Dim macau = MacauService.IsMacau
        For Each nivEnsino In (New DALMISI.NivelEnsinoCollection).Load().OrderBy(Function(x) x.Ordem)
            For Each curso As DALENSINOBASICO.Curso In From c In cursos Where c.Fk_NivelEnsino = nivEnsino.Pk_NivelEnsino
                ' AndAlso binds tighter than OrElse, so this reads (Macau and not a Macau course)
                ' or (not Macau and a Macau course). On Macau only Macau courses pass; elsewhere
                ' only non-Macau ones do.
                If macau AndAlso Not MacauService.IsCursoMacau(curso.Codigo_Interno) OrElse Not macau AndAlso MacauService.IsCursoMacau(curso.Codigo_Interno) Then
                    Continue For
                End If
                ' Activation is checked for every course even when soActivos is False, because the
                ' DTO always receives Not cursoactivo.
                Dim cursoactivo = curriculoservice.CheckIfCursoIsActivated(curso, anolectivo)
                If soActivos AndAlso Not cursoactivo Then Continue For
                ' Nullable course fields pass through TryGetValue with fallbacks: an empty string
                ' for SaidaProfissional, 0 for the training area, and False for the Azores and UC
                ' flags.
                DToCursos.Add(New DALDTOs.DTOCursos(curso.Pk_Curso, curso.Nome, curso.Abreviatura, curso.DecretoLei, nivEnsino.Pk_NivelEnsino, nivEnsino.Abreviatura, nivEnsino.Designacao, curso.CursoOficial, utilService.TryGetValue(Of String)(curso.SaidaProfissional, ""), utilService.TryGetValue(Of Integer)(curso.Fk_CEFAreaFormacao, 0), Not (cursoactivo), utilService.TryGetValue(Of Boolean)(curso.CurriculoAcores, False), curso.AnoLectivoInicio, curso.AnoLectivoFim, curso.Fk_ProfessorDirectorCurso, curso.Codigo_Interno, curso.DiretorDeCursoPodeEditarCurso, utilService.TryGetValue(Of Boolean)(curso.CursoComUC, False)))
            Next
        Next

        Return DToCursos

    End Function

    ''' <summary>
    ''' Returns the distinct Fk_Curso values of the loaded DisciplinasSecundarioOfertaEscola rows;
    ''' no school filter is applied here.
    ''' </summary>
    Private Function GetCursosConfigurados() As List(Of Integer)
        Return Lists.Distinct(Of DALENSINOBASICO.DisciplinasSecundarioOfertaEscola, Integer)((New DALENSINOBASICO.DisciplinasSecundarioOfertaEscolaCollection).Load(), DALENSINOBASICO.DisciplinasSecundarioOfertaEscola.Columns.Fk_Curso).ToList
    End Function

    ''' <summary>
    ''' Lista as disciplinas de um determinado curso
    ''' </summary>
    ''' <param name="idCurso">O curso a pesquisar</param>
    Public Function DaListaDisciplinasECargaHorariaPRE(idCurso As Integer) As List(Of DALDTOs.DTODisciplinasTurmasPre)
        'A OPCIONAL no pre, é uma das opcoes de ultimo ano, nao pode acontecer... Nao tem tratamento!
        Dim k As New List(Of DALDTOs.DTODisciplinasTurmasPre)

        ' Without aliases, the row values are read below by these column-name constants.
        ' DisciplinaActiva must equal exactly 1 here, which is stricter than the <> 0 used for
        ' CEF.
        Dim dtdisciplinas As DataTable = DB.Select _
            (
                MatrizCurricular.Columns.Fk_Curso,
                MatrizCurricular.Columns.Fk_Disciplina,
                Disciplina.Columns.NomeExtenso,
                MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar,
                MatrizCurricular.Columns.Pk_MatrizCurricular,
                MatrizCurricular.Columns.Ordem,
                MatrizCurricular.Columns.MostraDisciplinaNaPauta,
                MatrizCurricular.Columns.MostraEmRegistosAvaliacao
            ) _
            .From(GalmelioDal.DALENSINOBASICO.Disciplina.Schema) _
            .InnerJoin(MatrizCurricular.Fk_DisciplinaColumn, Disciplina.Pk_DisciplinaColumn) _
            .Where(MatrizCurricular.Columns.Fk_Curso).IsEqualTo(idCurso) _
            .And(MatrizCurricular.Columns.DisciplinaActiva).IsEqualTo(1) _
            .OrderAsc(MatrizCurricular.Columns.Ordem) _
        .ExecuteDataSet.Tables(0)

        Dim lista = dtdisciplinas.Distinct(Of Integer)(MatrizCurricular.Columns.Pk_MatrizCurricular)

        ' Distribution rows for year 4 are excluded, so only years 1 to 3 can fill the three
        ' slots. Rows are ordered by the distribution's own Ordem.
        Dim dtdistribuicao = DB.Select() _
            .From(DistribuicaoCurricular.Schema) _
            .Where(DistribuicaoCurricular.Columns.Fk_MatrizCurricular) _
                .In(lista) _
            .And(DistribuicaoCurricular.Columns.Fk_Ano) _
                .IsNotEqualTo(4 _
        ).OrderAsc(DistribuicaoCurricular.Columns.Ordem) _
        .ExecuteDataSet

        For Each r As DataRow In dtdisciplinas.Rows

            Dim ch1 = 0.0
            Dim ch2 = 0.0
            Dim ch3 = 0.0

            Dim dc1 = 0
            Dim dc2 = 0
            Dim dc3 = 0
            Dim tipoAvaliacao = 0
            Dim idMatrizCurricular = 0

            ' The object value is converted implicitly to Integer and then used in the row filter
            ' below.
            idMatrizCurricular = r(MatrizCurricular.Columns.Pk_MatrizCurricular)

            Dim filter = DistribuicaoCurricular.Columns.Fk_MatrizCurricular
            ' The DataTable.Select filter is built from the integer id and picks this matrix row's
            ' distributions from the single loaded table.
            Dim rows() As DataRow =
                dtdistribuicao.Tables(0).Select(filter & " = " & idMatrizCurricular)

            For Each l In rows

                Dim chr = l.Try(Of Double)(DistribuicaoCurricular.Columns.CargaHoraria, 0)
                Dim idd = CInt(l(DistribuicaoCurricular.Columns.Pk_DistribuicaoCurricular))
                ' tipoAvaliacao ends as the value from the last matching row in Ordem order, and
                ' stays 0 when there is none. A year outside 1 to 3 is ignored, and if two rows
                ' share a year the later one overwrites the earlier.
                tipoAvaliacao = CInt(l(DistribuicaoCurricular.Columns.Fk_TipoAvaliacao))
                Select Case CInt(l(DistribuicaoCurricular.Columns.Fk_Ano))
                    Case 1
                        ch1 = chr
                        dc1 = idd
                    Case 2
                        ch2 = chr
                        dc2 = idd
                    Case 3
                        ch3 = chr
                        dc3 = idd
                End Select
            Next

            ' CInt and CStr throw on DBNull, so course, discipline, name, option group, matrix id
            ' and Ordem must be non-null. Only the two display flags are guarded, falling back to
            ' False and True.
            k.Add(New DALDTOs.DTODisciplinasTurmasPre(
                  CInt(r(MatrizCurricular.Columns.Fk_Curso)),
                  CInt(r(MatrizCurricular.Columns.Fk_Disciplina)),
                  CStr(r(Disciplina.Columns.NomeExtenso)),
                  CInt(r(MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar)),
                  CInt(r(MatrizCurricular.Columns.Pk_MatrizCurricular)),
                  ch1,
                  dc1,
                  ch2,
                  dc2,
                  ch3,
                  dc3,
                  CInt(r(MatrizCurricular.Columns.Ordem)),
                  tipoAvaliacao,
                  If(r(MatrizCurricular.Columns.MostraDisciplinaNaPauta) IsNot DBNull.Value, CBool(r(MatrizCurricular.Columns.MostraDisciplinaNaPauta)), False),
                  If(r(MatrizCurricular.Columns.MostraEmRegistosAvaliacao) IsNot DBNull.Value, CBool(r(MatrizCurricular.Columns.MostraEmRegistosAvaliacao)), True)
                  ))
        Next

        Return k

    End Function

    ''' <summary>
    ''' Builds the label "year name + space + discipline name" for one distribution id. The first
    ''' query finds the discipline and its Fk_Ano through the matrix join. The second looks up that
    ''' year's NomeExtensoParaTurma in the identity schema.
    ''' </summary>
    Public Function DaAnoDisciplinaPelaDistribuicao(idDistrinuicao As Integer) As String

        Dim dtdisciplinas As DataTable = DB.Select _
            (
                MatrizCurricular.Columns.Fk_Curso,
                MatrizCurricular.Columns.Fk_Disciplina,
                Disciplina.Columns.NomeExtenso,
                DistribuicaoCurricular.Columns.Fk_Ano,
                MatrizCurricular.Columns.MostraDisciplinaNaPauta
            ) _
            .From(GalmelioDal.DALENSINOBASICO.Disciplina.Schema) _
            .InnerJoin(MatrizCurricular.Fk_DisciplinaColumn, Disciplina.Pk_DisciplinaColumn) _
            .InnerJoin(DistribuicaoCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
            .Where(DistribuicaoCurricular.Columns.Pk_DistribuicaoCurricular).IsEqualTo(idDistrinuicao) _
            .OrderAsc(MatrizCurricular.Columns.Ordem) _
        .ExecuteDataSet.Tables(0)

        ' Only the first row is used; the id is a primary key, so the join should give a single
        ' row.
        Dim nomeDisciplina = dtdisciplinas.FirstCell(Of String)(Disciplina.Columns.NomeExtenso)

        ' Fk_Ano is read as text and used directly as the NomeAnoEscolar key in the next query.
        Dim idAnoEscolar = dtdisciplinas.FirstCell(Of String)(DistribuicaoCurricular.Columns.Fk_Ano)

        Dim naeTable As DataTable = GalmelioDal.DALIDENT.DB.Select(GalmelioDal.DALIDENT.NomeAnoEscolar.Columns.NomeExtensoParaTurma) _
        .From(GalmelioDal.DALIDENT.NomeAnoEscolar.Schema) _
        .Where(GalmelioDal.DALIDENT.NomeAnoEscolar.Columns.Pk_NomeAnoEscolar).IsEqualTo(idAnoEscolar) _
            .OrderAsc(MatrizCurricular.Columns.Ordem) _
        .ExecuteDataSet.Tables(0)


        Dim ano = naeTable.FirstCell(Of String)(GalmelioDal.DALIDENT.NomeAnoEscolar.Columns.NomeExtensoParaTurma)
        Return ano & " " & nomeDisciplina

    End Function

End Class
End Namespace
