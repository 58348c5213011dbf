' Gathers the enrolled students of a class's discipline together with the absences already
' recorded against a replacement summary, and also maintains and lists teachers.
' GetAlunosComFaltasNaoIntegrado builds one SQL query over offers, enrollments and classes and
' loads the summary's absences once. It then walks the result rows, building one DTOAlunoFaltas
' per enrollment from identity and situation data fetched in bulk beforehand.
' AtribuiNomesReduzidos fills in short names and writes them in a single batch save.
' DaListaProfessores unions teacher ids from non-teaching activities, teaching offers and,
' optionally, the professional subsystem, and returns them keyed by id with their names.
Imports InovarDal.SubSonicHelper.ConnString
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports TalroZo.DALDTOs
Imports MilaLia.Core.Extensions.Data
Imports InovarDal.Models.Interfaces
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions

Namespace EnsinoBasico
Partial Public Class ProfessorServiceNovoLayout


    ''' <summary>
    ''' Returns one entry per enrollment; the date and time strings are copied into each DTO
    ''' unchanged, and idSumario selects which recorded absences are attached.
    ''' </summary>
    Public Function GetAlunosComFaltasNaoIntegrado(pkTurma_pkOfertaTurno As List(Of Tuple(Of Integer, Integer)), pkDisciplina As Integer, data As Date, horainicio As String, horatermo As String, idSumario As Integer) As List(Of DTOAlunoFaltas)
        ' Keyed by enrollment id so that each enrollment yields a single result.
        Dim dicAlunoFaltas As New Dictionary(Of Integer, DTOAlunoFaltas)

        Dim sF As New FaltasService
        Dim uS As New GLOBAL_.UtilService
        Dim mS As New EnsinoSecundario.MatriculasService

        Dim query As String
        ' Fk_Professor is part of the DISTINCT column list, so an enrollment in an offer taught by
        ' several teachers comes back once per teacher; the loop below keeps only the first of
        ' those rows.
        query = DALENSINOBASICO.DB.Select("DISTINCT " & Matricula.Columns.Fk_Aluno & " IDAluno",
                            LinhaMatricula.Columns.Fk_SituacaoMatricula & " IDSituacao",
                            Matricula.Columns.Fk_SituacaoDaMatricula & " IDSituacaoDaMatricula",
                            Matricula.Columns.Pk_Matricula & " AS IDMatricula",
                            LinhaMatricula.Columns.Pk_LinhaMatricula & " AS IDLinhaMatricula",
                            OfertaProfessor.Columns.Fk_Professor,
                            Turma.Columns.Pk_Turma & " AS Pk_Turma",
                            Turma.Columns.AnoLectivo & " AS AnoLectivo",
                            MatrizCurricular.Columns.Fk_Disciplina,
                            OfertaTurno.Columns.Pk_OfertaTurno,
                            Matricula.Columns.DataSituacaoDaMatricula & " DataSituacaoDaMatricula").From(OfertaProfessor.Schema).
            InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, OfertaProfessor.Fk_OfertaTurnoColumn).
            InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
            InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn).
            InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn).
            InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn).
            InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
            BuildSqlStatement()
        ' Class ids and offer ids filter independently: for the pairs (10,5) and (10,7) the query
        ' keeps class 10 and offers 5 or 7, without tying each offer to its own class.
        query &= " WHERE " & Turma.Columns.Pk_Turma & " IN " & GLOBAL_.UtilService.BuildIN(From x In pkTurma_pkOfertaTurno Select x.Item1)
        ' The discipline is bound as a parameter in the SQL.Q call below, while the id lists are
        ' written into the text.
        query &= " AND " & MatrizCurricular.Columns.Fk_Disciplina & " = @pkDisciplina "
        ' Only enrollment lines whose situation counts as enrolled are returned.
        query &= " AND " & LinhaMatricula.Columns.Fk_SituacaoMatricula & " IN " & GLOBAL_.UtilService.BuildIN(uS.GetSituacoesMatriculado())
        If pkTurma_pkOfertaTurno.Count > 0 Then
            query &= " AND " & OfertaTurno.Columns.Pk_OfertaTurno & " IN " & GLOBAL_.UtilService.BuildIN(From x In pkTurma_pkOfertaTurno Select x.Item2)
        End If

        ' All absences linked to this summary are read once and matched to enrollments in memory,
        ' so no query runs per row.
        Dim matriculasfrequentadas As List(Of MatriculaFaltaNaoIntegrado) = New MatriculaFaltaNaoIntegradoCollection().Where(MatriculaFaltaNaoIntegrado.Columns.Fk_SumarioSubstituicao, idSumario).Load().GetList()

        Using dt As DataTable = SQL.Q(SubsonicProviderHelpers.Basico, query, SQL.Parameter("pkDisciplina", pkDisciplina))
            Dim alunos_processados As List(Of Integer)
            alunos_processados = New List(Of Integer)

            ' Both situation columns are combined so that one HashSituacao call covers both
            ' lookups made for each row.
            Dim pksSituacao = dt.Distinct("IDSituacao").Concat(dt.Distinct("IDSituacaoDaMatricula"))
            ' Student identities are fetched in one call for every distinct student in the result.
            Dim dicIdentAlunos = UtilService.DaIdentAlunos(dt.Distinct("IDAluno"))
            Dim dicSituacoes = UtilService.HashSituacao(pksSituacao.ToList())

            For Each dr As DataRow In dt.Rows
                Dim pkMatricula As Int32 = dr.Try("IDMatricula", 0)
                Dim fkAluno As Int32 = dr.Try("IDAluno", 0)
                Dim Pk_Turma As Int32 = dr.Try("Pk_Turma", 0)

                ' Skips repeated rows of an enrollment already handled, such as the extra row
                ' produced by a second teacher.
                If alunos_processados.Contains(pkMatricula) Then Continue For

                Dim fkSituacao As Int32 = dr.Try("IDSituacao", 0)
                Dim fkSituacaoDaMatricula As Int32 = dr.Try("IDSituacaoDaMatricula", 0)
                ' A missing situation date falls back to 1 January 1900.
                Dim DataSituacaoDaMatricula As Date = dr.Try("DataSituacaoDaMatricula", New Date(1900, 1, 1))


                Dim ia = dicIdentAlunos(fkAluno)

                Dim dTF As New List(Of FaltasService.DTOTipoFalta)
                Dim lst As List(Of MatriculaFaltaNaoIntegrado)
                lst = matriculasfrequentadas.FindAll(Function(x) x.Fk_Matricula = pkMatricula)
                ' Each absence becomes a DTOTipoFalta carrying its record id and the Ref of its
                ' absence type, which is looked up once per absence.
                If lst.Any() Then lst.ForEach(Sub(x) dTF.Add(New FaltasService.DTOTipoFalta(x.Pk_MatriculaFalta, sF.GetTipoFalta(x.Fk_TipoFalta).Ref)))


                Dim defSitAuxMatricula As New InovarDal.DALMISI.SituacaoMatricula
                Dim defSitAuxSitMatric As New InovarDal.DALMISI.SituacaoMatricula

                ' An unknown situation id falls back to a freshly constructed SituacaoMatricula,
                ' so its Abreviatura is read from that object instead of from a loaded situation.
                Dim sitMatricula = dicSituacoes.Try(fkSituacao, defSitAuxMatricula)
                Dim sitSitMatricula = dicSituacoes.Try(fkSituacaoDaMatricula, defSitAuxSitMatric)

                ' The order number within the class is fetched separately for each enrollment.
                Dim NrOrdem = mS.GetNumeroOrdemTurma(pkMatricula, Pk_Turma)

                Dim vAFaltas As New DTOAlunoFaltas(fkAluno, ia.NumeroProcesso, ia.Nome, pkMatricula, fkSituacaoDaMatricula, sitSitMatricula.Abreviatura, DataSituacaoDaMatricula, fkSituacao, sitMatricula.Abreviatura, NrOrdem, pkDisciplina, dr.Try("IDLinhaMatricula", 0), data, horainicio, horatermo, 0, Pk_Turma, "", "")
                vAFaltas.DataNascimento = ia.Nascimento
                vAFaltas.FK_OfertaTurno = dr.Try("Pk_OfertaTurno", 0)
                If dicAlunoFaltas.ContainsKey(pkMatricula) Then
                    vAFaltas.Faltas = dicAlunoFaltas(pkMatricula).Faltas
                End If
                For Each f As FaltasService.DTOTipoFalta In dTF
                    vAFaltas.AddFalta(f.PK_MatriculaFalta, f.FK_TipoFalta)
                Next

                ' Stored by enrollment id, replacing any earlier entry for the same enrollment.
                dicAlunoFaltas(pkMatricula) = vAFaltas

                alunos_processados.Add(pkMatricula)
            Next
        End Using

        Return dicAlunoFaltas.Values.ToList()
    End Function

    ''' <summary>
    ''' Atribui o nome reduzido aos professores que não o têm
    ''' </summary>
    Public Sub AtribuiNomesReduzidos()

        Dim uS As New GLOBAL_.UtilService

        Dim out As New DALIDENT.ProfessorCollection
        Dim upt As DALIDENT.ProfessorCollection
        ' Loads the teachers selected by the NomeReduzido filter; each one gets a short name built
        ' by DaPrimeiroUltimoNome from its full name.
        upt = New DALIDENT.ProfessorCollection().Where(DALIDENT.Professor.Columns.NomeReduzido, "").Load

        Dim p As DALIDENT.Professor
        For Each elem In upt
            ' A separate entity is created from the key and only its short name is set; the
            ' entities are collected in out and written together by BatchSave.
            p = New DALIDENT.Professor(elem.Pk_Professor)
            p.NomeReduzido = uS.DaPrimeiroUltimoNome(elem.Nome)
            out.Add(p)
        Next
        out.BatchSave()

    End Sub

    ''' <summary>
    ''' Retorna uma lista de professores
    ''' </summary>
    ''' <param name="IncluirProfissional">Se referencia ou não o subSistema no cálculo do retorno</param>
    Public Function DaListaProfessores(anoLectivo As Integer, idEscola As Integer, apenasAtivosNaTurma As Boolean, IncluirProfissional As Boolean) As Dictionary(Of Int32, String)
        Dim dicProfessores As New Dictionary(Of Int32, String)
        Dim GS As New GLOBAL_.EscolaService

        ' The given school is expanded to every school of its grouping, so teachers from any of
        ' them are included.
        Dim lstEscola As List(Of DTOEscolasAgrup) = GS.DaListaEscolasAgrupamento(idEscola)
        Dim pksEscola As IEnumerable(Of Integer) = From x As DTOEscolasAgrup In lstEscola Select x.PK_EscolaAgrupamento


        Dim lfkProfessores As List(Of Integer) = Nothing
        ' Teachers with non-teaching activities are taken for the whole school year, with no
        ' school filter.
        lfkProfessores = DataTables.ColumnAsList(Of Integer)(DALENSINOBASICO.DB.Select("Distinct " & DALENSINOBASICO.ProfessorActividadesNaoLectiva.Columns.Fk_Professor).From(DALENSINOBASICO.ProfessorActividadesNaoLectiva.Schema).Where(DALENSINOBASICO.ProfessorActividadesNaoLectiva.Columns.AnoLectivo).IsEqualTo(anoLectivo).ExecuteDataSet.Tables(0))
        Dim SqlAtividadeLectiva = DALENSINOBASICO.DB.Select("DISTINCT " & DALENSINOBASICO.OfertaProfessor.Columns.Fk_Professor & " Fk_Professor").From(DALENSINOBASICO.OfertaProfessor.Schema).
            InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.OfertaProfessor.Fk_OfertaTurnoColumn).
            InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn).
            InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn).
            Where(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).
            And(DALENSINOBASICO.Turma.Columns.Fk_Escola).In(pksEscola)
        ' The constraint is appended to the same query object, so when requested only active
        ' teaching offers count.
        If apenasAtivosNaTurma Then SqlAtividadeLectiva.And(DALENSINOBASICO.OfertaProfessor.Columns.Activo).IsNotEqualTo(0)

        ' The same teacher may appear in both sources; duplicates are removed when identities are
        ' requested below.
        lfkProfessores.AddRange(DataTables.Distinct(SqlAtividadeLectiva.ExecuteDataSet.Tables(0), "Fk_Professor"))

        Dim SqlProfissional As SubSonic.SqlQuery
        ' The professional subsystem is consulted only when the caller asks for it and the
        ' subsystem is present.
        If IncluirProfissional AndAlso SubSistema.TemProfissional() Then
            SqlProfissional = BriteRix.DAL.DB.Select("DISTINCT " & BriteRix.DAL.ProfessorTurno.Columns.Fk_Professor & " Fk_Professor").From(BriteRix.DAL.ProfessorTurno.Schema).
                InnerJoin(BriteRix.DAL.OfertaTurno.Pk_OfertaTurnoColumn, BriteRix.DAL.ProfessorTurno.Fk_OfertaTurnoColumn).
                InnerJoin(BriteRix.DAL.OfertaCurricular.Pk_OfertaCurricularColumn, BriteRix.DAL.OfertaTurno.Fk_OfertaCurricularColumn).
                InnerJoin(BriteRix.DAL.Turma.Pk_TurmaColumn, BriteRix.DAL.OfertaCurricular.Fk_TurmaColumn).
                Where(BriteRix.DAL.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).
                And(BriteRix.DAL.Turma.Columns.Fk_EscolaAgrupamento).In(pksEscola)
            If apenasAtivosNaTurma Then SqlProfissional.And(DALENSINOBASICO.OfertaProfessor.Columns.Activo).IsNotEqualTo(0)

            If lfkProfessores.Count > 0 Then SqlProfissional.And(DALENSINOBASICO.OfertaProfessor.Columns.Fk_Professor).NotIn(lfkProfessores.ToList)

            lfkProfessores.AddRange(DataTables.Distinct(SqlProfissional.ExecuteDataSet.Tables(0), "Fk_Professor"))
        End If

        ' Ids are deduplicated, resolved to teacher records and added in order of name; only ids
        ' that DaIdentProfs resolves appear in the result.
        For Each kvP As KeyValuePair(Of Int32, DALIDENT.Professor) In UtilService.DaIdentProfs(lfkProfessores.Distinct().ToList()).OrderBy(Function(x) x.Value.Nome)
            dicProfessores(kvP.Key) = kvP.Value.Nome
        Next

        Return dicProfessores
    End Function


End Class
End Namespace
