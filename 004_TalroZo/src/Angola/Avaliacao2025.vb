' Reads and writes a subject's term grades for a class through the V3 evaluations API. Each term
' is its own record, with Momento set to 1, 2 or 3. The term mark MT goes into NotaValor. The
' component marks and the option group travel as ActividadeParaAvaliacao JSON in the record's
' Actividade field. The listing methods join the enrolment list with those records by student id
' and term, and ListarComFaltas adds per-term absence counts. The save methods send back the
' record ids the listings filled in and store the ids they get back. The per-enrolment pair reads
' and writes one term across subjects, and GetDisciplinaAvaliar builds one subject's summary row.
Imports InovarDal
Imports ServiceStack.Text
Imports ServiceStack
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data

Namespace Angola
  ''' <summary>
  ''' The three nested row types are the base class's generic arguments. The class has no fields,
  ''' and every method builds its own V3 API instance, so no state is kept between calls.
  ''' </summary>
  Public Class Avaliacao2025
    Inherits AvaliacaoBase(Of PorAlunoEPeriodos, ActividadeParaAvaliacao, AvaliacaoDisciplina)
    ''' <summary>
    ''' One grid row per student: PTn and MTn for each of the three terms, plus MFD, EXA, EXAR and
    ''' MF. MACn, the absence counts FJn and FIn, and the record ids AvaliacaoId1 to AvaliacaoId3
    ''' are inherited from the base row.
    ''' </summary>
    Public Class PorAlunoEPeriodos
      Inherits PorAlunoEPeriodosBase
      '1 Trimestre
      Public Property PT1 As String
      Public Property MT1 As String
      '2 Trimestre
      Public Property PT2 As String
      Public Property MT2 As String
      '3 Trimestre
      Public Property PT3 As String
      Public Property MT3 As String
      ''' <summary>
      ''' These four are read only from the third-term record's JSON in the listings, and Gravar
      ''' writes them only with the third-term record.
      ''' </summary>
      Public Property MFD As String
      Public Property EXA As String
      Public Property EXAR As String
      Public Property MF As String

      ''' <summary>
      ''' Maps a term number to its PT field. Any other value, for example 0 or 4, gives an empty
      ''' string rather than Nothing.
      ''' </summary>
      Public Function GetPT(periodo As Integer) As String
        If periodo = 1 Then
          Return PT1
        ElseIf periodo = 2 Then
          Return PT2
        ElseIf periodo = 3 Then
          Return PT3
        End If
        Return ""
      End Function
    End Class

    ''' <summary>
    ''' Shape of the JSON kept in a record's Actividade field. MAC and GrupoOpcaoDisciplinarId come
    ''' from the base type and are set alongside these. Unset fields hold empty strings rather than
    ''' Nothing.
    ''' </summary>
    Public Class ActividadeParaAvaliacao
      Inherits ActividadeParaAvaliacaoBase
      Public Property PT As String = ""

      Public Property MFD As String = ""
      Public Property EXA As String = ""
      Public Property EXAR As String = ""
      Public Property MF As String = ""
    End Class

    ''' <summary>
    ''' One subject's marks for one student in one term, used by ListarAvaliacaoMatricula and
    ''' GravarAvaliacaoMatricula. MT maps to the record's NotaValor, and the other fields travel in
    ''' the JSON.
    ''' </summary>
    Public Class AvaliacaoDisciplina
      Inherits AvaliacaoDisciplinaBase
      Public Property PT As String
      Public Property MT As String

      Public Property MFD As String
      Public Property EXA As String
      Public Property EXAR As String
      Public Property MF As String

    End Class

    ''' <summary>
    ''' Saves qualitative term grades. Each non-empty MTn is looked up by Valor among the grade
    ''' options loaded for the school, matrix and year. Only a match is written, with the option's
    ''' Valor and Descricao. An empty value, or one not in the list, leaves that term unwritten and
    ''' its AvaliacaoIdn as it was. No Actividade JSON is set on these records.
    ''' </summary>
    Public Overrides Sub GravarQualitativo(turmaId As Integer, disciplinaId As Integer, grupoOpcaoDisciplinarId As Integer, professorId As Integer, avaliacoes As IEnumerable(Of Avaliacao2025.PorAlunoEPeriodos), user As String, ip As String, idEscola As Integer, idMatriz As Integer, idAno As Integer)
      Dim avaliacoesImp As New MilaLia.Avaliacoes.V3.API(EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 255), MilaLia.Core.Shared.AppItem.ENSINO_BASICO_SECUNDARIO)
      Dim turma As New DALENSINOBASICO.Turma(turmaId)

      Dim currBL As New EnsinoBasico.CurriculosService
      ' Loaded once before the loop, so every student's grades are matched against the same option
      ' list.
      Dim lstTipoAvaliacao = currBL.DaListaNotasAvaliacaoPeloTipo(idEscola, idMatriz, idAno, False, True)

      For Each a In avaliacoes
        ' One Avaliacao is reused for up to three writes. Only the grade, Momento and Id change
        ' between them, so the student, year, subject, class, teacher and enrolment set here apply
        ' to each term.
        Dim av As New MilaLia.Avaliacoes.V3.Avaliacao
        av.Aluno = a.AlunoId
        av.Ano = turma.Fk_Ano
        av.AnoLectivo = turma.AnoLectivo
        av.Disciplina = disciplinaId
        av.Turma = turmaId
        av.Professor = professorId
        av.Matricula = a.MatriculaId

        If a.MT1 <> "" Then
          Dim av1 = lstTipoAvaliacao.FirstOrDefault(Function(l) l.Valor = a.MT1)
          If av1 IsNot Nothing Then
            av.NotaValor = av1.Valor
            av.NotaDescricao = av1.Descricao
            av.Momento = 1
            ' The row's stored id for this term is sent with the record, and the id
            ' GravarAvaliacao returns replaces it on the row, so a later save of the same rows
            ' carries the new id.
            av.Id = a.AvaliacaoId1
            a.AvaliacaoId1 = avaliacoesImp.GravarAvaliacao(av)
          End If
        End If
        If a.MT2 <> "" Then
          Dim av2 = lstTipoAvaliacao.FirstOrDefault(Function(l) l.Valor = a.MT2)
          If av2 IsNot Nothing Then
            av.NotaValor = av2.Valor
            av.NotaDescricao = av2.Descricao
            av.Momento = 2
            av.Id = a.AvaliacaoId2
            a.AvaliacaoId2 = avaliacoesImp.GravarAvaliacao(av)
          End If
        End If
        If a.MT3 <> "" Then
          Dim av3 = lstTipoAvaliacao.FirstOrDefault(Function(l) l.Valor = a.MT3)
          If av3 IsNot Nothing Then
            av.NotaValor = av3.Valor
            av.NotaDescricao = av3.Descricao
            av.Momento = 3
            av.Id = a.AvaliacaoId3
            a.AvaliacaoId3 = avaliacoesImp.GravarAvaliacao(av)
          End If
        End If
      Next

    End Sub
    ''' <summary>
    ''' Writes all three terms for every row, with no check for empty values, so a blank MTn is
    ''' saved as a blank grade. MTn becomes both NotaValor and NotaDescricao. MACn, PTn and the
    ''' option group are packed into that term's JSON.
    ''' </summary>
    Public Overrides Sub Gravar(turmaId As Integer, disciplinaId As Integer, grupoOpcaoDisciplinarId As Integer, professorId As Integer, avaliacoes As IEnumerable(Of PorAlunoEPeriodos), user As String, ip As String)

      Dim avaliacoesImp As New MilaLia.Avaliacoes.V3.API(EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 255), MilaLia.Core.Shared.AppItem.ENSINO_BASICO_SECUNDARIO)
      Dim turma As New DALENSINOBASICO.Turma(turmaId)

      For Each a In avaliacoes
        ' As in GravarQualitativo, one object is reused across the three writes. Actividade,
        ' grade, Momento and Id are reassigned before each GravarAvaliacao call.
        Dim av As New MilaLia.Avaliacoes.V3.Avaliacao
        av.Aluno = a.AlunoId
        av.Ano = turma.Fk_Ano
        av.AnoLectivo = turma.AnoLectivo
        av.Disciplina = disciplinaId
        av.Turma = turmaId
        av.Professor = professorId
        av.AplicacaoOrigem = MilaLia.Core.Shared.AppItem.ENSINO_BASICO_SECUNDARIO
        av.Matricula = a.MatriculaId.ToString()
        '1 Trimestre
        av.Actividade = New ActividadeParaAvaliacao With {.MAC = a.MAC1, .PT = a.PT1, .GrupoOpcaoDisciplinarId = grupoOpcaoDisciplinarId}.ToJson
        av.NotaValor = a.MT1
        av.NotaDescricao = a.MT1
        av.Momento = 1
        av.Id = a.AvaliacaoId1
        a.AvaliacaoId1 = avaliacoesImp.GravarAvaliacao(av)
        '2 Trimestre
        av.Actividade = New ActividadeParaAvaliacao With {.MAC = a.MAC2, .PT = a.PT2, .GrupoOpcaoDisciplinarId = grupoOpcaoDisciplinarId}.ToJson
        av.NotaValor = a.MT2
        av.NotaDescricao = a.MT2
        av.Momento = 2
        av.Id = a.AvaliacaoId2
        a.AvaliacaoId2 = avaliacoesImp.GravarAvaliacao(av)
        '3 trimestre
        av.Actividade = New ActividadeParaAvaliacao With {.MAC = a.MAC3, .PT = a.PT3, .EXA = a.EXA, .EXAR = a.EXAR, .MF = a.MF, .MFD = a.MFD, .GrupoOpcaoDisciplinarId = grupoOpcaoDisciplinarId}.ToJson
        av.NotaValor = a.MT3
        av.NotaDescricao = a.MT3
        av.Momento = 3
        av.Id = a.AvaliacaoId3
        a.AvaliacaoId3 = avaliacoesImp.GravarAvaliacao(av)

      Next
    End Sub

    ''' <summary>
    ''' Builds the grid without absences. All records of the class and subject are fetched once.
    ''' Then, for each student enrolled in the subject with the given option group and shift, the
    ''' first record with Momento "1", "2" or "3" fills that term. Records are not filtered by
    ''' option group here. A student with no record for a term leaves that term's fields unset.
    ''' </summary>
    Public Overrides Function Listar(turmaId As Integer, disciplinaId As Integer, grupoOpcaoDisciplinarId As Integer, turno As Integer) As List(Of PorAlunoEPeriodos)
      Dim res As New List(Of PorAlunoEPeriodos)
      Dim matBL As New EnsinoBasico.MatriculaService

      Dim avaliacoesImp As New MilaLia.Avaliacoes.V3.API("", MilaLia.Core.Shared.AppItem.ENSINO_BASICO_SECUNDARIO)
      Dim todasAsAvaliacoesDaTurma As New List(Of MilaLia.Avaliacoes.V3.Avaliacao)
      ' Copied once into a list, so the per-student Where below scans memory instead of
      ' enumerating the API result again.
      For Each a In avaliacoesImp.ListarAvaliacoesDaTurmaEDisciplina(turmaId, disciplinaId)
        todasAsAvaliacoesDaTurma.Add(a)
      Next

      Dim matriculas = matBL.ListarAlunosMatriculadosNaDisciplina(disciplinaId, grupoOpcaoDisciplinarId, turmaId, turno)
      Dim neeoceis = GetNEEOuCEI(matriculas.Select(Function(x) x.PK_Matricula).ToList())

      For Each matricula In matriculas

        Dim aluno As New PorAlunoEPeriodos

        ' Records hold the student id as a string, so FK_Aluno is converted with CStr before
        ' comparing. Matching is by student, not by enrolment.
        Dim avsPorMatricula = todasAsAvaliacoesDaTurma.Where(Function(x) x.Aluno = CStr(matricula.FK_Aluno)).ToList()

        ' If a student has several records for the same term, the first one in list order wins.
        Dim av1 = avsPorMatricula.FirstOrDefault(Function(x) x.Momento = "1")
        Dim av2 = avsPorMatricula.FirstOrDefault(Function(x) x.Momento = "2")
        Dim av3 = avsPorMatricula.FirstOrDefault(Function(x) x.Momento = "3")

        aluno.AlunoId = matricula.FK_Aluno
        aluno.MatriculaId = matricula.PK_Matricula
        aluno.SetNomeAluno(matricula.Aluno)
        aluno.SetNumeroOrdem(matricula.Ordem)
        aluno.SetProcesso(matricula.Processo)
        aluno.SetSituacaoMatriculaId(matricula.FK_SituacaoMatricula)
        aluno.SetSituacaoMatricula(matricula.SituacaoMatricula)
        aluno.SetDataSituacaoMatricula(matricula.DataSituacaoMatricula)
        aluno.SetSituacaoDisciplinaId(matricula.FK_SituacaoDisciplina)
        aluno.SetSituacaoDisciplina(matricula.SituacaoDisciplina)
        aluno.SetDataSituacaoDisciplina(matricula.DataSituacaoDisciplina)
        aluno.SetTurno(turno)
        ' Looked up by enrolment id, with False given as the fallback for enrolments missing from
        ' the map.
        aluno.CEIOuNEE = neeoceis.Try(matricula.PK_Matricula, False)

        If av1 IsNot Nothing Then
          ' MT1 and the record id come from the record itself. MAC1 and PT1 are filled only when
          ' the JSON parses.
          Dim orig As ActividadeParaAvaliacao = av1.Actividade.FromJson(Of ActividadeParaAvaliacao)()
          aluno.MT1 = av1.NotaValor
          aluno.AvaliacaoId1 = av1.Id
          If orig IsNot Nothing Then
            aluno.MAC1 = ChangeFromDoubleToString(orig.MAC)
            aluno.PT1 = ChangeFromDoubleToString(orig.PT)
          End If
        End If
        If av2 IsNot Nothing Then
          Dim orig As ActividadeParaAvaliacao = av2.Actividade.FromJson(Of ActividadeParaAvaliacao)()
          aluno.MT2 = av2.NotaValor
          aluno.AvaliacaoId2 = av2.Id
          If orig IsNot Nothing Then
            aluno.MAC2 = ChangeFromDoubleToString(orig.MAC)
            aluno.PT2 = ChangeFromDoubleToString(orig.PT)
          End If
        End If
        If av3 IsNot Nothing Then
          Dim orig As ActividadeParaAvaliacao = av3.Actividade.FromJson(Of ActividadeParaAvaliacao)()
          aluno.AvaliacaoId3 = av3.Id
          aluno.MT3 = av3.NotaValor
          If orig IsNot Nothing Then
            aluno.MAC3 = ChangeFromDoubleToString(orig.MAC)
            aluno.PT3 = ChangeFromDoubleToString(orig.PT)
            aluno.MFD = ChangeFromDoubleToString(orig.MFD)
            aluno.EXA = ChangeFromDoubleToString(orig.EXA)
            aluno.EXAR = ChangeFromDoubleToString(orig.EXAR)
            ' A blank MF is passed on unchanged. Any other MF is rounded to a whole number with
            ' halves going away from zero: "13.5" gives "14" and "9.49" gives "9". CDbl parses
            ' with the current culture and throws on non-numeric text.
            Dim pauta As String = If(String.IsNullOrWhiteSpace(orig.MF), orig.MF, Math.Round(CDbl(orig.MF), 0, MidpointRounding.AwayFromZero).ToString())
            aluno.MF = ChangeFromDoubleToString(pauta)
          End If
        End If

        res.Add(aluno)
      Next

      Return res
    End Function
    ''' <summary>
    ''' Same grid as Listar, plus justified and unjustified absences per term. Unlike Listar, it
    ''' keeps only records whose Actividade JSON is present, parses, and names the requested option
    ''' group.
    ''' </summary>
    Public Overrides Function ListarComFaltas(turmaId As Integer, disciplinaId As Integer, grupoOpcaoDisciplinarId As Integer, turno As Integer) As List(Of PorAlunoEPeriodos)
      Dim res As New List(Of PorAlunoEPeriodos)
      Dim matBL As New EnsinoBasico.MatriculaService

      Dim avaliacoesImp As New MilaLia.Avaliacoes.V3.API("", MilaLia.Core.Shared.AppItem.ENSINO_BASICO_SECUNDARIO)
      Dim todasAsAvaliacoesDaTurma As New List(Of MilaLia.Avaliacoes.V3.Avaliacao)

      For Each a In avaliacoesImp.ListarAvaliacoesDaTurmaEDisciplina(turmaId, disciplinaId)
        If a.Actividade.NullOrEmpty() Then
          Continue For
        End If
        Dim orig As ActividadeParaAvaliacao = a.Actividade.FromJson(Of ActividadeParaAvaliacao)()
        If orig Is Nothing Then Continue For
        If orig.GrupoOpcaoDisciplinarId <> grupoOpcaoDisciplinarId Then Continue For

        todasAsAvaliacoesDaTurma.Add(a)
      Next

      Dim turma As New DALENSINOBASICO.Turma(turmaId)
      ' The academic year is found by matching its Ano column to the class's AnoLectivo. Its P1 to
      ' P3 start and end dates bound the three absence queries.
      Dim anoLectivo As New DALIDENT.AnoLectivo(DALIDENT.AnoLectivo.Columns.Ano, turma.AnoLectivo)
      Dim mats = New DALENSINOBASICO.MatriculaCollection().Where(DALENSINOBASICO.Matricula.Columns.Fk_Turma, turmaId).Load()

      ' Ids of every enrolment in the class, not only those in this subject, feed the absence
      ' queries and the NEE/CEI lookup.
      Dim matriculasIds = (From r In mats Select r.PK_Matricula).Distinct().ToList()
      ' Only the subject id and option group carry real values here. Every other argument is zero,
      ' an empty string or False.
      Dim disciplinasTurma As New DALDTOs.DTODisciplinasTurma(disciplinaId, 0, 0, 0, grupoOpcaoDisciplinarId, "", "", 0, "", 0, 0, 0, False, "", 0, False, 0, 0)
      ' One query per term, each given its date range and term number. The resulting DataTables
      ' are filtered per student inside the loop.
      Dim dtFaltas1 = New EnsinoSecundario.FaltasService().DaListaNumeroFaltasPorPeriodoSecundario(matriculasIds, anoLectivo.P1DataInicio, anoLectivo.P1DataFim, {disciplinasTurma}.ToList(), 1, turmaId, False)
      Dim dtFaltas2 = New EnsinoSecundario.FaltasService().DaListaNumeroFaltasPorPeriodoSecundario(matriculasIds, anoLectivo.P2DataInicio, anoLectivo.P2DataFim, {disciplinasTurma}.ToList(), 2, turmaId, False)
      Dim dtFaltas3 = New EnsinoSecundario.FaltasService().DaListaNumeroFaltasPorPeriodoSecundario(matriculasIds, anoLectivo.P3DataInicio, anoLectivo.P3DataFim, {disciplinasTurma}.ToList(), 3, turmaId, False)

      Dim neeoceis = GetNEEOuCEI(matriculasIds)

      For Each matricula In matBL.ListarAlunosMatriculadosNaDisciplina(disciplinaId, grupoOpcaoDisciplinarId, turmaId, turno)

        Dim aluno As New PorAlunoEPeriodos

        ' Left as a deferred query, so each FirstOrDefault below runs the Where again: three scans
        ' of the filtered list per student.
        Dim avsPorMatricula = todasAsAvaliacoesDaTurma.Where(Function(x) x.Aluno = CStr(matricula.FK_Aluno))

        ' Rows with Fk_TipoFalta 4 are counted as justified absences (FJ). Rows with types 1 and 3
        ' are counted as FI. FJ takes the first matching row's "Faltas" value and FI adds up the
        ' values of its rows, and when no row matches, FJ/FI keep their default.
        Dim dr1 = dtFaltas1.Select(String.Concat("Fk_Matricula = ", CStr(matricula.PK_Matricula), " AND Fk_TipoFalta = 4")) ' TipoFalta Justificada = 3 : 4 : 3
        Dim dr2 = dtFaltas2.Select(String.Concat("Fk_Matricula = ", CStr(matricula.PK_Matricula), " AND Fk_TipoFalta = 4")) ' TipoFalta Justificada = 3 : 4 : 3
        Dim dr3 = dtFaltas3.Select(String.Concat("Fk_Matricula = ", CStr(matricula.PK_Matricula), " AND Fk_TipoFalta = 4")) ' TipoFalta Justificada = 3 : 4 : 3

        Dim drs1 = dtFaltas1.Select(String.Concat("Fk_Matricula = ", CStr(matricula.PK_Matricula), " AND Fk_TipoFalta IN (1, 3)"))
        Dim drs2 = dtFaltas2.Select(String.Concat("Fk_Matricula = ", CStr(matricula.PK_Matricula), " AND Fk_TipoFalta IN (1, 3)"))
        Dim drs3 = dtFaltas3.Select(String.Concat("Fk_Matricula = ", CStr(matricula.PK_Matricula), " AND Fk_TipoFalta IN (1, 3)"))

        ' Example: two type-4 rows with Faltas 2 and 3 give FJ1 = 2, while type-1 and type-3 rows
        ' with 4 and 1 give FI1 = 5.
        If dr1.Length > 0 Then
          aluno.FJ1 = dr1.FirstOrDefault().Try("Faltas", 0)
        End If
        If dr2.Length > 0 Then
          aluno.FJ2 = dr2.FirstOrDefault().Try("Faltas", 0)
        End If
        If dr3.Length > 0 Then
          aluno.FJ3 = dr3.FirstOrDefault().Try("Faltas", 0)
        End If
        If drs1.Length > 0 Then
          aluno.FI1 = drs1.Sum(Function(r) r.Try("Faltas", 0))
        End If
        If drs2.Length > 0 Then
          aluno.FI2 = drs2.Sum(Function(r) r.Try("Faltas", 0))
        End If
        If drs3.Length > 0 Then
          aluno.FI3 = drs3.Sum(Function(r) r.Try("Faltas", 0))
        End If

        Dim av1 = avsPorMatricula.FirstOrDefault(Function(x) x.Momento = "1")
        Dim av2 = avsPorMatricula.FirstOrDefault(Function(x) x.Momento = "2")
        Dim av3 = avsPorMatricula.FirstOrDefault(Function(x) x.Momento = "3")

        aluno.AlunoId = matricula.FK_Aluno
        aluno.MatriculaId = matricula.PK_Matricula
        aluno.SetNomeAluno(matricula.Aluno)
        aluno.SetNumeroOrdem(matricula.Ordem)
        aluno.SetProcesso(matricula.Processo)
        aluno.SetSituacaoMatriculaId(matricula.FK_SituacaoMatricula)
        aluno.SetSituacaoMatricula(matricula.SituacaoMatricula)
        aluno.SetDataSituacaoMatricula(matricula.DataSituacaoMatricula)
        aluno.SetSituacaoDisciplinaId(matricula.FK_SituacaoDisciplina)
        aluno.SetSituacaoDisciplina(matricula.SituacaoDisciplina)
        aluno.SetDataSituacaoDisciplina(matricula.DataSituacaoDisciplina)
        aluno.SetTurno(turno)
        aluno.CEIOuNEE = neeoceis.Try(matricula.PK_Matricula, False)

        If av1 IsNot Nothing Then
          Dim orig As ActividadeParaAvaliacao = av1.Actividade.FromJson(Of ActividadeParaAvaliacao)()
          aluno.AvaliacaoId1 = av1.Id
          aluno.MT1 = av1.NotaValor
          If orig IsNot Nothing Then
            aluno.MAC1 = ChangeFromDoubleToString(orig.MAC)
            aluno.PT1 = ChangeFromDoubleToString(orig.PT)
          End If
        End If
        If av2 IsNot Nothing Then
          Dim orig As ActividadeParaAvaliacao = av2.Actividade.FromJson(Of ActividadeParaAvaliacao)()
          aluno.AvaliacaoId2 = av2.Id
          aluno.MT2 = av2.NotaValor
          If orig IsNot Nothing Then
            aluno.MAC2 = ChangeFromDoubleToString(orig.MAC)
            aluno.PT2 = ChangeFromDoubleToString(orig.PT)
          End If
        End If
        If av3 IsNot Nothing Then
          Dim orig As ActividadeParaAvaliacao = av3.Actividade.FromJson(Of ActividadeParaAvaliacao)()
          aluno.AvaliacaoId3 = av3.Id
          aluno.MT3 = av3.NotaValor
          If orig IsNot Nothing Then
            aluno.MAC3 = ChangeFromDoubleToString(orig.MAC)
            aluno.PT3 = ChangeFromDoubleToString(orig.PT)
            aluno.MFD = ChangeFromDoubleToString(orig.MFD)
            aluno.EXA = ChangeFromDoubleToString(orig.EXA)
            aluno.EXAR = ChangeFromDoubleToString(orig.EXAR)
            Dim pauta As String = If(String.IsNullOrWhiteSpace(orig.MF), orig.MF, Math.Round(CDbl(orig.MF), 0, MidpointRounding.AwayFromZero).ToString())
            aluno.MF = ChangeFromDoubleToString(pauta)
          End If
        End If
        res.Add(aluno)
      Next

      Return res
    End Function


    ''' <summary>
    ''' Lists one enrolment's marks for one term across subjects. Records are fetched by the
    ''' enrolment's student and class and kept where Momento equals the term number as text. A
    ''' record whose JSON does not parse is skipped. MAC and PT pass through
    ''' ChangeFromDoubleToString, while MFD, EXA, EXAR and MF are returned as stored in the JSON.
    ''' </summary>
    Public Overrides Function ListarAvaliacaoMatricula(matriculaId As Integer, periodo As Integer) As List(Of AvaliacaoDisciplina)
      Dim res As New List(Of AvaliacaoDisciplina)
      Dim avaliacoesImp As New MilaLia.Avaliacoes.V3.API("", MilaLia.Core.Shared.AppItem.ENSINO_BASICO_SECUNDARIO)
      Dim matricula As New DALENSINOBASICO.Matricula(matriculaId)

      Dim avsPorMatricula = avaliacoesImp.ListarAvaliacoesDoAlunoETurma(matricula.Fk_Aluno, matricula.Fk_Turma)
      For Each avaliacao In avsPorMatricula.Where(Function(x) x.Momento = CStr(periodo))
        Dim act As ActividadeParaAvaliacao = avaliacao.Actividade.FromJson(Of ActividadeParaAvaliacao)()
        If act Is Nothing Then Continue For
        res.Add(New AvaliacaoDisciplina With {.MAC = ChangeFromDoubleToString(act.MAC), .PT = ChangeFromDoubleToString(act.PT), .MT = avaliacao.NotaValor,
                                              .DisciplinaId = avaliacao.Disciplina, .GrupoOpcaoDisciplinarId = act.GrupoOpcaoDisciplinarId, .Id = avaliacao.Id,
                                              .MFD = act.MFD, .EXA = act.EXA, .EXAR = act.EXAR, .MF = act.MF})
      Next

      Return res
    End Function

    ''' <summary>
    ''' Saves one term's marks for one enrolment, one record per entry in notas. Every record
    ''' carries the full JSON, whatever the term. MT becomes both NotaValor and NotaDescricao.
    ''' </summary>
    Public Overrides Sub GravarAvaliacaoMatricula(matriculaId As Integer, periodo As Integer, professorId As Integer, notas As List(Of AvaliacaoDisciplina), user As String, ip As String)
      Dim avaliacoesImp As New MilaLia.Avaliacoes.V3.API(EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 255), MilaLia.Core.Shared.AppItem.ENSINO_BASICO_SECUNDARIO)
      Dim matricula As New DALENSINOBASICO.Matricula(matriculaId)
      Dim turma As New DALENSINOBASICO.Turma(matricula.Fk_Turma)


      For Each a In notas
        Dim av As New MilaLia.Avaliacoes.V3.Avaliacao
        ' This activity carries MAC, PT, MF and the exam fields.
        av.Actividade = New ActividadeParaAvaliacao With {.GrupoOpcaoDisciplinarId = a.GrupoOpcaoDisciplinarId, .MAC = a.MAC, .PT = a.PT, .MF = a.MF, .MFD = a.MFD, .EXA = a.EXA, .EXAR = a.EXAR}.ToJson()
        av.Aluno = matricula.Fk_Aluno
        ' Ano here comes from the enrolment's Fk_Nivel, while Gravar and GravarQualitativo take it
        ' from the class's Fk_Ano.
        av.Ano = matricula.Fk_Nivel
        av.AnoLectivo = turma.AnoLectivo
        av.Disciplina = a.DisciplinaId
        av.Id = a.Id
        av.Momento = periodo
        av.NotaDescricao = a.MT
        av.NotaValor = a.MT
        av.Professor = professorId
        av.Turma = matricula.Fk_Turma
        av.AplicacaoOrigem = MilaLia.Core.Shared.AppItem.ENSINO_BASICO_SECUNDARIO
        av.Matricula = matricula.Pk_Matricula.ToString()
        ' The value GravarAvaliacao returns is not kept here. The entry's Id is copied from av.Id
        ' afterwards instead.
        avaliacoesImp.GravarAvaliacao(av)

        a.Id = av.Id
      Next
    End Sub

    ''' <summary>
    ''' Builds one subject's row for the student summary. Each term's MT is taken from the
    ''' activity's MF when the JSON parses and holds an MF, and falls back to the record's NotaValor otherwise.
    ''' Absences are read from the three per-term tables passed in.
    ''' </summary>
    Public Overrides Function GetDisciplinaAvaliar(av1 As MilaLia.Avaliacoes.V3.Avaliacao, av2 As MilaLia.Avaliacoes.V3.Avaliacao, av3 As MilaLia.Avaliacoes.V3.Avaliacao, dtFaltas1 As DataTable, dtFaltas2 As DataTable, dtFaltas3 As DataTable, idMatricula As Integer, idDisciplina As Integer, idGrupo As Integer, disciplina As String, componente As String) As DisciplinaAvaliar

      ' Each term follows the same order: absence rows for idMatricula are selected from that
      ' term's table, then the term's record, when given, supplies the id and the mark. A term
      ' with no record leaves its id and marks unset, but its absences are still read.
      Dim aluno As New DisciplinaAvaliar With {.DisciplinaId = idDisciplina, .GrupoId = idGrupo, .Disciplina = disciplina, .Componente = componente}

      ' idMatricula is concatenated as a number, so the DataTable filter compares it numerically
      ' with Fk_Matricula.
      Dim drsJ1 = dtFaltas1.Select("Fk_Matricula = " & idMatricula & " AND Fk_TipoFalta = 4") ' TipoFalta Justificada = 3 : 4 : 3
      Dim drsI1 = dtFaltas1.Select("Fk_Matricula = " & idMatricula & " AND Fk_TipoFalta IN (1, 3)")

      If drsJ1.Count > 0 Then
        aluno.FJ1 = drsJ1.FirstOrDefault().Try("Faltas", 0)
      End If
      If drsI1.Count > 0 Then
        aluno.FI1 = drsI1.Sum(Function(r) r.Try("Faltas", 0))
      End If
      If av1 IsNot Nothing Then
        Dim orig As ActividadeParaAvaliacao = av1.Actividade.FromJson(Of ActividadeParaAvaliacao)()
        aluno.AvaliacaoId1 = av1.Id
        aluno.MT1 = av1.NotaValor
        ' Example: NotaValor "12" with MF "13" in the JSON sets MT1 from "13". A blank MF, or JSON
        ' that does not parse, leaves MT1 at "12".
        If orig IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(orig.MF) Then
          aluno.MT1 = ChangeFromDoubleToString(orig.MF)
        End If
      End If

      Dim drsJ2 = dtFaltas2.Select("Fk_Matricula = " & idMatricula & " AND Fk_TipoFalta = 4") ' TipoFalta Justificada = 3 : 4 : 3
      ' Every term counts types 1 and 3 as FI.
      Dim drsI2 = dtFaltas2.Select("Fk_Matricula = " & idMatricula & " AND Fk_TipoFalta IN (1, 3)") ' TipoFalta Injustificada = 2 : 1 : 5

      If drsJ2.Count > 0 Then
        aluno.FJ2 = drsJ2.FirstOrDefault().Try("Faltas", 0)
      End If
      If drsI2.Count > 0 Then
        aluno.FI2 = drsI2.Sum(Function(r) r.Try("Faltas", 0))
      End If
      If av2 IsNot Nothing Then
        Dim orig As ActividadeParaAvaliacao = av2.Actividade.FromJson(Of ActividadeParaAvaliacao)()
        aluno.AvaliacaoId2 = av2.Id
        aluno.MT2 = av2.NotaValor
        If orig IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(orig.MF) Then
          aluno.MT2 = ChangeFromDoubleToString(orig.MF)
        End If
      End If


      Dim drsJ3 = dtFaltas3.Select("Fk_Matricula = " & idMatricula & " AND Fk_TipoFalta = 4") ' TipoFalta Justificada = 3 : 4 : 3
      Dim drsI3 = dtFaltas3.Select("Fk_Matricula = " & idMatricula & " AND Fk_TipoFalta IN (1, 3)") ' TipoFalta Injustificada = 2 : 1 : 5

      If drsJ3.Count > 0 Then
        aluno.FJ3 = drsJ3.FirstOrDefault().Try("Faltas", 0)
      End If
      If drsI3.Count > 0 Then
        aluno.FI3 = drsI3.Sum(Function(r) r.Try("Faltas", 0))
      End If
      If av3 IsNot Nothing Then
        Dim orig As ActividadeParaAvaliacao = av3.Actividade.FromJson(Of ActividadeParaAvaliacao)()
        aluno.AvaliacaoId3 = av3.Id
        ' Term 3 works differently from terms 1 and 2. CT and MF start as the record's NotaValor.
        ' When the JSON parses, MT3 and MF are both set from the JSON's MF, even a blank one. With
        ' no parse, MT3 stays unset.
        aluno.CT = av3.NotaValor
        aluno.MF = av3.NotaValor
        If orig IsNot Nothing Then
          aluno.MT3 = ChangeFromDoubleToString(orig.MF)
          aluno.MFD = ChangeFromDoubleToString(orig.MFD)
          aluno.EXA = ChangeFromDoubleToString(orig.EXA)
          aluno.EXAR = ChangeFromDoubleToString(orig.EXAR)
          aluno.MF = ChangeFromDoubleToString(orig.MF)
        End If
      End If

      Return aluno
    End Function
  End Class
End Namespace
