' Builds lists of DTOAlunoTurmaMatricula entries from three sources. The first method reads the
' efa_turma/efa_matricula tables through a formatted SQL string on BdItem.InovarEFA. The second
' reads the DAL Turma/Matricula tables through a SubSonic query on the Profissional provider. The
' third starts from FichaTransporte records, merges the DALENSINOBASICO and DAL enrolments of
' those students, and falls back to TransportesService.GetFichaTransporte for students with
' neither. Each method collects student ids from its result table and resolves them in one call to
' EnsinoBasico.UtilService.DaIdentAlunos. It then reads each column through
' UtilService.TryGetValue with a default. The methods share no state; each builds its own list and
' helper.
Imports SubSonic
Imports InovarDal
Imports InovarDal.DALIDENT
Imports MilaLia.Auxilio
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports System.Data.SqlClient
Imports MilaLia.Core.Shared
Imports SisoDb.Dynamic
Imports TalroZo.DALDTOs
Imports TalroZo.DALDTOsSASE
Imports TalroZo.EnsinoBasico
Imports MilaLia.Avaliacoes
Imports InovarDal.DALSASE
Imports ManuaisEscolares
Imports InovarDal.DALBIBLIO
Imports TalroZo.SASE
Imports System.Web
Imports InovarDal.SubSonicHelper
Imports TalroZo.Profissional
Imports BriteRix
Imports MilaLia.Auxilio.enums
Imports DALIDENT = InovarDal.DALIDENT
Namespace GLOBAL_
Partial Public Class AlunoService

    Public Function DaListaAlunosInovarEFA(IDEscola As Integer, AnoLectivo As Integer) As List(Of DTOAlunoTurmaMatricula)

        '
        ' Função que retorna a lista de todos os alunos inscritos en trmas EFA do agrupamento da página web
        '
        Dim _Lista As New List(Of DTOAlunoTurmaMatricula)
        ' UtilService supplies TryGetValue, which returns the given default (0 or "") when a row
        ' value cannot be read as the requested type.
        Dim _USU As New UtilService

        ' obter as escolas do agrupamento



        ' não tem inscritos na INOVAREFA
        ' Os Alunos da MILALIA SÃO AS TURMAS IMPORTADAS INOVAR

        Dim LEscolasAgr = (New DALIDENT.EscolasAgrupamentoCollection).Where(DALIDENT.EscolasAgrupamento.Columns.Fk_Escola, IDEscola).Load().GetList()

        ' The school ids are joined into the SQL "in (...)" list. With no schools the list would
        ' be empty and the statement invalid, so an empty result is returned before any query
        ' runs.
        If Not LEscolasAgr.Any() Then
            Return _Lista
        End If

        ' These ids are EscolasAgrupamento primary keys, not IDEscola itself. They are matched
        ' against efa_turma.IdEscola and later used to look up each row's school name.
        Dim IDsEsc As List(Of Integer) = LEscolasAgr.Select(Function(x) x.Pk_EscolaAgrupamento).ToList()

        ' The date uses SQL Server style 105 (dd-mm-yyyy), so AnoLectivo 2023 gives 01-09-2023:
        ' only classes starting on or after 1 September of that year and before 1 September of
        ' the next are read.
        Dim StrSQLAlunosEFA As String = String.Format("" _
    & "select m.id PK_Matricula, m.idaluno IDAluno, t.id IDTurma, t.Designacao NomeTurma, t.IdEscola IDEscola" & vbCrLf _
    & "from efa_turma t" & vbCrLf _
    & "join efa_matricula m on t.Id = m.IdTurma" & vbCrLf _
    & "where t.IdEscola in ({1}) and t.Inicio >= CONVERT(DATETIME,'01-09-{0}',105) and t.Inicio < CONVERT(DATETIME,'01-09-{2}',105)" & vbCrLf _
    & "order by m.DataMatricula desc", AnoLectivo, String.Join(",", IDsEsc), AnoLectivo + 1)

        ' All values are already formatted into the SQL text, so no parameters are passed. IDsEsc
        ' holds only integers, so the "in" list contains only numbers.
        Dim Results = SQL.Q(BdItem.InovarEFA, StrSQLAlunosEFA, SQL.EmptyParam)
        ' Student identities are loaded in a single call for all distinct IDAluno values rather
        ' than once per row.
        Dim IdentAlunos As Dictionary(Of Integer, IdentAluno) = EnsinoBasico.UtilService.DaIdentAlunos(Results.Distinct(Of Integer)("IDAluno"))

        ' The query is ordered by DataMatricula descending, so keeping only the first row per
        ' student keeps that student's most recent enrolment. For example, if student 7 has rows
        ' dated 2023-10-01 and 2023-09-15, only the October row becomes an entry.
        Dim ListAlunosSemRepetidos As New List(Of Integer)
        For Each rw As System.Data.DataRow In Results.Rows
            If ListAlunosSemRepetidos.Contains(CInt(rw("IDAluno"))) Then
                'aluno Já está adicionado
                Continue For
            End If
            ListAlunosSemRepetidos.Add(CInt(rw("IDAluno")))

            Dim ALU As InovarDal.DALIDENT.IdentAluno
            ' The dictionary indexer throws if DaIdentAlunos returned no entry for this IDAluno.
            ' Every student id in the results must therefore have an identity record.
            ALU = IdentAlunos(CInt(rw("IDAluno")))

            Dim PKMatric As Integer = _USU.TryGetValue(Of Integer)(rw("PK_Matricula"), 0)
            Dim NomeTurma As String = _USU.TryGetValue(Of String)(rw("NomeTurma"), "")
            Dim IDTurma As Integer = _USU.TryGetValue(Of Integer)(rw("IDTurma"), 0)
            ' EFA rows carry no school-year id, so -1 is passed as IDAno.
            Dim IDAno As Integer = -1
            Dim IDEscolaAluno As Integer = _USU.TryGetValue(Of Integer)(rw("IDEscola"), 0)
            Dim NomeEscola As String = ""
            ' "EFA" goes in the constructor position that the other two methods fill with the
            ' abbreviated year name.
            Dim Origem As String = "EFA"
            ' The school name comes from the EscolasAgrupamento rows already loaded. If no row
            ' matches IDEscolaAluno, the name stays empty.
            Dim Escolagrup = LEscolasAgr.FirstOrDefault(Function(x) x.Pk_EscolaAgrupamento = IDEscolaAluno)
            If Not (Escolagrup Is Nothing) Then
                NomeEscola = Escolagrup.NomeEscola
            End If

            ' The three trailing flags differ by source. This method passes False, True, False;
            ' the professional method passes False, False, True; the transport method passes True,
            ' False, False.
            _Lista.Add(New DALDTOs.DTOAlunoTurmaMatricula(ALU.Pk_IdentAluno, ALU.NumeroProcesso, ALU.Nome, PKMatric, _
                                                          IDTurma, IDAno, Origem, NomeTurma, IDEscolaAluno, NomeEscola,
                                                          False, True, False))
        Next

        Return _Lista


    End Function
    ''' <summary>
    ''' Unlike the EFA method, school id and name are not read from the rows. The caller's IDEscola
    ''' and NomeEscola are stamped on every entry.
    ''' </summary>
    Public Function DaListaAlunosInovarProfissioanl(IDEscola As Integer, NomeEscola As String, AnoLectivo As Integer) As List(Of DTOAlunoTurmaMatricula)

        '
        ' Função que retorna a lista de todos os alunos inscritos em turmas do Profissional no ano lectivo
        '
        Dim _Lista As New List(Of DTOAlunoTurmaMatricula)
        Dim _USU As New UtilService

        ' All NomeAnoEscolar rows are loaded once, so each row's year name is found in memory
        ' instead of by a query per row.
        Dim LNomeAnoEscolar = (New DALIDENT.NomeAnoEscolarCollection).Load().GetList()


        ' The chain Turma → OfertaCurricular → OfertaTurno → LinhaMatricula → Matricula reaches
        ' enrolments through turno offers. One Matricula with several LinhaMatricula rows
        ' therefore appears several times before grouping. Only the SELECT/FROM/JOIN part is built
        ' here; WHERE and GROUP BY are appended as text.
        Dim SQLSelect As String = DAL.DB.Select(DAL.Turma.Columns.Pk_Turma & " AS IDTurma",
                                              DAL.Tables.Turma & "." & DAL.Turma.Columns.Designacao & " AS NomeTurma",
                                              DAL.Matricula.Columns.Pk_Matricula & " AS Pk_Matricula",
                                              DAL.Matricula.Columns.Fk_Aluno & " AS IDAluno",
                                              DAL.Turma.Columns.Fk_Ano & " AS IDAno") _
            .From(DAL.Turma.Schema) _
            .InnerJoin(DAL.OfertaCurricular.Fk_TurmaColumn, DAL.Turma.Pk_TurmaColumn) _
            .InnerJoin(DAL.OfertaTurno.Fk_OfertaCurricularColumn, DAL.OfertaCurricular.Pk_OfertaCurricularColumn) _
            .InnerJoin(DAL.LinhaMatricula.Fk_OfertaTurnoColumn, DAL.OfertaTurno.Pk_OfertaTurnoColumn) _
            .InnerJoin(DAL.Matricula.Pk_MatriculaColumn, DAL.LinhaMatricula.Fk_MatriculaColumn) _
            .BuildSqlStatement

        ' Each appended fragment ends with a space so the next clause concatenates cleanly.
        ' AnoLectivo is passed as a parameter, and only enrolments with MatriculaActiva other than
        ' 0 are kept.
        SQLSelect &= "WHERE (" & DAL.Turma.Columns.AnoLectivo & " = @AnoLectivo)" &
                        " AND (" & DAL.Matricula.Columns.MatriculaActiva & " <> 0) "

        ' Grouping by all five selected columns acts as DISTINCT, collapsing the duplicate rows
        ' the LinhaMatricula join produces for one enrolment.
        SQLSelect &= "GROUP BY " & DAL.Turma.Columns.Pk_Turma & ", " & DAL.Tables.Turma & "." & DAL.Turma.Columns.Designacao & ", " & DAL.Matricula.Columns.Pk_Matricula & ", " & DAL.Matricula.Columns.Fk_Aluno & ", " & DAL.Turma.Columns.Fk_Ano & " "

        Dim dt = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Profissional, SQLSelect,
                          SQL.Parameter(Of Integer)("AnoLectivo", AnoLectivo))

        Dim IdentAlunos As Dictionary(Of Integer, IdentAluno) = EnsinoBasico.UtilService.DaIdentAlunos(dt.Distinct(Of Integer)("IDAluno"))


        Dim ListAlunosSemRepetidos As New List(Of Integer)
        For Each rw As System.Data.DataRow In dt.Rows

            ' There is no ORDER BY here, so when a student has several enrolments, which one is
            ' kept depends on the row order the database returns.
            If ListAlunosSemRepetidos.Contains(CInt(rw("IDAluno"))) Then
                'aluno Já está adicionado
                Continue For
            End If

            ListAlunosSemRepetidos.Add(CInt(rw("IDAluno")))

            Dim ALU As InovarDal.DALIDENT.IdentAluno
            ALU = IdentAlunos(CInt(rw("IDAluno")))

            Dim PKMatric As Integer = _USU.TryGetValue(Of Integer)(rw("PK_Matricula"), 0)
            Dim NomeTurma As String = _USU.TryGetValue(Of String)(rw("NomeTurma"), "")
            Dim IDTurma As Integer = _USU.TryGetValue(Of Integer)(rw("IDTurma"), 0)
            Dim IDAno As Integer = _USU.TryGetValue(Of Integer)(rw("IDAno"), 0)
            Dim NomeAno As String = ""

            Dim ANO As NomeAnoEscolar = Nothing
            ' IDAno defaults to 0 when unreadable. If no NomeAnoEscolar matches the id, NomeAno
            ' stays empty.
            ANO = LNomeAnoEscolar.Find(Function(x) x.Pk_NomeAnoEscolar = IDAno)
            If ANO IsNot Nothing Then
                ' Replace is case-sensitive by default and removes every " ano" occurrence. For
                ' example, "10º ano" becomes "10º".
                NomeAno = Replace(ANO.NomeAbreviadoParaTurma, " ano", "")
            End If

            _Lista.Add(New DALDTOs.DTOAlunoTurmaMatricula(ALU.Pk_IdentAluno,
                                                          ALU.NumeroProcesso,
                                                          ALU.Nome,
                                                          PKMatric, IDTurma,
                                                          IDAno, NomeAno, NomeTurma, IDEscola, NomeEscola,
                                                          False,
                                                          False,
                                                          True))
        Next

        Return _Lista

    End Function

    ''' <summary>
    ''' Lfichastransporte is the caller's list and is modified, because -1 is appended to it.
    ''' MostrarTodos decides whether the listed forms are included or excluded. UsaAlunos and
    ''' UsaProfissional select which enrolment sources are merged.
    ''' </summary>
    Public Function DalistaalunosComFichaTransporte(IDEscola As Integer, AnoLectivo As Integer, Lfichastransporte As List(Of Integer),
                                                    UsaAlunos As Boolean, UsaProfissional As Boolean, MostrarTodos As Boolean) As List(Of DTOAlunoTurmaMatricula)

        Dim _Lista As New List(Of DTOAlunoTurmaMatricula)
        Dim _USU As New UtilService


        ''##########################################################################'
        ''OBTER DICIONÁRIO COM TODAS AS ESCOLAS QUE PODEMOS USAR PARA FILTRAR (TODAS DO AGRUPAMENTO)'
        ''##########################################################################'
        ' 1 aluno pode ser de outro agrupamento
        'pode estar inscrito numa prof, numa EFA onde ... 



        '' obter as escolas do agrupamento
        Dim DSEscolas = DALIDENT.DB.Select( _
                         ).From(DALIDENT.EscolasAgrupamento.Schema _
                         ).Where(DALIDENT.EscolasAgrupamento.Columns.Fk_Escola).IsEqualTo(IDEscola _
                         ).ExecuteDataSet


        ' The school dictionary serves two purposes: its keys filter both enrolment queries, and
        ' its values give each row's school name. A repeated PK_EscolaAgrupamento keeps the first
        ' name read.
        Dim dicEscolas As New Dictionary(Of Integer, String)

        Dim NomeEscola As String
        For Each rwEscolas As System.Data.DataRow In DSEscolas.Tables(0).Rows
            NomeEscola = _USU.TryGetValue(Of String)(rwEscolas("NomeEscola"), "")

            If Not dicEscolas.ContainsKey(CInt(rwEscolas("PK_EscolaAgrupamento"))) Then
                dicEscolas.Add(CInt(rwEscolas("PK_EscolaAgrupamento")), NomeEscola)
            End If
        Next


        ''#############################################'
        '' Obter todos os nomes dos anos escolares'
        ''#############################################'

        Dim LNomeAnoEscolar = (New DALIDENT.NomeAnoEscolarCollection).Load().GetList()


        ''#############################################'
        ''FICHAS DE TRANSPORTE DOS ALUNOS DESTE ANO LECTIVO, DO AGRUPAMENTO, FILTRADO PELAS FICHAS DE TRANSPORTE RECEBIDAS'
        ''#############################################'

        Lfichastransporte.Add(-1)
        Dim LIDAlunos As New List(Of Integer)

        ''FILTRO DAS FICHAS DE TRANSPORTE
        ' se MostrarTodos = TRUE, obter os ALUNOS COM AS FICHAS DE TRANSPORTE RECEBIDAS
        ' se MostrarTodos = FALSE, obter os ALUNOS COM FICHAS DE TRANSPORTE QUE NÃO ESTÃO NAS RECEBIDAS
        If MostrarTodos = True Then
            ' The ids of transport forms for AnoLectivo are read, filtered by In or NotIn on the
            ' received list. Distinct yields each student once even when a student has several
            ' forms. The appended -1 keeps the In/NotIn list non-empty when the caller passes
            ' none.
            LIDAlunos = DALSASE.DB.Select(DALSASE.FichaTransporte.Columns.Fk_Aluno _
                         ).From(DALSASE.FichaTransporte.Schema _
                         ).Where(DALSASE.FichaTransporte.Columns.Pk_FichaTransporte).In(Lfichastransporte _
                         ).And(DALSASE.FichaTransporte.Columns.AnoLectivo).IsEqualTo(AnoLectivo _
                         ).ExecuteDataSet.Tables(0).Distinct(Of Integer)(DALSASE.FichaTransporte.Columns.Fk_Aluno)
        Else
            LIDAlunos = DALSASE.DB.Select(DALSASE.FichaTransporte.Columns.Fk_Aluno _
                         ).From(DALSASE.FichaTransporte.Schema _
                         ).Where(DALSASE.FichaTransporte.Columns.Pk_FichaTransporte).NotIn(Lfichastransporte _
                         ).And(DALSASE.FichaTransporte.Columns.AnoLectivo).IsEqualTo(AnoLectivo _
                                ).ExecuteDataSet.Tables(0).Distinct(Of Integer)(DALSASE.FichaTransporte.Columns.Fk_Aluno)
        End If

        ' The student list feeds the In filters of both enrolment queries, so -1 is added to keep
        ' that list non-empty when no form matched.
        If LIDAlunos.Count = 0 Then
            LIDAlunos.Add(-1)
        End If

        ''#############################################'
        ''# OBTER ALUNOS MATRICULADOS NA ESCOLA NO ANO LECTIVO EM PERIODO REGULAR'
        ''#############################################'

        Dim DT As New DataTable


        If UsaAlunos = True Then

            ' Every selected column uses AggregateFunction.GroupBy, so the query groups by all of
            ' them and returns distinct enrolment rows for the schools, year and students found
            ' above.
            Dim DTAlunosRegulares As DataTable = DALENSINOBASICO.DB.Select _
                                                  (
                                                   New Aggregate(DALENSINOBASICO.Matricula.Pk_MatriculaColumn, "PK_Matricula", AggregateFunction.GroupBy),
                                                   New Aggregate(DALENSINOBASICO.Matricula.Fk_AlunoColumn, "IDAluno", AggregateFunction.GroupBy),
                                                   New Aggregate(DALENSINOBASICO.Turma.Pk_TurmaColumn, "IDTurma", AggregateFunction.GroupBy),
                                                   New Aggregate(DALENSINOBASICO.Turma.DesignacaoColumn, "NomeTurma", AggregateFunction.GroupBy),
                                                   New Aggregate(DALENSINOBASICO.Turma.Fk_AnoColumn, "IDAnoTurma", AggregateFunction.GroupBy),
                                                   New Aggregate(DALENSINOBASICO.Turma.Fk_EscolaColumn, "IDEscola", AggregateFunction.GroupBy),
                                                   New Aggregate(DALENSINOBASICO.Matricula.Fk_NivelColumn, "IDNivel", AggregateFunction.GroupBy),
                                                   New Aggregate(DALENSINOBASICO.Matricula.Fk_AnoNaTurmaColumn, "IDAnoNaTurma", AggregateFunction.GroupBy)
                                                     ).From(DALENSINOBASICO.Matricula.Schema _
                                                            ).InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.Matricula.Fk_TurmaColumn _
                                                            ).Where(DALENSINOBASICO.Turma.Columns.Fk_Escola).In(dicEscolas.Keys.ToList() _
                                                             ).And(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo _
                                                             ).And(DALENSINOBASICO.Matricula.Columns.Fk_Aluno).In(LIDAlunos _
                                                             ).ExecuteDataSet.Tables(0)
            ' Merging into the empty DataTable gives it this table's columns and column order. The
            ' professional merge and the positional Rows.Add below rely on that order.
            DT.Merge(DTAlunosRegulares)
        End If

        ''#############################################'
        ''# OBTER ALUNOS MATRICULADOS NA ESCOLA NO ANO LECTIVO PARA PROFISSIONAL'
        ''#############################################'

        If UsaProfissional = True Then

            ' Columns are aliased to the same names as the regular query so Merge lines them up.
            ' IDNivel and IDAnoNaTurma both take Turma.Fk_Ano, and IDEscola comes from
            ' Fk_EscolaAgrupamento, matching the dicEscolas keys.
            Dim DTAlunosProfissional As DataTable = DAL.DB.Select _
                                                            (
                                                             New Aggregate(DAL.Matricula.Pk_MatriculaColumn, "PK_Matricula", AggregateFunction.GroupBy),
                                                             New Aggregate(DAL.Matricula.Fk_AlunoColumn, "IDAluno", AggregateFunction.GroupBy),
                                                             New Aggregate(DAL.Turma.Pk_TurmaColumn, "IDTurma", AggregateFunction.GroupBy),
                                                             New Aggregate(DAL.Turma.DesignacaoColumn, "NomeTurma", AggregateFunction.GroupBy),
                                                             New Aggregate(DAL.Turma.Fk_AnoColumn, "IDAnoTurma", AggregateFunction.GroupBy),
                                                             New Aggregate(DAL.Turma.Fk_EscolaAgrupamentoColumn, "IDEscola", AggregateFunction.GroupBy),
                                                             New Aggregate(DAL.Turma.Fk_AnoColumn, "IDNivel", AggregateFunction.GroupBy),
                                                             New Aggregate(DAL.Turma.Fk_AnoColumn, "IDAnoNaTurma", AggregateFunction.GroupBy)
                                                     ).From(DAL.Matricula.Schema _
                                                            ).InnerJoin(DAL.LinhaMatricula.Fk_MatriculaColumn, DAL.Matricula.Pk_MatriculaColumn _
                                                            ).InnerJoin(DAL.OfertaTurno.Pk_OfertaTurnoColumn, DAL.LinhaMatricula.Fk_OfertaTurnoColumn _
                                                            ).InnerJoin(DAL.OfertaCurricular.Pk_OfertaCurricularColumn, DAL.OfertaTurno.Fk_OfertaCurricularColumn _
                                                            ).InnerJoin(DAL.Turma.Pk_TurmaColumn, DAL.OfertaCurricular.Fk_TurmaColumn _
                                                            ).Where(DAL.Turma.Columns.Fk_EscolaAgrupamento).In(dicEscolas.Keys.ToList() _
                                                             ).And(DAL.Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo _
                                                             ).And(DAL.Matricula.Columns.Fk_Aluno).In(LIDAlunos _
                                                             ).ExecuteDataSet.Tables(0)

            ' When UsaAlunos is False, this merge is the one that gives DT its schema.
            DT.Merge(DTAlunosProfissional)
        End If


        ''#############################################'
        '' ALUNOS SEM MATRICULA EM NENHUM REGIME MAS TEM TURMA E FICHA DE TRANSPORTE'
        ''#############################################'

        Dim sase As New TransportesService

        ' Each student from the transport forms who has no enrolment row in DT gets a row built
        ' from their transport form, if GetFichaTransporte returns one.
        For Each al As Integer In LIDAlunos
            'ver se já está incluido
            Dim LQ = DT.Select("IDAluno = " & al)
            If LQ.Length = 0 Then
                ' obter dados fichas de transporte
                Dim _Item As DTOFichaTransporteAlunoSimplificado = sase.GetFichaTransporte(IDEscola, AnoLectivo, al)
                If _Item IsNot Nothing Then
                    ' Values are added by position, following the column order of the first merged
                    ' table: PK_Matricula, IDAluno, IDTurma, NomeTurma, IDAnoTurma, IDEscola,
                    ' IDNivel, IDAnoNaTurma. IDEscola is set to 0, and FK_Ano fills all three year
                    ' columns.
                    DT.Rows.Add(_Item.FK_Matricula, al, _Item.FK_Turma, _Item.Nome_Turma, _Item.FK_Ano, 0, _Item.FK_Ano, _Item.FK_Ano)
                End If

            End If
        Next


        ''#############################################'
        ''# CRIAR OS DTOAlunoTurmaMatricula'
        ''#############################################'
        Dim IdentAlunos As Dictionary(Of Integer, IdentAluno) = EnsinoBasico.UtilService.DaIdentAlunos(DT.Distinct(Of Integer)("IDAluno"))

        ' Unlike the other two methods, students are not deduplicated here. A student with both a
        ' regular and a professional enrolment row yields one entry per row.
        For Each rw As System.Data.DataRow In DT.Rows


            Dim ALU As InovarDal.DALIDENT.IdentAluno
            ALU = IdentAlunos(CInt(rw("IDAluno")))

            Dim PKMatric As Integer = _USU.TryGetValue(Of Integer)(rw("PK_Matricula"), 0)
            Dim NomeTurma As String = _USU.TryGetValue(Of String)(rw("NomeTurma"), "")
            Dim IDTurma As Integer = _USU.TryGetValue(Of Integer)(rw("IDTurma"), 0)
            ' The year id comes from IDAnoTurma, the turma's year, not from IDNivel or
            ' IDAnoNaTurma.
            Dim IDAno As Integer = _USU.TryGetValue(Of Integer)(rw("IDAnoTurma"), 0)
            Dim IDEscolaAluno As Integer = _USU.TryGetValue(Of Integer)(rw("IDEscola"), 0)
            Dim NomeEscolaAluno As String = ""
            Dim NomeAno As String = ""

            ' The school name is filled only when the row's school id is a key in dicEscolas;
            ' otherwise it stays empty.
            If dicEscolas.ContainsKey(IDEscolaAluno) Then
                NomeEscolaAluno = dicEscolas(IDEscolaAluno)
            End If

            Dim ANO As NomeAnoEscolar = Nothing
            ANO = LNomeAnoEscolar.Find(Function(x) x.Pk_NomeAnoEscolar = IDAno)
            If ANO IsNot Nothing Then
                ' The year name is shortened the same way as in the professional method, for
                ' example "7º ano" becomes "7º".
                NomeAno = Replace(ANO.NomeAbreviadoParaTurma, " ano", "")
            End If

            _Lista.Add(New DALDTOs.DTOAlunoTurmaMatricula(ALU.Pk_IdentAluno, ALU.NumeroProcesso, ALU.Nome, PKMatric, _
                                                          IDTurma, IDAno, NomeAno, NomeTurma, IDEscolaAluno, NomeEscolaAluno,
                                                          True, False, False))

        Next

        Return _Lista


    End Function

End Class
End Namespace
