' Saves and lists term grades for one class and subject through the V3 evaluations API, with one
' record per student, subject and term ("1", "2" or "3"). Each record keeps the term grade in
' NotaValor and the component marks as a JSON ActividadeParaAvaliacao in Actividade. The save
' methods write the ids that the API returns back onto the caller's rows, so a later save updates
' those records. The list methods read that JSON back into PorAlunoEPeriodos or
' AvaliacaoDisciplina rows. ListarComFaltas and GetDisciplinaAvaliar also add justified and
' unjustified absence counts for each term.
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports MilaLia.Avaliacoes.V3
Imports MilaLia.Core.Extensions
Imports TalroZo.MatriculaDTO
Imports MilaLia.Core.Extensions.Collections
Imports ServiceStack

Namespace Angola

    ''' <summary>
    ''' The three nested classes below are the type arguments given to AvaliacaoBase. Every override
    ''' here builds its own API instance, so no state is shared between calls.
    ''' </summary>
    Public Class Avaliacao2021
        Inherits AvaliacaoBase(Of PorAlunoEPeriodos, ActividadeParaAvaliacao, AvaliacaoDisciplina)

        ''' <summary>
        ''' Saves qualitative grades. A term is written only when its MT value exactly matches the
        ''' Valor of an entry in the school's list of grades for the matrix and year. The matched
        ''' entry supplies both the stored value and its description. No Actividade JSON is set on
        ''' these records.
        ''' </summary>
        Public Overrides Sub GravarQualitativo(turmaId As Integer, disciplinaId As Integer, grupoOpcaoDisciplinarId As Integer, professorId As Integer, avaliacoes As IEnumerable(Of PorAlunoEPeriodos), user As String, ip As String, idEscola As Integer, idMatriz As Integer, idAno As Integer)
            ' The save methods build the API with a context made from user and ip. The list
            ' methods pass an empty string instead.
            Dim api As New MilaLia.Avaliacoes.V3.API(EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 255), 2)
            Dim turma As New Turma(turmaId)
            Dim curService As New EnsinoBasico.CurriculosService
            ' Loaded once and reused for every student and term. Its entries are matched by Valor
            ' only.
            Dim listaQualitativa As List(Of DALDTOs.DTOTipoAvaliacao) = curService.DaListaNotasAvaliacaoPeloTipo(idEscola, idMatriz, idAno, False, True)

            For Each av As PorAlunoEPeriodos In avaliacoes
                Dim avaliacao As New MilaLia.Avaliacoes.V3.Avaliacao
                avaliacao.Aluno = av.AlunoId
                avaliacao.Ano = turma.Fk_Ano
                avaliacao.AnoLectivo = turma.AnoLectivo
                avaliacao.Disciplina = disciplinaId
                avaliacao.Turma = turmaId
                avaliacao.Professor = professorId
                avaliacao.Matricula = av.MatriculaId
                ' avl points to the same object as avaliacao, so each term overwrites the fields
                ' of the term before it. Momento and Id are set again every time so that each
                ' term's save targets its own record.
                Dim avl As MilaLia.Avaliacoes.V3.Avaliacao = avaliacao

                ' VB string comparison treats Nothing as equal to "", so both a null and an empty
                ' MT1 skip term 1.
                If av.MT1 <> "" Then
                    ' A value missing from the list is skipped silently, so that term keeps its
                    ' old record and AvaliacaoId1.
                    Dim nota As DALDTOs.DTOTipoAvaliacao = listaQualitativa.FirstOrDefault(Function(x As DALDTOs.DTOTipoAvaliacao) x.Valor = av.MT1)
                    If nota IsNot Nothing Then
                        avl.NotaValor = nota.Valor
                        avl.NotaDescricao = nota.Descricao
                        avl.Momento = "1"
                        avl.Id = av.AvaliacaoId1
                        ' The id the API returns replaces AvaliacaoId1, so the caller's row now
                        ' points at the saved record.
                        av.AvaliacaoId1 = api.GravarAvaliacao(avl)
                    End If
                End If

                If av.MT2 <> "" Then
                    Dim nota As DALDTOs.DTOTipoAvaliacao = listaQualitativa.FirstOrDefault(Function(x As DALDTOs.DTOTipoAvaliacao) x.Valor = av.MT2)
                    If nota IsNot Nothing Then
                        avl.NotaValor = nota.Valor
                        avl.NotaDescricao = nota.Descricao
                        avl.Momento = "2"
                        avl.Id = av.AvaliacaoId2
                        av.AvaliacaoId2 = api.GravarAvaliacao(avl)
                    End If
                End If

                If av.MT3 <> "" Then
                    Dim nota As DALDTOs.DTOTipoAvaliacao = listaQualitativa.FirstOrDefault(Function(x As DALDTOs.DTOTipoAvaliacao) x.Valor = av.MT3)
                    If nota IsNot Nothing Then
                        avl.NotaValor = nota.Valor
                        avl.NotaDescricao = nota.Descricao
                        avl.Momento = "3"
                        avl.Id = av.AvaliacaoId3
                        av.AvaliacaoId3 = api.GravarAvaliacao(avl)
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Saves all three terms for every student, blank ones included, on one reused Avaliacao
        ''' object. Each term gets its own Actividade JSON, Momento and Id before the save, and its
        ''' returned id is written back to the row.
        ''' </summary>
        Public Overrides Sub Gravar(turmaId As Integer, disciplinaId As Integer, grupoOpcaoDisciplinarId As Integer, professorId As Integer, avaliacoes As IEnumerable(Of PorAlunoEPeriodos), user As String, ip As String)
            Dim api As New MilaLia.Avaliacoes.V3.API(EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 255), 2)
            Dim turma As New Turma(turmaId)

            For Each av As PorAlunoEPeriodos In avaliacoes
                Dim avaliacao As New MilaLia.Avaliacoes.V3.Avaliacao
                avaliacao.Aluno = av.AlunoId
                avaliacao.Ano = turma.Fk_Ano
                avaliacao.AnoLectivo = turma.AnoLectivo
                avaliacao.Disciplina = disciplinaId
                avaliacao.Turma = turmaId
                avaliacao.Professor = professorId
                avaliacao.AplicacaoOrigem = 2
                ' Matricula is stored as a string here, while Listar compares Aluno against CStr
                ' of the student id.
                avaliacao.Matricula = av.MatriculaId.ToString()

                ' Terms 1 and 2 store only MAC, PP, PT and the group id in the JSON.
                ' ListarComFaltas later uses that group id to filter records.
                avaliacao.Actividade = (New ActividadeParaAvaliacao With {.MAC = av.MAC1,
                             .PP = av.PP1,
                             .PT = av.PT1,
                             .GrupoOpcaoDisciplinarId = grupoOpcaoDisciplinarId}).ToJson
                ' The raw MT text goes into both NotaValor and NotaDescricao. No lookup against a
                ' grade list is done, unlike GravarQualitativo.
                avaliacao.NotaValor = av.MT1
                avaliacao.NotaDescricao = av.MT1
                avaliacao.Momento = "1"
                avaliacao.Id = av.AvaliacaoId1
                av.AvaliacaoId1 = api.GravarAvaliacao(avaliacao)

                avaliacao.Actividade = (New ActividadeParaAvaliacao With {.MAC = av.MAC2,
                             .PP = av.PP2,
                             .PT = av.PT2,
                             .GrupoOpcaoDisciplinarId = grupoOpcaoDisciplinarId}).ToJson()
                avaliacao.NotaValor = av.MT2
                avaliacao.NotaDescricao = av.MT2
                avaliacao.Momento = "2"
                avaliacao.Id = av.AvaliacaoId2
                av.AvaliacaoId2 = api.GravarAvaliacao(avaliacao)

                ' Only the term 3 JSON carries the exam marks (EXA, EXAR) and the final marks MF
                ' and MFD, so the list methods read those fields from term 3 alone.
                avaliacao.Actividade = (New ActividadeParaAvaliacao With {.MAC = av.MAC3,
                             .PP = av.PP3,
                             .PT = av.PT3,
                                .EXA = av.EXA,
                                .EXAR = av.EXAR,
                             .MF = av.MF,
                             .MFD = av.MFD,
                             .GrupoOpcaoDisciplinarId = grupoOpcaoDisciplinarId}).ToJson()
                avaliacao.NotaValor = av.MT3
                avaliacao.NotaDescricao = av.MT3
                avaliacao.Momento = "3"
                avaliacao.Id = av.AvaliacaoId3
                av.AvaliacaoId3 = api.GravarAvaliacao(avaliacao)
            Next
        End Sub

        ''' <summary>
        ''' Builds one row per student enrolled in the subject, group, class and shift. Each row is
        ''' filled from that student's stored records for terms 1 to 3. Unlike ListarComFaltas,
        ''' records here are not filtered by group, and no absences are loaded.
        ''' </summary>
        Public Overrides Function Listar(turmaId As Integer, disciplinaId As Integer, grupoOpcaoDisciplinarId As Integer, turno As Integer) As List(Of PorAlunoEPeriodos)
            Dim toRet As New List(Of PorAlunoEPeriodos)
            Dim ms As New EnsinoBasico.MatriculaService
            ' Reading needs no user context, so an empty string is passed where the save methods
            ' pass the built context.
            Dim api As New MilaLia.Avaliacoes.V3.API("", 2)
            Dim avaliacoes As New List(Of MilaLia.Avaliacoes.V3.Avaliacao)

            ' The class and subject records are copied into a list once, and each student's filter
            ' below scans that list.
            For Each av As MilaLia.Avaliacoes.V3.Avaliacao In api.ListarAvaliacoesDaTurmaEDisciplina(turmaId, disciplinaId)
                avaliacoes.Add(av)
            Next

            Dim alunos As IEnumerable(Of MatriculaNaDisciplina) = ms.ListarAlunosMatriculadosNaDisciplina(disciplinaId, grupoOpcaoDisciplinarId, turmaId, turno)
            ' NEE/CEI flags are looked up in one call for all enrolment ids of the listed
            ' students.
            Dim dic = GetNEEOuCEI(alunos.Select(Function(x) x.PK_Matricula).ToList())
            For Each aluno In alunos
                Dim newA As New PorAlunoEPeriodos
                ' Aluno is held as a string, so the numeric student id is converted with CStr
                ' before the comparison.
                Dim alunoAvaliacoes As List(Of MilaLia.Avaliacoes.V3.Avaliacao) = avaliacoes.Where(Function(x) x.Aluno = CStr(aluno.FK_Aluno)).ToList()

                ' If a student has more than one record for a term, the first one in the API's
                ' order is used.
                Dim av1 As MilaLia.Avaliacoes.V3.Avaliacao = alunoAvaliacoes.FirstOrDefault(Function(x) x.Momento = "1")
                Dim av2 As MilaLia.Avaliacoes.V3.Avaliacao = alunoAvaliacoes.FirstOrDefault(Function(x) x.Momento = "2")
                Dim av3 As MilaLia.Avaliacoes.V3.Avaliacao = alunoAvaliacoes.FirstOrDefault(Function(x) x.Momento = "3")

                newA.AlunoId = aluno.FK_Aluno
                newA.MatriculaId = aluno.PK_Matricula
                newA.SetNomeAluno(aluno.Aluno)
                newA.SetNumeroOrdem(aluno.Ordem)
                newA.SetProcesso(aluno.Processo)
                newA.SetSituacaoMatriculaId(aluno.FK_SituacaoMatricula)
                newA.SetSituacaoMatricula(aluno.SituacaoMatricula)
                newA.SetDataSituacaoMatricula(aluno.DataSituacaoMatricula)
                newA.SetSituacaoDisciplinaId(aluno.FK_SituacaoDisciplina)
                newA.SetSituacaoDisciplina(aluno.SituacaoDisciplina)
                newA.SetDataSituacaoDisciplina(aluno.DataSituacaoDisciplina)
                newA.SetTurno(turno)
                ' An enrolment missing from the dictionary gets False.
                newA.CEIOuNEE = dic.Try(aluno.PK_Matricula, False)

                If av1 IsNot Nothing Then
                    ' The term grade and id are always copied. The component marks are filled only
                    ' when the JSON yields an object.
                    Dim actParsed As ActividadeParaAvaliacao = av1.Actividade.FromJson(Of ActividadeParaAvaliacao)()
                    newA.MT1 = av1.NotaValor
                    newA.AvaliacaoId1 = av1.Id
                    If actParsed IsNot Nothing Then
                        newA.MAC1 = ChangeFromDoubleToString(actParsed.MAC)
                        newA.PP1 = ChangeFromDoubleToString(actParsed.PP)
                        newA.PT1 = ChangeFromDoubleToString(actParsed.PT)
                    End If
                End If

                If av2 IsNot Nothing Then
                    Dim actParsed As ActividadeParaAvaliacao = av2.Actividade.FromJson(Of ActividadeParaAvaliacao)()
                    newA.MT2 = av2.NotaValor
                    newA.AvaliacaoId2 = av2.Id
                    If actParsed IsNot Nothing Then
                        newA.MAC2 = ChangeFromDoubleToString(actParsed.MAC)
                        newA.PP2 = ChangeFromDoubleToString(actParsed.PP)
                        newA.PT2 = ChangeFromDoubleToString(actParsed.PT)
                    End If
                End If

                If av3 IsNot Nothing Then
                    Dim actParsed As ActividadeParaAvaliacao = av3.Actividade.FromJson(Of ActividadeParaAvaliacao)()
                    newA.AvaliacaoId3 = av3.Id
                    newA.MT3 = av3.NotaValor
                    If actParsed IsNot Nothing Then
                        newA.MAC3 = ChangeFromDoubleToString(actParsed.MAC)
                        newA.PP3 = ChangeFromDoubleToString(actParsed.PP)
                        newA.PT3 = ChangeFromDoubleToString(actParsed.PT)
                        newA.MFD = ChangeFromDoubleToString(actParsed.MFD)
                        newA.EXA = ChangeFromDoubleToString(actParsed.EXA)
                        newA.EXAR = ChangeFromDoubleToString(actParsed.EXAR)
                        ' A blank MF is passed on as it is. Any other MF is parsed with CDbl under
                        ' the current culture and rounded to a whole number, with halves rounded
                        ' away from zero: 9.5 becomes 10, 9.4 becomes 9, and 10.5 becomes 11. Text
                        ' that CDbl cannot parse throws.
                        Dim mfFormatada As String = If(String.IsNullOrWhiteSpace(actParsed.MF), actParsed.MF, Math.Round(CDbl(actParsed.MF), 0, MidpointRounding.AwayFromZero).ToString())
                        newA.MF = ChangeFromDoubleToString(mfFormatada)
                    End If
                End If

                toRet.Add(newA)
            Next

            Return toRet
        End Function

        ''' <summary>
        ''' Same rows as Listar, plus justified (FJ) and unjustified (FI) absence counts for each
        ''' term. Only records whose Actividade JSON parses and names the requested group are used.
        ''' </summary>
        Public Overrides Function ListarComFaltas(turmaId As Integer, disciplinaId As Integer, grupoOpcaoDisciplinarId As Integer, turno As Integer) As List(Of PorAlunoEPeriodos)
            Dim toRet As New List(Of PorAlunoEPeriodos)
            Dim ms As New EnsinoBasico.MatriculaService
            Dim api As New MilaLia.Avaliacoes.V3.API("", 2)
            Dim avaliacoes As New List(Of MilaLia.Avaliacoes.V3.Avaliacao)

            For Each av As MilaLia.Avaliacoes.V3.Avaliacao In api.ListarAvaliacoesDaTurmaEDisciplina(turmaId, disciplinaId)
                ' Records with an empty Actividade, JSON that yields no object, or another
                ' GrupoOpcaoDisciplinarId are dropped. Students whose records are all dropped
                ' still get a row, but with no grades.
                If av.Actividade.NullOrEmpty() Then
                    Continue For
                End If
                Dim parsed As ActividadeParaAvaliacao = av.Actividade.FromJson(Of ActividadeParaAvaliacao)()

                If parsed Is Nothing Then
                    Continue For
                End If

                If parsed.GrupoOpcaoDisciplinarId <> grupoOpcaoDisciplinarId Then
                    Continue For
                End If

                avaliacoes.Add(av)
            Next

            Dim turma As New Turma(turmaId)
            ' The school year is loaded by its Ano column, using the class's AnoLectivo value. Its
            ' P1 to P3 start and end dates bound the absence queries below.
            Dim ano As New AnoLectivo(AnoLectivo.Columns.Ano, turma.AnoLectivo)
            Dim alunosTurma = (New MatriculaCollection().Where(GalmelioDal.DALENSINOBASICO.Matricula.Columns.Fk_Turma, turmaId)).Load()
            ' Absences are fetched for every enrolment in the class, not only for the students in
            ' the subject. The Select calls below pick each student's rows out of the result.
            Dim ids As List(Of Integer) = alunosTurma.Select(Function(x) x.Pk_Matricula).Distinct().ToList
            ' Apart from the subject and group ids, every argument here is zero, empty or False.
            Dim des As New DALDTOs.DTODisciplinasTurma(disciplinaId, 0, 0, 0, grupoOpcaoDisciplinarId, "", "", 0, "", 0, 0, 0, False, "", 0, False, 0, 0)
            Dim fs As New EnsinoSecundario.FaltasService()
            ' One query per term, each with that term's dates and the term number (1, 2 or 3). The
            ' three tables are filtered per student in the loop below.
            Dim dt1 = fs.DaListaNumeroFaltasPorPeriodoSecundario(ids, ano.P1DataInicio, ano.P1DataFim, New List(Of DALDTOs.DTODisciplinasTurma) From {des}, 1, turmaId, False)
            Dim dt2 = fs.DaListaNumeroFaltasPorPeriodoSecundario(ids, ano.P2DataInicio, ano.P2DataFim, New List(Of DALDTOs.DTODisciplinasTurma) From {des}, 2, turmaId, False)
            Dim dt3 = fs.DaListaNumeroFaltasPorPeriodoSecundario(ids, ano.P3DataInicio, ano.P3DataFim, New List(Of DALDTOs.DTODisciplinasTurma) From {des}, 3, turmaId, False)

            ' Unlike Listar, the NEE/CEI lookup covers every enrolment in the class.
            Dim dic = GetNEEOuCEI(ids)

            For Each aluno As MatriculaNaDisciplina In ms.ListarAlunosMatriculadosNaDisciplina(disciplinaId, grupoOpcaoDisciplinarId, turmaId, turno)
                Dim newA As New PorAlunoEPeriodos
                Dim alunoAvaliacoes As IEnumerable(Of MilaLia.Avaliacoes.V3.Avaliacao) = avaliacoes.Where(Function(x) x.Aluno = CStr(aluno.FK_Aluno))

                ' Absence type 4 goes to FJ, and types 1 and 3 go to FI. FJ reads the first matching
                ' row's Faltas and FI adds up the Faltas of its rows, with 0 as the fallback passed
                ' to DataRows.Try. FJ and FI stay unset when no row matches.
                Dim fj1 As DataRow() = dt1.Select("Fk_Matricula = " & aluno.PK_Matricula & " AND Fk_TipoFalta = 4")
                Dim fj2 As DataRow() = dt2.Select("Fk_Matricula = " & aluno.PK_Matricula & " AND Fk_TipoFalta = 4")
                Dim fj3 As DataRow() = dt3.Select("Fk_Matricula = " & aluno.PK_Matricula & " AND Fk_TipoFalta = 4")

                Dim fi1 As DataRow() = dt1.Select("Fk_Matricula = " & aluno.PK_Matricula & " AND Fk_TipoFalta IN (1, 3)")
                Dim fi2 As DataRow() = dt2.Select("Fk_Matricula = " & aluno.PK_Matricula & " AND Fk_TipoFalta IN (1, 3)")
                Dim fi3 As DataRow() = dt3.Select("Fk_Matricula = " & aluno.PK_Matricula & " AND Fk_TipoFalta IN (1, 3)")

                If fj1.Length > 0 Then
                    newA.FJ1 = DataRows.Try(fj1.FirstOrDefault, "Faltas", 0)
                End If

                If fj2.Length > 0 Then
                    newA.FJ2 = DataRows.Try(fj2.FirstOrDefault, "Faltas", 0)
                End If

                If fj3.Length > 0 Then
                    newA.FJ3 = DataRows.Try(fj3.FirstOrDefault, "Faltas", 0)
                End If

                If fi1.Length > 0 Then
                    newA.FI1 = fi1.Sum(Function(r) DataRows.Try(r, "Faltas", 0))
                End If

                If fi2.Length > 0 Then
                    newA.FI2 = fi2.Sum(Function(r) DataRows.Try(r, "Faltas", 0))
                End If

                If fi3.Length > 0 Then
                    newA.FI3 = fi3.Sum(Function(r) DataRows.Try(r, "Faltas", 0))
                End If

                ' From here on the row is filled as in Listar, including the MF rounding on term
                ' 3.
                Dim av1 As MilaLia.Avaliacoes.V3.Avaliacao = alunoAvaliacoes.FirstOrDefault(Function(x) x.Momento = "1")
                Dim av2 As MilaLia.Avaliacoes.V3.Avaliacao = alunoAvaliacoes.FirstOrDefault(Function(x) x.Momento = "2")
                Dim av3 As MilaLia.Avaliacoes.V3.Avaliacao = alunoAvaliacoes.FirstOrDefault(Function(x) x.Momento = "3")

                newA.AlunoId = aluno.FK_Aluno
                newA.MatriculaId = aluno.PK_Matricula
                newA.SetNomeAluno(aluno.Aluno)
                newA.SetNumeroOrdem(aluno.Ordem)
                newA.SetProcesso(aluno.Processo)
                newA.SetSituacaoMatriculaId(aluno.FK_SituacaoMatricula)
                newA.SetSituacaoMatricula(aluno.SituacaoMatricula)
                newA.SetDataSituacaoMatricula(aluno.DataSituacaoMatricula)
                newA.SetSituacaoDisciplinaId(aluno.FK_SituacaoDisciplina)
                newA.SetSituacaoDisciplina(aluno.SituacaoDisciplina)
                newA.SetDataSituacaoDisciplina(aluno.DataSituacaoDisciplina)
                newA.SetTurno(turno)
                newA.CEIOuNEE = dic.Try(aluno.PK_Matricula, False)

                If av1 IsNot Nothing Then
                    Dim actParsed As ActividadeParaAvaliacao = av1.Actividade.FromJson(Of ActividadeParaAvaliacao)()
                    newA.AvaliacaoId1 = av1.Id
                    newA.MT1 = av1.NotaValor
                    If actParsed IsNot Nothing Then
                        newA.MAC1 = ChangeFromDoubleToString(actParsed.MAC)
                        newA.PP1 = ChangeFromDoubleToString(actParsed.PP)
                        newA.PT1 = ChangeFromDoubleToString(actParsed.PT)
                    End If
                End If

                If av2 IsNot Nothing Then
                    Dim actParsed As ActividadeParaAvaliacao = av2.Actividade.FromJson(Of ActividadeParaAvaliacao)()
                    newA.AvaliacaoId2 = av2.Id
                    newA.MT2 = av2.NotaValor
                    If actParsed IsNot Nothing Then
                        newA.MAC2 = ChangeFromDoubleToString(actParsed.MAC)
                        newA.PP2 = ChangeFromDoubleToString(actParsed.PP)
                        newA.PT2 = ChangeFromDoubleToString(actParsed.PT)
                    End If
                End If

                If av3 IsNot Nothing Then
                    Dim actParsed As ActividadeParaAvaliacao = av3.Actividade.FromJson(Of ActividadeParaAvaliacao)()
                    newA.AvaliacaoId3 = av3.Id
                    newA.MT3 = av3.NotaValor
                    If actParsed IsNot Nothing Then
                        newA.MAC3 = ChangeFromDoubleToString(actParsed.MAC)
                        newA.PP3 = ChangeFromDoubleToString(actParsed.PP)
                        newA.PT3 = ChangeFromDoubleToString(actParsed.PT)
                        newA.MFD = ChangeFromDoubleToString(actParsed.MFD)
                        newA.EXA = ChangeFromDoubleToString(actParsed.EXA)
                        newA.EXAR = ChangeFromDoubleToString(actParsed.EXAR)
                        Dim mfFormatada As String = If(String.IsNullOrWhiteSpace(actParsed.MF), actParsed.MF, Math.Round(CDbl(actParsed.MF), 0, MidpointRounding.AwayFromZero).ToString())
                        newA.MF = ChangeFromDoubleToString(mfFormatada)
                    End If
                End If

                toRet.Add(newA)
            Next

            Return toRet
        End Function

        ''' <summary>
        ''' Returns one row per subject for a single enrolment and term. It reads every record of
        ''' the student in that enrolment's class whose Momento equals the term number as text. For
        ''' example, periodo 2 matches Momento "2".
        ''' </summary>
        Public Overrides Function ListarAvaliacaoMatricula(matriculaId As Integer, periodo As Integer) As List(Of AvaliacaoDisciplina)
            Dim toRet As New List(Of AvaliacaoDisciplina)
            Dim api As New MilaLia.Avaliacoes.V3.API("", 2)
            Dim matricula As New GalmelioDal.DALENSINOBASICO.Matricula(matriculaId)
            Dim avaliacoes As IEnumerable(Of MilaLia.Avaliacoes.V3.Avaliacao) = api.ListarAvaliacoesDoAlunoETurma(matricula.Fk_Aluno, matricula.Fk_Turma)
            For Each av In avaliacoes.Where(Function(x) x.Momento = CStr(periodo))
                Dim parsed As ActividadeParaAvaliacao = av.Actividade.FromJson(Of ActividadeParaAvaliacao)()
                ' Records whose Actividade yields no object are left out entirely, including their
                ' grade.
                If parsed Is Nothing Then
                    Continue For
                End If

                ' MAC, PP and PT go through ChangeFromDoubleToString. MFD, EXA, EXAR and MF are
                ' copied as they are stored, with no rounding.
                toRet.Add(New AvaliacaoDisciplina With {.MAC = ChangeFromDoubleToString(parsed.MAC),
                                                        .PP = ChangeFromDoubleToString(parsed.PP),
                                                        .PT = ChangeFromDoubleToString(parsed.PT),
                                                        .MT = av.NotaValor,
                                                        .DisciplinaId = CInt(av.Disciplina),
                                                        .GrupoOpcaoDisciplinarId = parsed.GrupoOpcaoDisciplinarId,
                                                        .Id = av.Id,
                                                        .MFD = parsed.MFD,
                                                        .EXA = parsed.EXA,
                                                        .EXAR = parsed.EXAR,
                                                        .MF = parsed.MF})
            Next
            Return toRet
        End Function

        ''' <summary>
        ''' Saves one record per AvaliacaoDisciplina for one enrolment and term. Student, class and
        ''' enrolment come from the Matricula row, and the school year comes from its class.
        ''' </summary>
        Public Overrides Sub GravarAvaliacaoMatricula(matriculaId As Integer, periodo As Integer, professorId As Integer, notas As List(Of AvaliacaoDisciplina), user As String, ip As String)
            Dim api As New MilaLia.Avaliacoes.V3.API(EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 255), 2)
            Dim matricula As New GalmelioDal.DALENSINOBASICO.Matricula(matriculaId)
            Dim turma As New Turma(matricula.Fk_Turma)
            For Each n As AvaliacaoDisciplina In notas

                ' A new Avaliacao is made for each subject, so no field carries over from one
                ' subject to the next, unlike the reused object in Gravar.
                Dim av As New MilaLia.Avaliacoes.V3.Avaliacao
                ' The activity JSON built here carries MAC, PP, PT, MF and the exam fields.
                av.Actividade = New ActividadeParaAvaliacao With {.GrupoOpcaoDisciplinarId = n.GrupoOpcaoDisciplinarId,
                                                                 .MAC = n.MAC,
                                                                 .PP = n.PP,
                                                                 .PT = n.PT,
                                                                 .MF = n.MF,
                                                                 .MFD = n.MFD,
                                                                 .EXA = n.EXA,
                                                                 .EXAR = n.EXAR}.ToJson
                av.Aluno = matricula.Fk_Aluno
                ' Ano is taken from the enrolment's Fk_Nivel. Gravar takes it from the class's
                ' Fk_Ano.
                av.Ano = matricula.Fk_Nivel
                av.AnoLectivo = turma.AnoLectivo
                av.Disciplina = n.DisciplinaId
                ' When n.Id is set, the save targets that existing record.
                av.Id = n.Id
                av.Momento = periodo
                av.NotaDescricao = n.MT
                av.NotaValor = n.MT
                av.Professor = professorId
                av.Turma = matricula.Fk_Turma
                av.AplicacaoOrigem = 2
                av.Matricula = matricula.Pk_Matricula.ToString()
                api.GravarAvaliacao(av)
                ' n.Id is set from av.Id after the save. The value that GravarAvaliacao returns is
                ' not used here.
                n.Id = av.Id
            Next
        End Sub

        ''' <summary>
        ''' Builds one subject line for a student from three records fetched beforehand and three
        ''' absence tables, one per term. Absences are counted the same way as in ListarComFaltas.
        ''' Any of av1 to av3 may be Nothing, and that term then keeps only its absences.
        ''' </summary>
        Public Overrides Function GetDisciplinaAvaliar(av1 As MilaLia.Avaliacoes.V3.Avaliacao, av2 As MilaLia.Avaliacoes.V3.Avaliacao, av3 As MilaLia.Avaliacoes.V3.Avaliacao, dtFaltas1 As DataTable, dtFaltas2 As DataTable, dtFaltas3 As DataTable, idMatricula As Integer, idDisciplina As Integer, idGrupo As Integer, disciplina As String, componente As String) As DisciplinaAvaliar
            Dim da As New DisciplinaAvaliar With {.DisciplinaId = idDisciplina, .GrupoId = idGrupo, .Disciplina = disciplina, .Componente = componente}

            Dim fj1 As DataRow() = dtFaltas1.Select("Fk_Matricula = " & idMatricula & " AND Fk_TipoFalta = 4")
            Dim fi1 As DataRow() = dtFaltas1.Select("Fk_Matricula = " & idMatricula & " AND Fk_TipoFalta IN (1, 3)")
            If fj1.Count > 0 Then
                da.FJ1 = DataRows.Try(fj1.FirstOrDefault, "Faltas", 0)
            End If
            If fi1.Count > 0 Then
                da.FI1 = fi1.Sum(Function(r) DataRows.Try(r, "Faltas", 0))
            End If
            If av1 IsNot Nothing Then
                Dim actAv1 As ActividadeParaAvaliacao = av1.Actividade.FromJson(Of ActividadeParaAvaliacao)()
                da.AvaliacaoId1 = av1.Id
                da.MT1 = av1.NotaValor
                If actAv1 IsNot Nothing Then
                    ' Only PP is taken from the activity for terms 1 and 2. MAC and PT are not
                    ' copied onto the line.
                    da.PP1 = ChangeFromDoubleToString(actAv1.PP)
                    ' When the activity JSON parses and its MF is not blank, MT1 is replaced by
                    ' that MF. Otherwise the bare NotaValor remains.
                    If Not String.IsNullOrWhiteSpace(actAv1.MF) Then da.MT1 = ChangeFromDoubleToString(actAv1.MF)
                End If
            End If

            Dim fj2 As DataRow() = dtFaltas2.Select("Fk_Matricula = " & idMatricula & " AND Fk_TipoFalta = 4")
            Dim fi2 As DataRow() = dtFaltas2.Select("Fk_Matricula = " & idMatricula & " AND Fk_TipoFalta IN (1, 3)")
            If fj2.Count > 0 Then
                da.FJ2 = DataRows.Try(fj2.FirstOrDefault, "Faltas", 0)
            End If
            If fi2.Count > 0 Then
                da.FI2 = fi2.Sum(Function(r) DataRows.Try(r, "Faltas", 0))
            End If
            If av2 IsNot Nothing Then
                Dim actAv2 As ActividadeParaAvaliacao = av2.Actividade.FromJson(Of ActividadeParaAvaliacao)()
                da.AvaliacaoId2 = av2.Id
                da.MT2 = av2.NotaValor
                If actAv2 IsNot Nothing Then
                    da.PP2 = ChangeFromDoubleToString(actAv2.PP)
                    ' As for term 1, the activity's MF takes the place of NotaValor when the JSON
                    ' parses and that MF is not blank.
                    If Not String.IsNullOrWhiteSpace(actAv2.MF) Then da.MT2 = ChangeFromDoubleToString(actAv2.MF)
                End If
            End If

            Dim fj3 As DataRow() = dtFaltas3.Select("Fk_Matricula = " & idMatricula & " AND Fk_TipoFalta = 4")
            Dim fi3 As DataRow() = dtFaltas3.Select("Fk_Matricula = " & idMatricula & " AND Fk_TipoFalta IN (1, 3)")
            If fj3.Count > 0 Then
                da.FJ3 = DataRows.Try(fj3.FirstOrDefault, "Faltas", 0)
            End If
            If fi3.Count > 0 Then
                da.FI3 = fi3.Sum(Function(r) DataRows.Try(r, "Faltas", 0))
            End If
            If av3 IsNot Nothing Then
                Dim actAv3 As ActividadeParaAvaliacao = av3.Actividade.FromJson(Of ActividadeParaAvaliacao)()
                da.AvaliacaoId3 = av3.Id
                ' CT and MF start as the term 3 NotaValor. When the JSON yields an object, MF is
                ' replaced by the activity's MF, and MT3 is set from that same MF. Otherwise CT
                ' and MF keep NotaValor and MT3 stays unset.
                da.CT = av3.NotaValor
                da.MF = av3.NotaValor
                If actAv3 IsNot Nothing Then
                    da.PP3 = ChangeFromDoubleToString(actAv3.PP)
                    da.MT3 = ChangeFromDoubleToString(actAv3.MF)
                    da.MFD = ChangeFromDoubleToString(actAv3.MFD)
                    da.EXA = ChangeFromDoubleToString(actAv3.EXA)
                    da.EXAR = ChangeFromDoubleToString(actAv3.EXAR)
                    da.MF = ChangeFromDoubleToString(actAv3.MF)
                End If
            End If

            Return da
        End Function

        ''' <summary>
        ''' One row per student, with the written and term marks for terms 1 to 3 plus the final and
        ''' exam marks, which exist only once because they are stored with term 3.
        ''' </summary>
        Public Class PorAlunoEPeriodos
            Inherits PorAlunoEPeriodosBase

            Public Property PP1 As String
            Public Property PT1 As String
            Public Property MT1 As String
            Public Property PP2 As String
            Public Property PT2 As String
            Public Property MT2 As String
            Public Property PP3 As String
            Public Property PT3 As String
            Public Property MT3 As String
            Public Property MFD As String
            Public Property EXA As String
            Public Property EXAR As String
            Public Property MF As String

            ''' <summary>
            ''' Returns the PP mark of term 1, 2 or 3. Any other number gives "", so GetPP(0) and
            ''' GetPP(4) both return "".
            ''' </summary>
            Public Function GetPP(periodo As Integer) As String
                If periodo = 1 Then
                    Return PP1
                ElseIf periodo = 2 Then
                    Return PP2
                ElseIf periodo = 3 Then
                    Return PP3
                End If
                Return ""
            End Function

            ''' <summary>
            ''' Returns the PT mark of the given term in the same way as GetPP, with "" for any term
            ''' outside 1 to 3.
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
        ''' Holds the shape of the JSON stored in each record's Actividade. Every property starts as
        ''' an empty string when an instance is created, so a freshly built object serializes ""
        ''' rather than null for any mark that was not set.
        ''' </summary>
        Public Class ActividadeParaAvaliacao : Inherits ActividadeParaAvaliacaoBase
            Public Property PP As String = ""
            Public Property PT As String = ""
            Public Property MFD As String = ""
            Public Property EXA As String = ""
            Public Property EXAR As String = ""
            Public Property MF As String = ""
        End Class

        ''' <summary>
        ''' One subject's grades for a single enrolment and term, as read and written by
        ''' ListarAvaliacaoMatricula and GravarAvaliacaoMatricula. Its properties have no defaults
        ''' and stay Nothing until they are assigned.
        ''' </summary>
        Public Class AvaliacaoDisciplina : Inherits AvaliacaoDisciplinaBase
            Public Property PP As String
            Public Property PT As String
            Public Property MT As String
            Public Property MFD As String
            Public Property EXA As String
            Public Property EXAR As String
            Public Property MF As String
        End Class

    End Class

End Namespace
