' Builds editable per-student, per-subject assessment views for a class and writes them back.
' Enrolment and subject rows come from one joined database query, absences from a per-term absence
' service, and stored marks from the V3 assessments API as three records per subject, with Momento
' "1", "2" and "3". GetAlunosDaTurma assembles a whole class. The two public GetAluno overloads
' only run a query and hand its table to the Friend GetAluno, which does the assembly.
' SaveAvaliacaoAluno reverses the mapping and writes three records per subject. It copies each
' returned id back into the same DisciplinaAvaliar.
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports MilaLia
Imports MilaLia.Core.Extensions
Imports ServiceStack.Text
Imports ServiceStack
Imports Avaliacao2021

Namespace Angola
''' <summary>
''' Overrides the base class's load and save members. The per-subject block that reads absences and
''' parses the three moments appears in both GetAlunosDaTurma and the Friend GetAluno. A change to
''' the field mapping must be made in both places, and mirrored in SaveAvaliacaoAluno, or loading
''' and saving will disagree.
''' </summary>
Public Class AvaliacaoPorAluno2021
    Inherits AvaliacaoPorAlunoBase

    ''' <summary>
    ''' Returns one AlunoAvaliar per distinct student in the class, each with one DisciplinaAvaliar
    ''' per joined subject row. Unlike GetAluno(idAluno, ano), it does not exclude any enrolment
    ''' situation. idProf is only copied into ProfessorId. It is not used to filter subjects or
    ''' assessments.
    ''' </summary>
    Public Overrides Function GetAlunosDaTurma(idTurma As Integer, idProf As Integer) As List(Of AlunoAvaliar)
        Dim t As New Turma(idTurma)
        ' The join chain turma → matrícula → linha de matrícula → oferta de turno → oferta
        ' curricular → matriz curricular → disciplina yields one row per enrolment and subject.
        ' The "DISTINCT " prefix on the first column makes the whole SELECT distinct over all
        ' listed columns. A student with two enrolments in the class therefore yields rows for
        ' both.
        Dim dt As DataTable = DB.Select("DISTINCT " & Matricula.Columns.Pk_Matricula, Matricula.Columns.Fk_Aluno, Matricula.Columns.NumeroOrdemTurma _
                                        , Matricula.Columns.Fk_SituacaoDaMatricula, Matricula.Columns.DataSituacaoDaMatricula _
                                        , Disciplina.Columns.Pk_Disciplina, Disciplina.Columns.NomeExtenso, MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar _
                                        , MatrizCurricular.Columns.Categoria, Matricula.Columns.Cei, Matricula.Columns.AlunoComNEE) _
            .From(Turma.Schema) _
            .InnerJoin(Matricula.Fk_TurmaColumn, Turma.Pk_TurmaColumn) _
            .InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn) _
            .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
            .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
            .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
            .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
            .Where(Turma.Columns.Pk_Turma).IsEqualTo(idTurma) _
            .ExecuteDataSet().Tables(0)


        ' These distinct student ids drive both the identity lookup below and the outer loop.
        Dim alunos = Data.DataTables.Distinct(dt, Matricula.Columns.Fk_Aluno)
        ' Maps each situation id found in the rows to its record. It is indexed later by the
        ' enrolment's situation id to get the short label shown as SituacaoTexto.
        Dim situacoes = EnsinoBasico.UtilService.HashSituacao(Data.DataTables.Distinct(dt, Matricula.Columns.Fk_SituacaoDaMatricula))
        ' Names and process numbers live in a separate identity database. A single IN query
        ' fetches them for all students at once, instead of one query per student.
        Dim dtAlunos As DataTable = DALIDENT.DB.Select(DALIDENT.IdentAluno.Columns.Pk_IdentAluno, DALIDENT.IdentAluno.Columns.Nome, DALIDENT.IdentAluno.Columns.NumeroProcesso) _
        .From(DALIDENT.IdentAluno.Schema) _
        .Where(DALIDENT.IdentAluno.Columns.Pk_IdentAluno).In(alunos) _
        .ExecuteDataSet().Tables(0)
        ' Assessments are fetched once per distinct subject for the whole class and then matched
        ' in memory. For a class with 12 subjects that is 12 API calls, however many students
        ' there are.
        Dim disciplinas = Data.DataTables.Distinct(dt, Disciplina.Columns.Pk_Disciplina)
        Dim APIAvaliacao As New MilaLia.Avaliacoes.V3.API("", Core.[Shared].AppItem.InovarSecundario)
        Dim avaliacoes As New List(Of MilaLia.Avaliacoes.V3.Avaliacao)
        For Each d In disciplinas
            avaliacoes.AddRange(APIAvaliacao.ListarAvaliacoesDaTurmaEDisciplina(idTurma, d))
        Next


        ' The school-year record is looked up by the class's year. Its P1/P2/P3 start and end
        ' dates bound the three absence queries.
        Dim ano As New DALIDENT.AnoLectivo(DALIDENT.AnoLectivo.Columns.Ano, t.AnoLectivo)
        Dim lista As New List(Of AlunoAvaliar)

        For Each a In alunos
            ' dRows holds this student's identity row. dR holds all of the student's joined rows,
            ' one per subject and enrolment.
            Dim dRows() As DataRow = dtAlunos.Select(DALIDENT.IdentAluno.Columns.Pk_IdentAluno & " = " & a)
            Dim dR() As DataRow = dt.Select(Matricula.Columns.Fk_Aluno & " = " & a)

            If dR.Count = 0 Then Continue For
            ' Student-level fields, including the enrolment id used for the absence queries, are
            ' taken from the first row only. The inner loop still walks every row.
            Dim idM As Integer = Data.DataRows.Try(dR.First, Matricula.Columns.Pk_Matricula, 0)
            Dim idAluno As Integer = Data.DataRows.Try(dR.First, Matricula.Columns.Fk_Aluno, 0)
            Dim NumOrdemTurma As Integer = Data.DataRows.Try(dR.First, Matricula.Columns.NumeroOrdemTurma, 0)
            Dim situacaoid As Integer = Data.DataRows.Try(dR.First, Matricula.Columns.Fk_SituacaoDaMatricula, 0)
            ' A null situation date becomes 1900-01-01 rather than Nothing.
            Dim DataSituacao As DateTime = Data.DataRows.Try(dR.First, Matricula.Columns.DataSituacaoDaMatricula, New Date(1900, 1, 1))
            Dim numprocesso As Integer = Data.DataRows.Try(dRows.First, DALIDENT.IdentAluno.Columns.NumeroProcesso, 0)
            Dim nome As String = Data.DataRows.Try(Of String)(dRows.First, DALIDENT.IdentAluno.Columns.Nome, "")
            ' True when either the CEI flag or the NEE flag is set. A null or missing value counts
            ' as False.
            Dim CEIOuNEE As Boolean = Data.DataRows.Try(Of Boolean)(dR.First, Matricula.Columns.Cei, False) OrElse Data.DataRows.Try(Of Boolean)(dR.First, Matricula.Columns.AlunoComNEE, False)
            ' NivelId comes from the class's Fk_Ano. SaveAvaliacaoAluno later writes it as the
            ' record's Ano.
            Dim aluno = New AlunoAvaliar With {.AlunoId = idAluno, .CEIOuNEE = CEIOuNEE, .DataSituacao = DataSituacao, .Nome = nome, .NumOrdem = NumOrdemTurma, .Processo = numprocesso _
                                     , .SituacaoId = situacaoid, .SituacaoTexto = situacoes(situacaoid).Abreviatura, .TurmaId = t.Pk_Turma, .AnoLetivo = t.AnoLectivo _
                                     , .NivelId = t.Fk_Ano, .ProfessorId = idProf, .MatriculaId = idM}


            ' Each row becomes one DisciplinaAvaliar for this student.
            For Each l In dR
                Dim disciplinaid As Integer = Data.DataRows.Try(l, Disciplina.Columns.Pk_Disciplina, 0)
                Dim DisciplinaNome As String = Data.DataRows.Try(l, Disciplina.Columns.NomeExtenso)
                Dim GrupoOpcaoDisciplinar As Integer = Data.DataRows.Try(l, MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, 0)
                Dim componente As String = Data.DataRows.Try(l, MatrizCurricular.Columns.Categoria)
                ' Only the subject id and option group are filled. The remaining constructor
                ' arguments are zeros, empty strings or False, and the absence service receives
                ' just this one subject.
                Dim disciplinasTurma = New TalroZo.DALDTOs.DTODisciplinasTurma(disciplinaid, 0, 0, 0, GrupoOpcaoDisciplinar, "", "", 0, "", 0, 0, 0.0, False, "", 0, False, 0, 0.0)
                ' Three absence queries per student and subject, one per term. Each passes the
                ' term number 1, 2 or 3 with that term's date window from the school-year record,
                ' for this single enrolment.
                Dim dFaltasP1 As DataTable = (New EnsinoSecundario.FaltasService).DaListaNumeroFaltasPorPeriodoSecundario(New List(Of Integer)(New Integer() {idM}), ano.P1DataInicio, ano.P1DataFim, New List(Of DALDTOs.DTODisciplinasTurma)(New DALDTOs.DTODisciplinasTurma() {disciplinasTurma}), 1, idTurma, False)
                Dim dFaltasP2 As DataTable = (New EnsinoSecundario.FaltasService).DaListaNumeroFaltasPorPeriodoSecundario(New List(Of Integer)(New Integer() {idM}), ano.P2DataInicio, ano.P2DataFim, New List(Of DALDTOs.DTODisciplinasTurma)(New DALDTOs.DTODisciplinasTurma() {disciplinasTurma}), 2, idTurma, False)
                Dim dFaltasP3 As DataTable = (New EnsinoSecundario.FaltasService).DaListaNumeroFaltasPorPeriodoSecundario(New List(Of Integer)(New Integer() {idM}), ano.P3DataInicio, ano.P3DataFim, New List(Of DALDTOs.DTODisciplinasTurma)(New DALDTOs.DTODisciplinasTurma() {disciplinasTurma}), 3, idTurma, False)
                ' Find returns the first record matching subject, student and moment, or Nothing.
                ' Momento is compared as the text "1", "2" or "3", not as a number.
                Dim av1Avaliacao As MilaLia.Avaliacoes.V3.Avaliacao = avaliacoes.Find(Function(x) x.Disciplina = disciplinaid And x.Aluno = idAluno _
                                                        And x.Momento = "1")
                Dim av2Avaliacao As MilaLia.Avaliacoes.V3.Avaliacao = avaliacoes.Find(Function(x) x.Disciplina = disciplinaid And x.Aluno = idAluno _
                                                        And x.Momento = "2")
                Dim av3Avaliacao As MilaLia.Avaliacoes.V3.Avaliacao = avaliacoes.Find(Function(x) x.Disciplina = disciplinaid And x.Aluno = idAluno _
                                                        And x.Momento = "3")
                ' Marks, absences and ids stay at their defaults unless a matching absence row or
                ' assessment is found below.
                Dim itemD = New DisciplinaAvaliar With {.DisciplinaId = disciplinaid, .GrupoId = GrupoOpcaoDisciplinar, .Disciplina = DisciplinaNome, .Componente = componente}
                ' Absence type 4 feeds FJ, and types 1 and 3 feed FI. Rows of any other type are
                ' ignored.
                Dim faltasTotalP1_J() As DataRow = dFaltasP1.Select("Fk_Matricula = " & idM & " AND Fk_TipoFalta = 4")
                Dim faltasTotalP1_I() As DataRow = dFaltasP1.Select("Fk_Matricula = " & idM & " AND Fk_TipoFalta IN (1, 3)")
                If faltasTotalP1_J.Count > 0 Then
                    ' Only the first row's Faltas value is read. FI below adds up the rows of types
                    ' 1 and 3.
                    itemD.FJ1 = Data.DataRows.Try(faltasTotalP1_J.FirstOrDefault, "Faltas", 0)
                End If
                ' Sums the Faltas of every type-1 and type-3 row. Rows with 2 and 3 give FI1 = 5,
                ' and a row whose Faltas cannot be read adds 0.
                If faltasTotalP1_I.Count > 0 Then
                    itemD.FI1 = faltasTotalP1_I.Sum(Function(r) Data.DataRows.Try(r, "Faltas", 0))
                End If
                ' With no record for moment 1, MT1, AvaliacaoId1, MAC1, PP1 and PT1 keep their
                ' defaults, and saving then sends those defaults back.
                If av1Avaliacao IsNot Nothing Then
                    ' Actividade is reached through a cast to V2.Detalhe, and CType throws
                    ' InvalidCastException if the object is not one. Actividade holds JSON that
                    ' ServiceStack parses into the per-moment detail fields.
                    Dim avP1Actividade As Avaliacao2021.ActividadeParaAvaliacao = CType(av1Avaliacao, MilaLia.Avaliacoes.V2.Detalhe).Actividade.FromJson(Of Avaliacao2021.ActividadeParaAvaliacao)()
                    ' MT1 and the id are set even when the JSON parses to Nothing. Only the detail
                    ' fields depend on a successful parse.
                    itemD.MT1 = av1Avaliacao.NotaValor
                    itemD.AvaliacaoId1 = av1Avaliacao.Id
                    If avP1Actividade IsNot Nothing Then
                        ' Each detail value passes through the base class's
                        ' ChangeFromDoubleToString before reaching the view.
                        itemD.MAC1 = AvaliacaoBase(Of Avaliacao2021.PorAlunoEPeriodos, Avaliacao2021.ActividadeParaAvaliacao, Avaliacao2021.AvaliacaoDisciplina).ChangeFromDoubleToString(avP1Actividade.MAC)
                        itemD.PP1 = AvaliacaoBase(Of Avaliacao2021.PorAlunoEPeriodos, Avaliacao2021.ActividadeParaAvaliacao, Avaliacao2021.AvaliacaoDisciplina).ChangeFromDoubleToString(avP1Actividade.PP)
                        itemD.PT1 = AvaliacaoBase(Of Avaliacao2021.PorAlunoEPeriodos, Avaliacao2021.ActividadeParaAvaliacao, Avaliacao2021.AvaliacaoDisciplina).ChangeFromDoubleToString(avP1Actividade.PT)

                    End If
                End If

                ' Term 2 follows the same rules as term 1, using the term-2 absence table and the
                ' moment "2" record.
                Dim faltasTotalP2_J() As DataRow = dFaltasP2.Select("Fk_Matricula = " & idM & " AND Fk_TipoFalta = 4")
                Dim faltasTotalP2_I() As DataRow = dFaltasP2.Select("Fk_Matricula = " & idM & " AND Fk_TipoFalta IN (1, 3)")
                If faltasTotalP2_J.Count > 0 Then
                    itemD.FJ2 = Data.DataRows.Try(faltasTotalP2_J.FirstOrDefault, "Faltas", 0)
                End If
                If faltasTotalP2_I.Count > 0 Then
                    itemD.FI2 = faltasTotalP2_I.Sum(Function(r) Data.DataRows.Try(r, "Faltas", 0))
                End If
                If av2Avaliacao IsNot Nothing Then
                    Dim avP2Actividade As Avaliacao2021.ActividadeParaAvaliacao = CType(av2Avaliacao, MilaLia.Avaliacoes.V2.Detalhe).Actividade.FromJson(Of Avaliacao2021.ActividadeParaAvaliacao)()
                    itemD.MT2 = av2Avaliacao.NotaValor
                    itemD.AvaliacaoId2 = av2Avaliacao.Id
                    If avP2Actividade IsNot Nothing Then
                        itemD.PP2 = AvaliacaoBase(Of Avaliacao2021.PorAlunoEPeriodos, Avaliacao2021.ActividadeParaAvaliacao, Avaliacao2021.AvaliacaoDisciplina).ChangeFromDoubleToString(avP2Actividade.PP)
                        itemD.PT2 = AvaliacaoBase(Of Avaliacao2021.PorAlunoEPeriodos, Avaliacao2021.ActividadeParaAvaliacao, Avaliacao2021.AvaliacaoDisciplina).ChangeFromDoubleToString(avP2Actividade.PT)
                        itemD.MAC2 = AvaliacaoBase(Of Avaliacao2021.PorAlunoEPeriodos, Avaliacao2021.ActividadeParaAvaliacao, Avaliacao2021.AvaliacaoDisciplina).ChangeFromDoubleToString(avP2Actividade.MAC)
                    End If
                End If

                ' Term 3 follows the same absence rules. Its record additionally carries the
                ' year-end fields MFD, EXA, EXAR and MF.
                Dim faltasTotalP3_J() As DataRow = dFaltasP3.Select("Fk_Matricula = " & idM & " AND Fk_TipoFalta = 4")
                Dim faltasTotalP3_I() As DataRow = dFaltasP3.Select("Fk_Matricula = " & idM & " AND Fk_TipoFalta IN (1, 3)")
                If faltasTotalP3_J.Count > 0 Then
                    itemD.FJ3 = Data.DataRows.Try(faltasTotalP3_J.FirstOrDefault, "Faltas", 0)
                End If
                If faltasTotalP3_I.Count > 0 Then
                    itemD.FI3 = faltasTotalP3_I.Sum(Function(r) Data.DataRows.Try(r, "Faltas", 0))
                End If
                If av3Avaliacao IsNot Nothing Then
                    Dim avP3Actividade As Avaliacao2021.ActividadeParaAvaliacao = CType(av3Avaliacao, MilaLia.Avaliacoes.V2.Detalhe).Actividade.FromJson(Of Avaliacao2021.ActividadeParaAvaliacao)()
                    itemD.MT3 = av3Avaliacao.NotaValor
                    itemD.AvaliacaoId3 = av3Avaliacao.Id
                    If avP3Actividade IsNot Nothing Then
                        itemD.MAC3 = AvaliacaoBase(Of Avaliacao2021.PorAlunoEPeriodos, Avaliacao2021.ActividadeParaAvaliacao, Avaliacao2021.AvaliacaoDisciplina).ChangeFromDoubleToString(avP3Actividade.MAC)
                        itemD.PP3 = AvaliacaoBase(Of Avaliacao2021.PorAlunoEPeriodos, Avaliacao2021.ActividadeParaAvaliacao, Avaliacao2021.AvaliacaoDisciplina).ChangeFromDoubleToString(avP3Actividade.PP)
                        itemD.PT3 = AvaliacaoBase(Of Avaliacao2021.PorAlunoEPeriodos, Avaliacao2021.ActividadeParaAvaliacao, Avaliacao2021.AvaliacaoDisciplina).ChangeFromDoubleToString(avP3Actividade.PT)

                        ' A blank MFD is passed through unchanged, so CDbl never sees empty text.
                        ' A non-numeric value makes CDbl throw. Otherwise it keeps two decimals,
                        ' rounded away from zero, as in the single-student view: 12.125 becomes
                        ' 12.13.
                        Dim MFD2 As String = If(String.IsNullOrWhiteSpace(avP3Actividade.MFD), avP3Actividade.MFD, Math.Round(CDbl(avP3Actividade.MFD), 2, MidpointRounding.AwayFromZero).ToString())
                        ' The rounded MFD text still goes through ChangeFromDoubleToString like
                        ' the other fields. CDbl and ToString both use the current culture, so the
                        ' decimal separator depends on it.
                        itemD.MFD = AvaliacaoBase(Of Avaliacao2021.PorAlunoEPeriodos, Avaliacao2021.ActividadeParaAvaliacao, Avaliacao2021.AvaliacaoDisciplina).ChangeFromDoubleToString(MFD2)
                        ' EXA and EXAR are not rounded here.
                        itemD.EXA = AvaliacaoBase(Of Avaliacao2021.PorAlunoEPeriodos, Avaliacao2021.ActividadeParaAvaliacao, Avaliacao2021.AvaliacaoDisciplina).ChangeFromDoubleToString(avP3Actividade.EXA)
                        itemD.EXAR = AvaliacaoBase(Of Avaliacao2021.PorAlunoEPeriodos, Avaliacao2021.ActividadeParaAvaliacao, Avaliacao2021.AvaliacaoDisciplina).ChangeFromDoubleToString(avP3Actividade.EXAR)
                        ' MF is passed on without rounding, as in the single-student view.
                        Dim MF As String = avP3Actividade.MF
                        itemD.MF = AvaliacaoBase(Of Avaliacao2021.PorAlunoEPeriodos, Avaliacao2021.ActividadeParaAvaliacao, Avaliacao2021.AvaliacaoDisciplina).ChangeFromDoubleToString(MF)
                    End If
                End If
                ' The subject is added even when no assessment or absence was found, so every
                ' joined subject row appears in the view.
                aluno.Disciplinas.Add(itemD)
            Next
            lista.Add(aluno)
        Next
        Return lista
    End Function

    ''' <summary>
    ''' Finds the student's rows for a school year across all classes, excluding enrolments whose
    ''' situation id is 7. The class id is taken from the first row, but the whole table, including
    ''' rows from any other class, goes to the Friend overload.
    ''' </summary>
    Public Overrides Function GetAluno(ByVal idAluno As Integer, ByVal ano As Integer) As AlunoAvaliar
        Dim dt As DataTable = DB.Select("DISTINCT " & Matricula.Columns.Pk_Matricula, Matricula.Columns.Fk_Aluno, Matricula.Columns.NumeroOrdemTurma _
                                        , Matricula.Columns.Fk_SituacaoDaMatricula, Matricula.Columns.DataSituacaoDaMatricula _
                                        , Disciplina.Columns.Pk_Disciplina, Disciplina.Columns.NomeExtenso, MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar _
                                        , MatrizCurricular.Columns.Categoria, Turma.Columns.Pk_Turma, Matricula.Columns.Cei, Matricula.Columns.AlunoComNEE) _
                .From(Turma.Schema) _
                .InnerJoin(Matricula.Fk_TurmaColumn, Turma.Pk_TurmaColumn) _
                .InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn) _
                .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
                .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
                .Where(Turma.Columns.AnoLectivo).IsEqualTo(ano) _
                .And(Matricula.Columns.Fk_Aluno).IsEqualTo(idAluno) _
                .And(Matricula.Columns.Fk_SituacaoDaMatricula).IsNotEqualTo(7) _
                .ExecuteDataSet().Tables(0)

        ' With no rows, idTurma stays 0. The Friend overload then returns an empty AlunoAvaliar
        ' before using it.
        Dim idTurma As Integer = 0
        If dt.Rows.Count > 0 Then idTurma = Data.DataRows.Try(dt.Rows(0), Turma.Columns.Pk_Turma, 0)

        Return Me.GetAluno(dt, idAluno, idTurma)

    End Function

    ''' <summary>
    ''' Same query as the overload above, but restricted to the given class. It does not exclude
    ''' situation 7.
    ''' </summary>
    Public Overrides Function GetAluno(ByVal idAluno As Integer, ByVal ano As Integer, idTurma As Integer) As AlunoAvaliar
        Dim dt As DataTable = DB.Select("DISTINCT " & Matricula.Columns.Pk_Matricula, Matricula.Columns.Fk_Aluno, Matricula.Columns.NumeroOrdemTurma _
                                        , Matricula.Columns.Fk_SituacaoDaMatricula, Matricula.Columns.DataSituacaoDaMatricula _
                                        , Disciplina.Columns.Pk_Disciplina, Disciplina.Columns.NomeExtenso, MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar _
                                        , MatrizCurricular.Columns.Categoria, Turma.Columns.Pk_Turma, Matricula.Columns.Cei, Matricula.Columns.AlunoComNEE) _
                .From(Turma.Schema) _
                .InnerJoin(Matricula.Fk_TurmaColumn, Turma.Pk_TurmaColumn) _
                .InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn) _
                .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
                .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
                .Where(Turma.Columns.AnoLectivo).IsEqualTo(ano) _
                .And(Matricula.Columns.Fk_Aluno).IsEqualTo(idAluno) _
                .And(Turma.Columns.Pk_Turma).IsEqualTo(idTurma) _
                .ExecuteDataSet().Tables(0)

        Return Me.GetAluno(dt, idAluno, idTurma)

    End Function

    ''' <summary>
    ''' Assembles a single student's view from a prepared table. With no rows it returns a new
    ''' AlunoAvaliar with no subjects and default ids. The table must hold the columns selected by
    ''' the public overloads, including Pk_Turma.
    ''' </summary>
    Friend Overrides Function GetAluno(ByVal dt As DataTable, ByVal idAluno As Integer, ByVal idTurma As Integer) As AlunoAvaliar

        If dt.Rows.Count = 0 Then Return New AlunoAvaliar
        ' Builds the situation lookup from the situations present in the table only. The situation
        ' id read below comes from the same table.
        Dim SituacoesHash = EnsinoBasico.UtilService.HashSituacao(Data.DataTables.Distinct(dt, Matricula.Columns.Fk_SituacaoDaMatricula))
        ' Name and process number come from loading the identity record by primary key, not from a
        ' query as in the class view.
        Dim a As New DALIDENT.IdentAluno(idAluno)
        Dim t As New Turma(idTurma)

        Dim disciplinas = Data.DataTables.Distinct(dt, Disciplina.Columns.Pk_Disciplina)
        ' Assessments are fetched for idTurma only. Subjects from rows of another class are
        ' matched against this class's records.
        Dim APIAvaliacao As New MilaLia.Avaliacoes.V3.API("", Core.[Shared].AppItem.InovarSecundario)
        Dim avaliacoes As New List(Of MilaLia.Avaliacoes.V3.Avaliacao)
        For Each d In disciplinas
            avaliacoes.AddRange(APIAvaliacao.ListarAvaliacoesDaTurmaEDisciplina(idTurma, d))
        Next


        Dim ano As New DALIDENT.AnoLectivo(DALIDENT.AnoLectivo.Columns.Ano, t.AnoLectivo)

        ' Enrolment-level fields come from the first row. Every absence query below uses this
        ' enrolment id.
        Dim idM As Integer = Data.DataRows.Try(dt.Rows(0), Matricula.Columns.Pk_Matricula, 0)
        Dim NumOrdemTurma As Integer = Data.DataRows.Try(dt.Rows(0), Matricula.Columns.NumeroOrdemTurma, 0)
        Dim situacaoid As Integer = Data.DataRows.Try(dt.Rows(0), Matricula.Columns.Fk_SituacaoDaMatricula, 0)
        Dim DataSituacao As DateTime = Data.DataRows.Try(dt.Rows(0), Matricula.Columns.DataSituacaoDaMatricula, New Date(1900, 1, 1))
        Dim numprocesso As Integer = a.NumeroProcesso
        Dim nome As String = a.Nome
        Dim CEIOuNEE As Boolean = Data.DataRows.Try(Of Boolean)(dt.Rows(0), Matricula.Columns.Cei, False) OrElse Data.DataRows.Try(Of Boolean)(dt.Rows(0), Matricula.Columns.AlunoComNEE, False)

        ' ProfessorId is fixed at 0 here, unlike the class view, which copies the caller's teacher
        ' id.
        Dim aluno = New AlunoAvaliar With {.AlunoId = idAluno, .CEIOuNEE = CEIOuNEE, .DataSituacao = DataSituacao, .Nome = nome, .NumOrdem = NumOrdemTurma, .Processo = numprocesso _
                                 , .SituacaoId = situacaoid, .SituacaoTexto = SituacoesHash(situacaoid).Abreviatura, .TurmaId = t.Pk_Turma, .AnoLetivo = t.AnoLectivo _
                                  , .NivelId = t.Fk_Ano, .ProfessorId = 0, .MatriculaId = idM}
        ' Each row becomes one DisciplinaAvaliar. Because Pk_Matricula is part of the DISTINCT,
        ' two enrolments sharing a subject give two entries for that subject.
        For Each row As DataRow In dt.Rows
            Dim disciplinaid As Integer = Data.DataRows.Try(row, Disciplina.Columns.Pk_Disciplina, 0)
            Dim nomeExtensoDisciplina As String = Data.DataRows.Try(row, Disciplina.Columns.NomeExtenso)
            Dim GrupoOpcaoDisciplinar As Integer = Data.DataRows.Try(row, MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, 0)
            Dim componente As String = Data.DataRows.Try(row, MatrizCurricular.Columns.Categoria)
            Dim disciplinasTurma = New TalroZo.DALDTOs.DTODisciplinasTurma(disciplinaid, 0, 0, 0, GrupoOpcaoDisciplinar, "", "", 0, "", 0, 0, 0.0, False, "", 0, False, 0, 0.0)
            ' One absence query per term, restricted to this enrolment and subject, as in the
            ' class view.
            Dim dFaltasP1 As DataTable = (New EnsinoSecundario.FaltasService).DaListaNumeroFaltasPorPeriodoSecundario(New List(Of Integer)(New Integer() {idM}), ano.P1DataInicio, ano.P1DataFim, New List(Of DALDTOs.DTODisciplinasTurma)(New DALDTOs.DTODisciplinasTurma() {disciplinasTurma}), 1, idTurma, False)
            Dim dFaltasP2 As DataTable = (New EnsinoSecundario.FaltasService).DaListaNumeroFaltasPorPeriodoSecundario(New List(Of Integer)(New Integer() {idM}), ano.P2DataInicio, ano.P2DataFim, New List(Of DALDTOs.DTODisciplinasTurma)(New DALDTOs.DTODisciplinasTurma() {disciplinasTurma}), 2, idTurma, False)
            Dim dFaltasP3 As DataTable = (New EnsinoSecundario.FaltasService).DaListaNumeroFaltasPorPeriodoSecundario(New List(Of Integer)(New Integer() {idM}), ano.P3DataInicio, ano.P3DataFim, New List(Of DALDTOs.DTODisciplinasTurma)(New DALDTOs.DTODisciplinasTurma() {disciplinasTurma}), 3, idTurma, False)
            Dim av1Avaliacao As MilaLia.Avaliacoes.V3.Avaliacao = avaliacoes.Find(Function(x) x.Disciplina = disciplinaid And x.Aluno = idAluno _
                                                        And x.Momento = "1")
            Dim av2Avaliacao As MilaLia.Avaliacoes.V3.Avaliacao = avaliacoes.Find(Function(x) x.Disciplina = disciplinaid And x.Aluno = idAluno _
                                                        And x.Momento = "2")
            Dim av3Avaliacao As MilaLia.Avaliacoes.V3.Avaliacao = avaliacoes.Find(Function(x) x.Disciplina = disciplinaid And x.Aluno = idAluno _
                                                      And x.Momento = "3")
            Dim itemD = New DisciplinaAvaliar With {.DisciplinaId = disciplinaid, .GrupoId = GrupoOpcaoDisciplinar, .Disciplina = nomeExtensoDisciplina, .Componente = componente}
            ' Type 4 goes to FJ, reading only the first row. Types 1 and 3 are summed into FI.
            Dim faltasTotalP1_J() As DataRow = dFaltasP1.Select("Fk_Matricula = " & idM & " AND Fk_TipoFalta = 4")
            Dim faltasTotalP1_I() As DataRow = dFaltasP1.Select("Fk_Matricula = " & idM & " AND Fk_TipoFalta IN (1, 3)")
            If faltasTotalP1_J.Count > 0 Then
                itemD.FJ1 = Data.DataRows.Try(faltasTotalP1_J.FirstOrDefault, "Faltas", 0)
            End If
            If faltasTotalP1_I.Count > 0 Then
                itemD.FI1 = faltasTotalP1_I.Sum(Function(r) Data.DataRows.Try(r, "Faltas", 0))
            End If
            ' Setting the id before the mark has no effect on the result. Both are set whenever
            ' the moment "1" record exists.
            If av1Avaliacao IsNot Nothing Then
                Dim avP1Actividade As Avaliacao2021.ActividadeParaAvaliacao = CType(av1Avaliacao, MilaLia.Avaliacoes.V2.Detalhe).Actividade.FromJson(Of Avaliacao2021.ActividadeParaAvaliacao)()
                itemD.AvaliacaoId1 = av1Avaliacao.Id
                itemD.MT1 = av1Avaliacao.NotaValor
                If avP1Actividade IsNot Nothing Then
                    itemD.MAC1 = AvaliacaoBase(Of Avaliacao2021.PorAlunoEPeriodos, Avaliacao2021.ActividadeParaAvaliacao, Avaliacao2021.AvaliacaoDisciplina).ChangeFromDoubleToString(avP1Actividade.MAC)
                    itemD.PP1 = AvaliacaoBase(Of Avaliacao2021.PorAlunoEPeriodos, Avaliacao2021.ActividadeParaAvaliacao, Avaliacao2021.AvaliacaoDisciplina).ChangeFromDoubleToString(avP1Actividade.PP)
                    itemD.PT1 = AvaliacaoBase(Of Avaliacao2021.PorAlunoEPeriodos, Avaliacao2021.ActividadeParaAvaliacao, Avaliacao2021.AvaliacaoDisciplina).ChangeFromDoubleToString(avP1Actividade.PT)
                End If
            End If

            Dim faltasTotalP2_J() As DataRow = dFaltasP2.Select("Fk_Matricula = " & idM & " AND Fk_TipoFalta = 4")
            Dim faltasTotalP2_I() As DataRow = dFaltasP2.Select("Fk_Matricula = " & idM & " AND Fk_TipoFalta IN (1, 3)")
            If faltasTotalP2_J.Count > 0 Then
                itemD.FJ2 = Data.DataRows.Try(faltasTotalP2_J.FirstOrDefault, "Faltas", 0)
            End If
            If faltasTotalP2_I.Count > 0 Then
                itemD.FI2 = faltasTotalP2_I.Sum(Function(r) Data.DataRows.Try(r, "Faltas", 0))
            End If
            If av2Avaliacao IsNot Nothing Then
                Dim avP2Actividade As Avaliacao2021.ActividadeParaAvaliacao = CType(av2Avaliacao, MilaLia.Avaliacoes.V2.Detalhe).Actividade.FromJson(Of Avaliacao2021.ActividadeParaAvaliacao)()
                itemD.AvaliacaoId2 = av2Avaliacao.Id
                itemD.MT2 = av2Avaliacao.NotaValor
                If avP2Actividade IsNot Nothing Then
                    itemD.MAC2 = AvaliacaoBase(Of Avaliacao2021.PorAlunoEPeriodos, Avaliacao2021.ActividadeParaAvaliacao, Avaliacao2021.AvaliacaoDisciplina).ChangeFromDoubleToString(avP2Actividade.MAC)
                    itemD.PP2 = AvaliacaoBase(Of Avaliacao2021.PorAlunoEPeriodos, Avaliacao2021.ActividadeParaAvaliacao, Avaliacao2021.AvaliacaoDisciplina).ChangeFromDoubleToString(avP2Actividade.PP)
                    itemD.PT2 = AvaliacaoBase(Of Avaliacao2021.PorAlunoEPeriodos, Avaliacao2021.ActividadeParaAvaliacao, Avaliacao2021.AvaliacaoDisciplina).ChangeFromDoubleToString(avP2Actividade.PT)
                End If
            End If

            Dim faltasTotalP3_J() As DataRow = dFaltasP3.Select("Fk_Matricula = " & idM & " AND Fk_TipoFalta = 4")
            Dim faltasTotalP3_I() As DataRow = dFaltasP3.Select("Fk_Matricula = " & idM & " AND Fk_TipoFalta IN (1, 3)")
            If faltasTotalP3_J.Count > 0 Then
                itemD.FJ3 = Data.DataRows.Try(faltasTotalP3_J.FirstOrDefault, "Faltas", 0)
            End If
            If faltasTotalP3_I.Count > 0 Then
                itemD.FI3 = faltasTotalP3_I.Sum(Function(r) Data.DataRows.Try(r, "Faltas", 0))
            End If

            ' Only the moment "3" record supplies MFD, EXA, EXAR and MF.
            If av3Avaliacao IsNot Nothing Then
                Dim avP3Actividade As Avaliacao2021.ActividadeParaAvaliacao = CType(av3Avaliacao, MilaLia.Avaliacoes.V2.Detalhe).Actividade.FromJson(Of Avaliacao2021.ActividadeParaAvaliacao)()
                itemD.AvaliacaoId3 = av3Avaliacao.Id
                itemD.MT3 = av3Avaliacao.NotaValor
                If avP3Actividade IsNot Nothing Then
                    itemD.MAC3 = AvaliacaoBase(Of Avaliacao2021.PorAlunoEPeriodos, Avaliacao2021.ActividadeParaAvaliacao, Avaliacao2021.AvaliacaoDisciplina).ChangeFromDoubleToString(avP3Actividade.MAC)
                    itemD.PP3 = AvaliacaoBase(Of Avaliacao2021.PorAlunoEPeriodos, Avaliacao2021.ActividadeParaAvaliacao, Avaliacao2021.AvaliacaoDisciplina).ChangeFromDoubleToString(avP3Actividade.PP)
                    itemD.PT3 = AvaliacaoBase(Of Avaliacao2021.PorAlunoEPeriodos, Avaliacao2021.ActividadeParaAvaliacao, Avaliacao2021.AvaliacaoDisciplina).ChangeFromDoubleToString(avP3Actividade.PT)

                    ' A blank MFD is kept as is. Otherwise it is rounded to two decimals away from
                    ' zero, so 15.375 becomes 15.38. A non-numeric value makes CDbl throw.
                    Dim MFD1 As String = If(String.IsNullOrWhiteSpace(avP3Actividade.MFD), avP3Actividade.MFD, Math.Round(CDbl(avP3Actividade.MFD), 2, MidpointRounding.AwayFromZero).ToString())
                    itemD.MFD = AvaliacaoBase(Of Avaliacao2021.PorAlunoEPeriodos, Avaliacao2021.ActividadeParaAvaliacao, Avaliacao2021.AvaliacaoDisciplina).ChangeFromDoubleToString(MFD1)
                    itemD.EXA = AvaliacaoBase(Of Avaliacao2021.PorAlunoEPeriodos, Avaliacao2021.ActividadeParaAvaliacao, Avaliacao2021.AvaliacaoDisciplina).ChangeFromDoubleToString(avP3Actividade.EXA)
                    itemD.EXAR = AvaliacaoBase(Of Avaliacao2021.PorAlunoEPeriodos, Avaliacao2021.ActividadeParaAvaliacao, Avaliacao2021.AvaliacaoDisciplina).ChangeFromDoubleToString(avP3Actividade.EXAR)
                    ' MF is passed on unrounded, matching the class view.
                    itemD.MF = AvaliacaoBase(Of Avaliacao2021.PorAlunoEPeriodos, Avaliacao2021.ActividadeParaAvaliacao, Avaliacao2021.AvaliacaoDisciplina).ChangeFromDoubleToString(avP3Actividade.MF)
                End If
            End If
            aluno.Disciplinas.Add(itemD)
        Next
        ' The caller receives ids for each moment found, which SaveAvaliacaoAluno sends back so
        ' the API can identify existing records.
        Return aluno
    End Function

    ''' <summary>
    ''' Writes three records per subject through the API, one per moment, whether or not any marks
    ''' were entered. The API is built with a context made from the user and IP. After each call,
    ''' the returned id is stored into the subject, so the caller's object holds the ids once the
    ''' method returns.
    ''' </summary>
    Public Overrides Sub SaveAvaliacaoAluno(aval As AlunoAvaliar, user As String, ip As String)
        Dim api As New MilaLia.Avaliacoes.V3.API(EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 255), Core.[Shared].AppItem.InovarSecundario)
        For Each d In aval.Disciplinas
            ' One Avaliacao object is reused for all three calls. The fields set next are shared
            ' by every moment. Actividade, NotaValor, NotaDescricao, Momento and Id are
            ' overwritten before each call, so any new per-moment field must be reset for every
            ' moment or it carries over.
            Dim av As New MilaLia.Avaliacoes.V3.Avaliacao
            av.Aluno = aval.AlunoId
            av.Ano = aval.NivelId
            av.AnoLectivo = aval.AnoLetivo
            av.Disciplina = d.DisciplinaId
            av.Turma = aval.TurmaId
            av.Professor = aval.ProfessorId
            av.AplicacaoOrigem = Core.[Shared].AppItem.InovarSecundario
            ' The enrolment id is sent as text.
            av.Matricula = aval.MatriculaId.ToString()

            ' Moments 1 and 2 serialise MAC, PP and PT with the option group. The loaders read
            ' these same JSON fields back.
            av.Actividade = (New Avaliacao2021.ActividadeParaAvaliacao With {.MAC = d.MAC1, .PP = d.PP1, .PT = d.PT1, .GrupoOpcaoDisciplinarId = d.GrupoId}).ToJson()
            av.NotaValor = d.MT1
            ' The description carries the same value as the mark.
            av.NotaDescricao = d.MT1
            av.Momento = "1"
            ' The id loaded by GetAluno or GetAlunosDaTurma is sent back, 0 when no record was
            ' found on load.
            av.Id = d.AvaliacaoId1
            d.AvaliacaoId1 = api.GravarAvaliacao(av)

            av.Actividade = (New Avaliacao2021.ActividadeParaAvaliacao With {.MAC = d.MAC2, .PP = d.PP2, .PT = d.PT2, .GrupoOpcaoDisciplinarId = d.GrupoId}).ToJson()
            av.NotaValor = d.MT2
            av.NotaDescricao = d.MT2
            av.Momento = "2"
            av.Id = d.AvaliacaoId2
            d.AvaliacaoId2 = api.GravarAvaliacao(av)

            ' Moment 3 also serialises MFD, EXA, EXAR and MF. An MFD that was rounded on load is
            ' saved in its rounded form.
            av.Actividade = (New Avaliacao2021.ActividadeParaAvaliacao With {.MAC = d.MAC3, .PP = d.PP3, .PT = d.PT3, .MFD = d.MFD, .EXA = d.EXA, .EXAR = d.EXAR, .MF = d.MF, .GrupoOpcaoDisciplinarId = d.GrupoId}).ToJson()
            av.NotaValor = d.MT3
            av.NotaDescricao = d.MT3
            av.Momento = "3"
            av.Id = d.AvaliacaoId3
            ' The moment "3" id is stored last. If an earlier GravarAvaliacao call throws, the ids
            ' of the moments already written in that subject are still updated on d.
            d.AvaliacaoId3 = api.GravarAvaliacao(av)
        Next
    End Sub


End Class
End Namespace
