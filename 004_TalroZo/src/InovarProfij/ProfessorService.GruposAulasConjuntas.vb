' Reads a teacher's curriculum and offer data through SubSonic queries and shapes it into DTO
' lists for joint-class ("aulas conjuntas") screens, and deletes joint-class groups. The two
' joint-class readers share one pattern. A DISTINCT query with fixed column aliases loads the
' teacher's active offers for a school year. One extra query then fetches every group for all
' offer ids in that result. Lookup dictionaries built from the distinct keys supply year, school
' and name text. Each row becomes a DTO carrying its groups as an id-to-label dictionary. The
' delete methods hand each group id to a fresh ProfessorService instance.
Imports Newtonsoft.Json
Imports InovarDal
Imports i9.Services
Imports TalroZo.InovarProfij.ProfessorService
Imports System.Web
Imports InovarDal.DALENSINOBASICO
Imports TalroZo.EnsinoBasico
Imports Newtonsoft.Json.Linq
Imports TalroZo.DALDTOs
Imports SubSonic
Imports MilaLia.Core.Extensions.Data
Namespace InovarProfij
Partial Public Class ProfessorService

    ''' <summary>
    ''' Returns one DTO per curriculum area of a modular matrix in a school year. The area ids come
    ''' from grouping the parameter rows, and their descriptive fields come from a single bulk
    ''' lookup.
    ''' </summary>
    Public Function DaListaDominiosModulo(ByVal pkMatrizCurricular As Integer, ByVal anoLectivo As Integer) As List(Of DTOAreasParametrosCurriculos)

        Dim listaAreasParametrosCurriculos = New List(Of DTOAreasParametrosCurriculos)()

        Dim dtoAreasParametrosCurriculos As DTOAreasParametrosCurriculos

        ' Grouping on the area column yields each area id once. The alias is the column name that
        ' the Distinct call and the loop below read. The loop asks for "FK_..." with different
        ' casing, which DataRow resolves because column lookup falls back to a case-insensitive
        ' match.
        Dim areasParametrosCurriculos = DB.Select(New Aggregate(ParametroCurriculoModulo.Fk_AreaParametroCurriculoModuloColumn, "Fk_AreaParametroCurriculoDisciplina", AggregateFunction.GroupBy))
        areasParametrosCurriculos.From(ParametroCurriculoModulo.Schema)

        ' The ascending order on the area key sets the order of the returned list.
        areasParametrosCurriculos.Where(ParametroCurriculoModulo.Columns.Fk_MatrizModular).IsEqualTo(pkMatrizCurricular).And(ParametroCurriculoModulo.Columns.AnoLectivoParametro).IsEqualTo(anoLectivo).OrderAsc(ParametroCurriculoModulo.Columns.Fk_AreaParametroCurriculoModulo)

        Dim dtAreasParametrosCurriculos = areasParametrosCurriculos.ExecuteDataSet().Tables(0)

        ' All distinct area ids are resolved in one call instead of one lookup per row.
        Dim hashAreaParametroCurriculoDisciplina = UtilService.HashAreaParametroCurriculoDisciplina(dtAreasParametrosCurriculos.Distinct(Of Integer)("Fk_AreaParametroCurriculoDisciplina"))

        For Each row As DataRow In dtAreasParametrosCurriculos.Rows

            ' These defaults are kept when an area id is missing from the lookup, so such an area
            ' still appears, with empty texts and zero numbers.
            Dim descricaoArea As String = "", codigo As String = "", abreviaturaArea As String = "", fkNivelEnsino As Integer = 0, anoLectivoArea As Integer = 0, ordemArea As Integer = 0
            Dim fkAreaDisciplina As Integer = CInt(row("FK_AreaParametroCurriculoDisciplina"))

            If hashAreaParametroCurriculoDisciplina.ContainsKey(fkAreaDisciplina) Then
                With hashAreaParametroCurriculoDisciplina(fkAreaDisciplina)
                    descricaoArea = .DescricaoArea
                    codigo = .Codigo
                    abreviaturaArea = .AbreviaturaArea
                    fkNivelEnsino = .Fk_NivelEnsino
                    anoLectivoArea = .AnoLectivoAreaParametro
                    ordemArea = .OrdemArea
                End With
            End If

            ' Every DTO gets the same AppItem value as its last argument, whatever the area.
            dtoAreasParametrosCurriculos = New DTOAreasParametrosCurriculos().NewDTO(fkAreaDisciplina, codigo, abreviaturaArea, descricaoArea, fkNivelEnsino, anoLectivoArea, ordemArea, MilaLia.Core.Shared.AppItem.ProfIJ_ID_PCD_Area_Disciplina)
            listaAreasParametrosCurriculos.Add(dtoAreasParametrosCurriculos)
        Next

        Return listaAreasParametrosCurriculos
    End Function

    ''' <summary>
    ''' Returns a two-element list: index 0 is the earliest start and index 1 the latest end of the
    ''' teacher's active module offers in the class.
    ''' </summary>
    Public Function DaDatasLimiteProfessorActivoModulos(ByVal pkProfessor As Integer, ByVal pkTurma As Integer) As List(Of DateTime)
        ' The earliest start and the latest end among the teacher's active module offers in this
        ' class are returned in a single row.
        Dim datas = DB.Select(New Aggregate(OfertaModuloProfessor.InicioColumn, "DataInicio", AggregateFunction.Min),
                              New Aggregate(OfertaModuloProfessor.FimColumn, "DataTermo", AggregateFunction.Max)) _
                       .From(OfertaModuloProfessor.Schema) _
                       .InnerJoin(OfertaTurnoModulo.Pk_OfertaTurnoModuloColumn, OfertaModuloProfessor.Fk_OfertaTurnoModuloColumn) _
                       .InnerJoin(OfertaModular.Pk_OfertaModularColumn, OfertaTurnoModulo.Fk_OfertaModularColumn) _
                       .Where(OfertaModuloProfessor.Columns.Fk_Professor).IsEqualTo(pkProfessor) _
                       .And(OfertaModuloProfessor.Columns.Activo).IsEqualTo(1) _
                       .And(OfertaModular.Columns.Fk_Turma).IsEqualTo(pkTurma) _
                       .ExecuteDataSet().Tables(0)

        ' Both slots start as Now, so callers always receive exactly two dates.
        Dim dts = New List(Of DateTime)(New DateTime() {Now, Now})

        ' An aggregate query with no GROUP BY yields one row even when nothing matches, with NULL
        ' values. That case is handled by the TryGetValue fallback below, not by this check.
        If datas.Rows.Count = 0 Then Return dts

        Dim util = New GLOBAL_.UtilService()
        ' Only the single aggregated row is read. Now is passed as the
        ' fallback value for each date.
        dts(0) = util.TryGetValue(Of DateTime)(datas.Rows(0)("DataInicio"), Now)
        dts(1) = util.TryGetValue(Of DateTime)(datas.Rows(0)("DataTermo"), Now)

        Return dts
    End Function

    ''' <summary>
    ''' Discipline variant. It lists each active discipline offer of the teacher in the year,
    ''' limited to the school years from GetListYearProfij, with its joint-class groups. The last
    ''' DTO argument is False.
    ''' </summary>
    Public Function DaAulasConjuntasIDProfessorDisciplinas(ByVal pkProfessor As Integer, ByVal anoLectivo As Integer) As List(Of DTOGrupoAulasConjuntasProfij)

        Dim retorno As New List(Of DTOGrupoAulasConjuntasProfij)
        Dim util = New UtilsService()
        Dim listAnosEB = util.GetListYearProfij()

        ' The aliases give fixed column names that both this method and the module variant read.
        ' Ordering by discipline name and then shift number sets the output order.
        Using dt = DB.Select({"DISTINCT " & Disciplina.Columns.Pk_Disciplina & " Pk_Disciplina",
                              Disciplina.Columns.Sigla & " Sigla",
                              OfertaTurno.Columns.Numero & " Numero",
                              Disciplina.Columns.NomeExtenso & " NomeExtenso",
                              OfertaTurno.Columns.Pk_OfertaTurno & " Pk_OfertaTurno",
                              OfertaProfessor.Columns.Pk_OfertaProfessor & " Pk_OfertaProfessor",
                              Turma.Columns.Pk_Turma & " Pk_Turma",
                              Turma.Columns.Fk_Escola & " Fk_Escola",
                              Turma.Columns.Designacao & " Designacao",
                              Turma.Columns.Fk_Ano & " Fk_Ano",
                              MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " Fk_GrupoOpcaoDisciplinar"}).From(OfertaProfessor.Schema) _
        .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, OfertaProfessor.Fk_OfertaTurnoColumn) _
        .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
        .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
        .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
        .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
        .Where(OfertaProfessor.Columns.Fk_Professor).IsEqualTo(pkProfessor) _
        .And(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
        .And(OfertaProfessor.Columns.Activo).IsNotEqualTo(0) _
        .And(Turma.Columns.Fk_Ano).In(listAnosEB) _
        .OrderAsc(Disciplina.Columns.NomeExtenso) _
        .OrderAsc(OfertaTurno.Columns.Numero) _
        .ExecuteDataSet().Tables(0)


            ' One query loads the groups of every offer in the result. They are filtered per row
            ' in memory further down, which avoids one query per row.
            Dim grupos = DB.Select().From(GrupoAulasConjunta.Schema).Where(GrupoAulasConjunta.Columns.Fk_OfertaProfessor).In(dt.Distinct("Pk_OfertaProfessor")).ExecuteAsCollection(Of GrupoAulasConjuntaCollection)()

            ' The dictionaries below are indexed directly, so each Fk_Ano, Fk_Escola and
            ' Fk_GrupoOpcaoDisciplinar in the result, or 0 when NULL, must be a key in them.
            Dim hashAnos = UtilService.HashNomeAnoEscolar(dt.Distinct("Fk_Ano"))
            Dim hashEscolasAgrupamento = UtilService.HashEscolaAgrupamento(dt.Distinct("Fk_Escola"))
            Dim hashGruposDisciplinares = UtilService.HashGrupoOpcaoDisciplinar(dt.Distinct("Fk_GrupoOpcaoDisciplinar"))
            Dim tService = New TurmaService()

            For Each row As DataRow In dt.Rows

                Dim nomeAno = hashAnos(row.Try("Fk_Ano", 0))
                Dim escola = hashEscolasAgrupamento(row.Try("Fk_Escola", 0))
                Dim nomeDisc = CType(row("NomeExtenso"), String)
                Dim grupoDisci = hashGruposDisciplinares(row.Try("Fk_GrupoOpcaoDisciplinar", 0)).Abreviatura
                ' The label is built in steps: "Matemática" with abbreviation "A" becomes
                ' "Matemática (A)". If the offer has shifts and Numero is 2, the next line turns
                ' it into "Matemática (A) (T2)".
                If grupoDisci <> "" Then nomeDisc = nomeDisc & " (" & grupoDisci & ")"
                If tService.VerificaDisciplinaTemTurno(row.Try("Pk_OfertaTurno", 0)) Then nomeDisc = nomeDisc & " (T" & row.Try("Numero", 0) & ")"

                Dim pkOfertaProfessor As Integer = CInt(row("Pk_OfertaProfessor"))
                ' Maps each group's primary key to its Grupo value as text, inserted in ascending
                ' Grupo order.
                Dim grupoAux = (From c In grupos
                    Where c.Fk_OfertaProfessor = pkOfertaProfessor
                    Order By c.Grupo).ToDictionary(Function(k) k.Pk_GrupoAulasConjuntas, Function(v) CStr(v.Grupo))

                ' The class label reads "<short year name> (<designation>) / <school name>".
                retorno.Add(New DTOGrupoAulasConjuntasProfij(pkOfertaProfessor, grupoAux, row.Try("Pk_Turma", 0), nomeAno.NomeAbreviadoParaTurma & " (" & row.Try("Designacao") & ") / " & escola.NomeEscola, row.Try("Pk_Disciplina", 0), nomeDisc, row.Try("Fk_Escola", 0), row.Try("Fk_Ano", 0), False))

            Next
        End Using


        Return retorno
    End Function

    ''' <summary>
    ''' Module variant of the method above. Its aliases reuse the names Pk_OfertaTurno and
    ''' Pk_OfertaProfessor for the module tables so that the row handling matches. It has no
    ''' school-year list filter, and the last DTO argument is True.
    ''' </summary>
    Public Function DaAulasConjuntasModulosIDProfessor(ByVal pkProfessor As Integer, ByVal anoLectivo As Integer) As List(Of DTOGrupoAulasConjuntasProfij)
        Dim retorno As New List(Of DTOGrupoAulasConjuntasProfij)
        Dim service As New ModulosUFCDService

        Using dt = DB.Select({"DISTINCT " & OfertaTurnoModulo.Columns.Numero & " Numero",
                              OfertaTurnoModulo.Columns.Pk_OfertaTurnoModulo & " Pk_OfertaTurno",
                              OfertaModuloProfessor.Columns.Pk_OfertaModuloProfessor & " Pk_OfertaProfessor",
                              Turma.Columns.Pk_Turma & " Pk_Turma",
                              Turma.Columns.Fk_Escola & " Fk_Escola",
                              Turma.Columns.Designacao & " Designacao",
                              Turma.Columns.Fk_Ano & " Fk_Ano",
                              MatrizModular.Columns.Fk_Modulo,
                              MatrizModular.Columns.Fk_GrupoOpcaoModular & " Fk_GrupoOpcaoDisciplinar"}).From(OfertaModuloProfessor.Schema) _
        .InnerJoin(OfertaTurnoModulo.Pk_OfertaTurnoModuloColumn, OfertaModuloProfessor.Fk_OfertaTurnoModuloColumn) _
        .InnerJoin(OfertaModular.Pk_OfertaModularColumn, OfertaTurnoModulo.Fk_OfertaModularColumn) _
        .InnerJoin(MatrizModular.Pk_MatrizModularColumn, OfertaModular.Fk_MatrizModularColumn) _
        .InnerJoin(Turma.Pk_TurmaColumn, OfertaModular.Fk_TurmaColumn) _
        .Where(OfertaModuloProfessor.Columns.Fk_Professor).IsEqualTo(pkProfessor) _
        .And(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
        .And(OfertaModuloProfessor.Columns.Activo).IsNotEqualTo(0) _
        .OrderAsc(OfertaTurnoModulo.Columns.Numero) _
        .ExecuteDataSet().Tables(0)

            ' Module names are looked up once for all distinct module ids in the result.
            Dim hashModulos = service.GetDicModulos(dt.Distinct(MatrizModular.Columns.Fk_Modulo).ToList())

            ' Groups come from the module group table, keyed by the module offer-professor id
            ' aliased as Pk_OfertaProfessor.
            Dim grupos = DB.Select().From(GrupoAulasConjuntasModulo.Schema).Where(GrupoAulasConjuntasModulo.Columns.Fk_OfertaModuloProfessor).In(dt.Distinct("Pk_OfertaProfessor")).ExecuteAsCollection(Of GrupoAulasConjuntasModuloCollection)()

            Dim hashAnos = UtilService.HashNomeAnoEscolar(dt.Distinct("Fk_Ano"))
            Dim hashEscolasAgrupamento = UtilService.HashEscolaAgrupamento(dt.Distinct("Fk_Escola"))

            Dim tService = New TurmaService()

            For Each row As DataRow In dt.Rows

                Dim nomeAno = hashAnos(row.Try("Fk_Ano", 0))
                Dim escola = hashEscolasAgrupamento(row.Try("Fk_Escola", 0))
                Dim fkModulo = row.Try(MatrizModular.Columns.Fk_Modulo, 0)
                ' A row whose module has no name is dropped, so the result can hold fewer entries
                ' than the query returned.
                If Not hashModulos.ContainsKey(fkModulo) Then Continue For
                Dim nomeDisc = hashModulos(fkModulo)
                If tService.VerificaDisciplinaTemTurno(row.Try("Pk_OfertaTurno", 0)) Then nomeDisc = nomeDisc & " (T" & row.Try("Numero", 0) & ")"

                Dim pkOfertaProfessor As Integer = CInt(row("Pk_OfertaProfessor"))
                Dim grupoAux = (From c In grupos
                    Where c.Fk_OfertaModuloProfessor = pkOfertaProfessor
                    Order By c.Grupo).ToDictionary(Function(k) k.Pk_GrupoAulasConjuntasModulos, Function(v) CStr(v.Grupo))

                ' The module id fills the position that the discipline variant uses for
                ' Pk_Disciplina.
                retorno.Add(New DTOGrupoAulasConjuntasProfij(pkOfertaProfessor, grupoAux, row.Try("Pk_Turma", 0), nomeAno.NomeAbreviadoParaTurma & " (" & row.Try("Designacao") & ") / " & escola.NomeEscola, row.Try(MatrizModular.Columns.Fk_Modulo, 0), nomeDisc, row.Try("Fk_Escola", 0), row.Try("Fk_Ano", 0), True))

            Next
        End Using


        Return retorno
    End Function

    ''' <summary>
    ''' Processes the ids in list order, one call per id. An exception in one call stops the ids
    ''' after it.
    ''' </summary>
    Public Sub ApagaAulasConjuntasDisciplina(pksGrupoAulasConjuntas As List(Of Integer))
        Dim service As New ProfessorService()
        pksGrupoAulasConjuntas.ForEach(AddressOf service.ApagaGrupoAulaConjuntaESeparaSumarios)
    End Sub

    ''' <summary>
    ''' Same as the discipline version, but uses the module delete routine for each id.
    ''' </summary>
    Public Sub ApagaAulasConjuntasModulos(pksGrupoAulasConjuntas As List(Of Integer))
        Dim service As New ProfessorService()
        pksGrupoAulasConjuntas.ForEach(AddressOf service.ApagaGrupoAulaConjuntaESeparaSumariosModulos)
    End Sub
End Class
End Namespace
