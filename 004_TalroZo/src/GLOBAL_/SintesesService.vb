Imports InovarDal.IdentOrmModel
Imports MilaLia.Core.Extensions.Collections
Imports TalroZo.DALDTOs
Imports TalroZo.EnsinoBasico
Imports TalroZo.Profissional
Imports TalroZo.Semestres
Imports TalroZo.SemestresProfissional

Namespace GLOBAL_
Public Class SintesesService

   ''' <summary>
   ''' Row passed from the Da methods to the callers and back into the Save methods. The
   ''' basic-education methods fill only Sintese, while the vocational discipline methods fill the
   ''' three text fields and IdLinhaMatricula instead. IdTurma is set only by
   ''' DaSintesesGlobaisProfissional.
   ''' </summary>
   Public Class SinteseAluno
      Property IdAluno As Integer
      Property IdMatricula As Integer
      Property IdLinhaMatricula As Integer
      Property IdTurma As Integer
      Property NumOrdem As Integer
      Property Processo As Integer
      Property Nome As String
      ''' <summary>
      ''' Key of the stored record the text was read from, or 0 when none was found; the vocational
      ''' Save methods pass it back so an existing record can be updated.
      ''' </summary>
      Property IdSintese As Integer

      Property Sintese As String

      Property DificuldadesEvidenciadas As String
      Property EstrategiasDeRemediacao As String
      Property Observacoes As String
   End Class

#Region "ENSINO BASICO"

#Region "GLOBAL"

   ''' <summary>
   ''' Dá a lista de sínteses globais ANO (semestres e anual) e INTERCALARES (semestres e anual)
   ''' </summary>
   Public Shared Function DaSintesesGlobais(alunos As List(Of DTOAlunoDaTurmaEDisciplina), isSemestre As Boolean,
                                            isIntercalar As Boolean, momento As OrganizacaoPeriodo) As List(Of SinteseAluno)
      ' The result is never Nothing: a Nothing input gives an empty list.
      Dim alunosSintese As New List(Of SinteseAluno)

      If alunos Is Nothing Then Return alunosSintese

      Dim _profService As New EnsinoBasico.ProfessorService

      For Each alunoNaTurma As DTOAlunoDaTurmaEDisciplina In alunos

         ' Only enrolment situations 1, 6 and 8 produce a row, so the result can be shorter than
         ' the input.
         If Not alunoNaTurma.FK_Situacao.IsIn(1, 6, 8) Then Continue For

         Dim strSintese As String = ""

         ' Only the annual intercalar case is keyed by PeriodoClassico. Every other combination,
         ' including semester intercalar (isSemestre=True, isIntercalar=True), reads by
         ' momento.Id.
         If Not isSemestre AndAlso isIntercalar Then
            Dim sintese = _profService.DaEquipaPedagogicaSintesesIntercalar(alunoNaTurma.FK_Matricula, momento.PeriodoClassico)
            ' A missing record gives an empty Sintese rather than Nothing, in both branches.
            strSintese = If(sintese IsNot Nothing, sintese.ApreciacaoGlobal, "")
         Else
            Dim sintese = _profService.DaEquipaPedagogicaSinteses(alunoNaTurma.FK_Matricula, momento.Id)
            strSintese = If(sintese IsNot Nothing, sintese.ApreciacaoGlobal, "")
         End If

         alunosSintese.Add(New SinteseAluno With {.IdAluno = alunoNaTurma.PK_Aluno, .IdMatricula = alunoNaTurma.FK_Matricula,
                                                      .Nome = alunoNaTurma.NomeAluno, .NumOrdem = alunoNaTurma.Ordem,
                                                      .Processo = alunoNaTurma.Processo, .Sintese = strSintese})

      Next

      Return alunosSintese
   End Function

   ''' <summary>
   ''' Writes each row's Sintese back with the same flag logic as DaSintesesGlobais. The annual
   ''' intercalar case is the only one that uses the intercalar writer, and that writer takes no ip.
   ''' </summary>
   Public Shared Sub SaveSintesesGlobais(alunosSinteses As List(Of SinteseAluno), isSemestres As Boolean,
                                         isIntercalar As Boolean, momento As OrganizacaoPeriodo,
                                         user As String, ip As String)
      Dim _profService As New EnsinoBasico.ProfessorService
      Dim periodoAtual = momento.PeriodoClassico

      If isSemestres Then
         ' Semester texts are always written under momento.Id first.
         alunosSinteses.ForEach(Sub(i) _profService.GravaDadosEquipaPedagogica(i.IdMatricula, momento.Id,
                                                                   i.Sintese, True, "", user, ip))
         ' For a non-intercalar semester with PeriodoClassico, for example 2, the same text is
         ' written a second time under period 2. Intercalar semesters, or a PeriodoClassico of 0,
         ' stop after the first write.
         If isIntercalar OrElse periodoAtual = 0 Then Exit Sub

         alunosSinteses.ForEach(Sub(i) _profService.GravaDadosEquipaPedagogica(i.IdMatricula, periodoAtual,
                                                                   i.Sintese, True, "", user, ip))
      Else
         If isIntercalar Then
            alunosSinteses.ForEach(Sub(i) _profService.GravaDadosEquipaPedagogicaIntercalar(i.IdMatricula, periodoAtual,
                                                                   i.Sintese, True, "", user))
         Else
            ' Annual non-intercalar texts go to momento.Id, matching the read in
            ' DaSintesesGlobais.
            alunosSinteses.ForEach(Sub(i) _profService.GravaDadosEquipaPedagogica(i.IdMatricula, momento.Id,
                                                                   i.Sintese, True, "", user, ip))
         End If
      End If
   End Sub

#End Region

#Region "DISCIPLINAS"

   ''' <summary>
   ''' Dá lista de sinteses TEXTUAL disciplinas ANO (semestres e anual) e INTERCALARES (semestres e anual)
   ''' </summary>
   Public Shared Function DaSintesesDisciplinas(alunos As List(Of DTOAlunoDaTurmaEDisciplina), idDisciplina As Integer,
                                                idTipoDisciplina As Integer, idGrupoOpcaoDisciplinar As Integer,
                                                anoLetivo As Integer, isSemestres As Boolean, isIntercalar As Boolean,
                                                momento As OrganizacaoPeriodo) As List(Of SinteseAluno)
      Dim alunosSintese As New List(Of SinteseAluno)
      If alunos Is Nothing Then Return alunosSintese


      Dim _matriculasService As New EnsinoBasico.MatriculasNovoLayoutService

      For Each alunoNaTurma As DTOAlunoDaTurmaEDisciplina In alunos

         ' A row needs both a discipline situation of 1 or 8 and an enrolment situation of 1, 6 or
         ' 8; failing either check skips the student.
         If Not New Integer() {1, 8}.Contains(alunoNaTurma.FK_SituacaoDisciplina) Then Continue For
         If Not alunoNaTurma.FK_Situacao.IsIn(1, 6, 8) Then Continue For

         Dim strSintese As String = ""

         If isSemestres Then
            ' The semester text is looked up by a one-element list holding momento.Id, and the
            ' first returned entry's Value is used, or "" when nothing comes back.
            Dim _repo = AvaliacaoSintesesService.GetSintesesDescritivaByMomentos(alunoNaTurma.FK_Matricula, idDisciplina,
                                                                           New List(Of Integer) From {momento.Id}, idGrupoOpcaoDisciplinar,
                                                                           idTipoDisciplina, anoLetivo)
            strSintese = If((_repo IsNot Nothing AndAlso _repo.Count > 0), _repo.FirstOrDefault.Value, "")
         Else
            If isIntercalar Then
               ' The annual branches read by PeriodoClassico and take the text from Item2 of the
               ' returned tuple.
               strSintese = _matriculasService.DaSinteseDescritivaAlunoIntercalar(alunoNaTurma.FK_Matricula, idDisciplina,
                                                                    momento.PeriodoClassico, idGrupoOpcaoDisciplinar).Item2
            Else
               Dim _repo = _matriculasService.DaSinteseDescritivaAluno(alunoNaTurma.FK_Matricula, idDisciplina,
                                                                    momento.PeriodoClassico, idGrupoOpcaoDisciplinar)
               ' A Nothing tuple or Nothing text becomes "".
               strSintese = If((_repo IsNot Nothing AndAlso _repo.Item2 IsNot Nothing), _repo.Item2, "")
            End If

         End If

         alunosSintese.Add(New SinteseAluno With {.IdAluno = alunoNaTurma.PK_Aluno, .IdMatricula = alunoNaTurma.FK_Matricula,
                                                 .Nome = alunoNaTurma.NomeAluno, .NumOrdem = alunoNaTurma.Ordem,
                                                 .Processo = alunoNaTurma.Processo, .Sintese = strSintese})

      Next
      Return alunosSintese
   End Function

   ''' <summary>
   ''' Guarda Síntese TEXTUAL das disciplinas de tipo ANO (semestres e anual) e INTERCALARES (semestres e anual)
   ''' </summary>
   Public Shared Sub SaveSintesesDisciplinas(alunosSinteses As List(Of SinteseAluno), idDisciplina As Integer,
                                             idTipoDisciplina As Integer, idGrupoOpcaoDisciplinar As Integer,
                                             anoLetivo As Integer, isSemestres As Boolean, isIntercalar As Boolean,
                                             momento As OrganizacaoPeriodo, user As String, ip As String)
      ' Semester texts are saved by momento.Id through the same service they were read from. Exit
      ' Sub means the MatriculasNovoLayoutService is built only for the annual cases.
      If isSemestres Then
         alunosSinteses.ForEach(Sub(i) AvaliacaoSintesesService.SaveSintesesDescritiva(i.IdMatricula, idDisciplina,
                                                      momento.Id, idGrupoOpcaoDisciplinar, idTipoDisciplina,
                                                      anoLetivo, i.Sintese, user, ip))
         Exit Sub
      End If

      Dim _matriculasService As New EnsinoBasico.MatriculasNovoLayoutService

      If isIntercalar Then
         ' The intercalar writer takes the text as its first argument and no ip, unlike the
         ' non-intercalar writer below.
         alunosSinteses.ForEach(Sub(i) _matriculasService.GravaSinteseAlunoIntercalar(i.Sintese, i.IdMatricula, idDisciplina,
                                                                               momento.PeriodoClassico, user, idGrupoOpcaoDisciplinar))
      Else
         alunosSinteses.ForEach(Sub(i) _matriculasService.GravaSinteseAluno(i.Sintese, i.IdMatricula, idDisciplina,
                                                                   momento.PeriodoClassico, user, idGrupoOpcaoDisciplinar, ip))
      End If

   End Sub

#End Region

#End Region

#Region "PROFISSIONAL"

#Region "GLOBAL"

   ''' <summary>
   ''' Dá lista de sínteses globais profissionais (semestres e anual; intecalar ou não)
   ''' </summary>
   Public Shared Function DaSintesesGlobaisProfissional(alunos As List(Of BriteRix.DALDTOs.DTOAlunosDaDisciplinaDoProfessor),
                                                        idEscola As Integer, idTurma As Integer, isIntercalar As Boolean,
                                                        idMomentoIntercalar As String, momento As OrganizacaoPeriodo) As List(Of SinteseAluno)

      Dim alunosSintese As New List(Of SinteseAluno)
      If alunos Is Nothing Then Return alunosSintese

      ' The caller's DTOs are changed in place: any student whose enrolment check against idTurma
      ' fails has Situacao cleared, so the RemoveAll below drops them. The check makes one service
      ' call per student.
      alunos.ForEach(Sub(x)
                        Dim controlo = New BriteRix.DAL.MatriculaService().VerificaAlunoMatriculado(x.FK_Aluno, idTurma)
                        If Not controlo Then x.Situacao = ""
                     End Sub)

      ' Also changes the caller's list. Only students whose Situacao is "X" remain; a cleared
      ' value never matches.
      alunos.RemoveAll(Function(x) Not x.Situacao.IsIn("X"))
      If Not alunos.Any Then Return alunosSintese

      Dim _servSintInt As New SintesesIntercalaresService
      For Each item In alunos

         Dim sinte As String = ""
         Dim idSint As Integer = 0

         ' The intercalar text is keyed by the idMomentoIntercalar string plus enrolment, student,
         ' class and school. The non-intercalar text uses momento.Id instead.
         If isIntercalar Then

            Dim dadosSintIntercalar = _servSintInt.GetDadosSinteseGlobalIntercalar(idMomentoIntercalar, item.IDMatricula, item.FK_Aluno, idTurma, idEscola)

            If dadosSintIntercalar IsNot Nothing Then
               idSint = dadosSintIntercalar._PKSinteseIntercalarGlobal
               ' Whitespace-only or Nothing observations become "", and idSint stays 0 when no
               ' record exists.
               sinte = If(Not String.IsNullOrWhiteSpace(dadosSintIntercalar._Observacoes), dadosSintIntercalar._Observacoes, "")
            End If

         Else

            Dim dadosSintEqPed = SemestresProfissional.SintesesService.DaDadosAvaliacaoEquipaPedagogica(item.FK_Aluno, idTurma, momento.Id, idEscola)

            If dadosSintEqPed IsNot Nothing Then
               idSint = dadosSintEqPed.IdEqPedagogica
               sinte = If(Not String.IsNullOrWhiteSpace(dadosSintEqPed.Observacao), dadosSintEqPed.Observacao, "")
            End If
         End If

         ' IdTurma is copied from the parameter because SaveSintesesGlobaisProfissional reads it
         ' from each row.
         alunosSintese.Add(New SinteseAluno With {.IdAluno = item.FK_Aluno, .IdMatricula = item.IDMatricula,
                                                  .IdTurma = idTurma, .Nome = item.NomeAluno, .NumOrdem = item.NumOrdem,
                                                  .Processo = item.Processo, .Sintese = sinte, .IdSintese = idSint})
      Next

      Return alunosSintese
   End Function

   ''' <summary>
   ''' Guarda lista de sínteses globais profissionais (semestres e anual; intecalar ou não)
   ''' </summary>
   Public Shared Sub SaveSintesesGlobaisProfissional(alunosSinteses As List(Of SinteseAluno), isIntercalar As Boolean,
                                                     idMomentoIntercalar As String, momento As OrganizacaoPeriodo, ip As String)
      Dim _servSintInt As New SintesesIntercalaresService

      If Not isIntercalar Then
         alunosSinteses.ForEach(Sub(i)
                                   ' The non-intercalar path wraps the key and text in a
                                   ' SinteseGlobal before handing it over, together with
                                   ' momento.Id.
                                   Dim nSintese As New SemestresProfissional.SintesesService.SinteseGlobal
                                   nSintese.IdEqPedagogica = i.IdSintese
                                   nSintese.Observacao = i.Sintese
                                   SemestresProfissional.SintesesService.GravaEDaPkEquipaPedagSintese(nSintese, i.IdAluno, i.IdTurma, i.IdMatricula, momento.Id, ip)
                                End Sub)
      Else
         ' The intercalar path passes the key and text directly, with the idMomentoIntercalar
         ' string.
         alunosSinteses.ForEach(Sub(i) _servSintInt.GravaEDaPkEquipaPedagSinteseIntercalar(i.IdSintese, i.IdAluno, i.IdTurma, i.IdMatricula,
                                                                                      idMomentoIntercalar, i.Sintese, ip))
      End If
   End Sub

#End Region

#Region "DISCIPLINAS"

   ''' <summary>
   ''' Dá lista de sinteses disciplinas profissionais (semestres e anual; intecalar ou não)
   ''' </summary>
   Public Shared Function DaSintesesDisciplinasProfissional(alunos As List(Of BriteRix.DALDTOs.DTOAlunosDaDisciplinaDoProfessor),
                                                            idDisciplina As Integer, anoLetivo As Integer, isSemestres As Boolean,
                                                            isIntercalar As Boolean, idMomentoIntercalar As String, momento As OrganizacaoPeriodo) As List(Of SinteseAluno)
      Dim alunosSintese = New List(Of SinteseAluno)
      If alunos Is Nothing Then Return alunosSintese

      ' Unlike the global variant, there is no enrolment check here; only the "X" filter applies,
      ' and it also changes the caller's list.
      alunos.RemoveAll(Function(x) Not x.Situacao.IsIn("X"))
      If Not alunos.Any Then Return alunosSintese

      '   SINTESE INTERCALAR PROFESSOR
      Dim _servSintInt As New SintesesIntercalaresService
      Dim listaSintesesIntercalaresProf = New List(Of DTOSinteseIntercalar)
      If isIntercalar Then
         ' Builds the distinct line-enrolment ids so that all intercalar records come from a
         ' single batch query rather than one query per student.
         Dim listaLinhaMatricula = alunos.GroupBy(Function(x) x.IDLinhaMatricula).Select(Function(g) g.Key).ToList

         listaSintesesIntercalaresProf = _servSintInt.GetSinteseIntercalarProfessor(idMomentoIntercalar, listaLinhaMatricula)
      End If
      '-----------------------------------------------------------------------------------

      Dim _repo As New BriteRix.DAL.ProfessorService
      For Each item In alunos

         Dim idSintese As Integer = 0
         Dim strDificuldades = ""
         Dim strEstrategias = ""
         Dim strObservacoes = ""

         Dim idMatricula = item.IDMatricula
         Dim idLinMat = item.IDLinhaMatricula

         ' If no intercalar record exists for this line, the fields stay empty. Period data is
         ' loaded below only for non-intercalar moments when momento is set.
         If isIntercalar AndAlso listaSintesesIntercalaresProf.Any(Function(x) x._FKLinhaMatricula = idLinMat) Then

            ' Find returns the first match, so if several records share a line only that one is
            ' used.
            Dim sintes = listaSintesesIntercalaresProf.Find(Function(x) x._FKLinhaMatricula = idLinMat)
            If sintes IsNot Nothing Then

               idSintese = sintes._PKSinteseIntercalar
               strDificuldades = If(Not String.IsNullOrWhiteSpace(sintes._Dificuldade), sintes._Dificuldade, "")
               strEstrategias = If(Not String.IsNullOrWhiteSpace(sintes._Estrategia), sintes._Estrategia, "")
               strObservacoes = If(Not String.IsNullOrWhiteSpace(sintes._Observacoes), sintes._Observacoes, "")
            End If

         ElseIf Not isIntercalar AndAlso (momento IsNot Nothing) Then

            ' The annual path with a real period reads the first teacher synthesis record for the
            ' enrolment and discipline, then picks the columns for that period.
            If Not isSemestres AndAlso momento.PeriodoClassico > 0 Then

               Dim _sinteses = _repo.DaDadosSintesesEquipaPedagogica(idMatricula, idDisciplina)
               If _sinteses IsNot Nothing AndAlso _sinteses.FirstOrDefault IsNot Nothing Then

                  Dim sintes = _sinteses.FirstOrDefault

                  ' idSintese is set even when PeriodoClassico falls outside 1 to 3; in that case
                  ' no Case matches and the three texts stay "".
                  idSintese = sintes.PK_ProfessorSintese

                  ' For example, PeriodoClassico = 2 reads Dificuldades2Periodo,
                  ' Estrategia2Periodo and _Observacoes2Periodo.
                  Select Case momento.PeriodoClassico
                     Case 1
                        strDificuldades = If(Not String.IsNullOrWhiteSpace(sintes.Dificuldades1Periodo), sintes.Dificuldades1Periodo, "")
                        strEstrategias = If(Not String.IsNullOrWhiteSpace(sintes.Estrategia1Periodo), sintes.Estrategia1Periodo, "")
                        strObservacoes = If(Not String.IsNullOrWhiteSpace(sintes._Observacoes1Periodo), sintes._Observacoes1Periodo, "")
                     Case 2
                        strDificuldades = If(Not String.IsNullOrWhiteSpace(sintes.Dificuldades2Periodo), sintes.Dificuldades2Periodo, "")
                        strEstrategias = If(Not String.IsNullOrWhiteSpace(sintes.Estrategia2Periodo), sintes.Estrategia2Periodo, "")
                        strObservacoes = If(Not String.IsNullOrWhiteSpace(sintes._Observacoes2Periodo), sintes._Observacoes2Periodo, "")
                     Case 3
                        strDificuldades = If(Not String.IsNullOrWhiteSpace(sintes.Dificuldades3Periodo), sintes.Dificuldades3Periodo, "")
                        strEstrategias = If(Not String.IsNullOrWhiteSpace(sintes.Estrategia3Periodo), sintes.Estrategia3Periodo, "")
                        strObservacoes = If(Not String.IsNullOrWhiteSpace(sintes._Observacoes3Periodo), sintes._Observacoes3Periodo, "")
                  End Select

               End If
            Else
               ' Semesters, and annual moments with PeriodoClassico 0 or less, read by line
               ' enrolment, the whole moment and the school year.
               Dim infoSintese = SemestresProfissional.SintesesService.DaInformacaoSinteses(idLinMat, momento, anoLetivo)
               If infoSintese IsNot Nothing Then

                  idSintese = infoSintese.Id
                  ' These values are copied as returned, without the whitespace-to-"" step used in
                  ' the other branches, so they can be Nothing.
                  strDificuldades = infoSintese.Dificuldade
                  strEstrategias = infoSintese.Estrategia
                  strObservacoes = infoSintese.Observacoes
               End If
            End If
         End If

         ' IdLinhaMatricula is carried on the row because both save paths in
         ' SaveSintesesDisciplinasProfissional key their writes on it.
         alunosSintese.Add(New SinteseAluno With {.IdAluno = item.FK_Aluno, .IdMatricula = idMatricula, .IdLinhaMatricula = idLinMat,
                                                  .Nome = item.NomeAluno, .NumOrdem = item.NumOrdem, .Processo = item.Processo,
                                                  .DificuldadesEvidenciadas = strDificuldades, .EstrategiasDeRemediacao = strEstrategias,
                                                  .Observacoes = strObservacoes, .IdSintese = idSintese})
      Next

      Return alunosSintese
   End Function

   ''' <summary>
   ''' Guarda lista de Sinteses de disciplinas profissionais (semestres e anual; intecalar ou não)
   ''' </summary>
   Public Shared Sub SaveSintesesDisciplinasProfissional(alunosSinteses As List(Of SinteseAluno), idProfessor As Integer, idTurma As Integer,
                                                         idOfertaTurno As Integer, idDisciplina As Integer, isSemestres As Boolean, isIntercalar As Boolean,
                                                         idMomentoIntercalar As String, momento As OrganizacaoPeriodo, ip As String)

      Dim _servSintInt As New SintesesIntercalaresService

      If Not isIntercalar Then

         alunosSinteses.ForEach(Sub(base)
                                   ' The whole momento is handed to the period writer along with
                                   ' teacher, class, shift offer and discipline ids, none of which
                                   ' are carried on the row.
                                   SemestresProfissional.SintesesService.GravaSintesesPeriodo(momento, base.IdSintese, idProfessor, base.IdMatricula, base.IdLinhaMatricula,
                                                        idTurma, idOfertaTurno, idDisciplina, base.DificuldadesEvidenciadas,
                                                        base.EstrategiasDeRemediacao, base.Observacoes, ip)
                                End Sub)
      Else

         Dim listaSinteses = New List(Of DTOSinteseIntercalar)
         ' Intercalar records are fetched again in one batch for the distinct lines, so the
         ' comparison below uses the stored values, not what was read earlier.
         Dim agrupadoPorLinhaMatricula = alunosSinteses.GroupBy(Function(x) x.IdLinhaMatricula).Select(Function(g) g.Key).ToList

         listaSinteses = _servSintInt.GetSinteseIntercalarProfessor(idMomentoIntercalar, agrupadoPorLinhaMatricula)

         alunosSinteses.ForEach(Sub(base)
                                   ' A record matches only when both its key and its line equal
                                   ' the row's, so a row with IdSintese 0 never matches an
                                   ' existing record.
                                   Dim sintese = listaSinteses.Find(Function(x) x._PKSinteseIntercalar = base.IdSintese AndAlso x._FKLinhaMatricula = base.IdLinhaMatricula)
                                   If sintese IsNot Nothing Then
                                      ' VB string <> treats Nothing and "" as equal, so a stored
                                      ' Nothing against an empty row field does not count as a
                                      ' change. When all three fields are equal, nothing is
                                      ' written.
                                      If sintese._Dificuldade <> base.DificuldadesEvidenciadas OrElse
                                         sintese._Estrategia <> base.EstrategiasDeRemediacao OrElse
                                         sintese._Observacoes <> base.Observacoes Then

                                         sintese._Dificuldade = base.DificuldadesEvidenciadas
                                         sintese._Estrategia = base.EstrategiasDeRemediacao
                                         sintese._Observacoes = base.Observacoes

                                         _servSintInt.SaveSinteseIntercalar(sintese, base.IdLinhaMatricula, idMomentoIntercalar, False, ip)
                                      End If
                                   Else
                                      ' With no match, a new record is built with key 0 and an
                                      ' empty absence list, then saved under the same moment and
                                      ' line.
                                      sintese = New DTOSinteseIntercalar(0, base.IdLinhaMatricula, base.DificuldadesEvidenciadas, base.EstrategiasDeRemediacao,
                                                                         base.Observacoes, New List(Of DTOSinteseIntercalarFalta), "")

                                      _servSintInt.SaveSinteseIntercalar(sintese, base.IdLinhaMatricula, idMomentoIntercalar, False, ip)
                                   End If
                                End Sub)
      End If
   End Sub

#End Region

#End Region

End Class
End Namespace
