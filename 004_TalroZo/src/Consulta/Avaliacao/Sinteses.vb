' Builds the evaluation summary a consultation shows for one enrollment in one evaluation moment.
' The summary is a per-discipline list of grade, grade description and descriptive synthesis, plus
' the pedagogical team's global appreciation and support measures. Each entry point first finds
' the classes linked to the enrollment through its enrollment lines, shift offers and curricular
' offers, then asks the services for the student's disciplines in each class. Moments flagged as
' semesters are routed to GetSinteseSemestres, which reads publication switches from per-class
' extra configuration instead of the class visibility checks used by the other two methods.
' Anything a moment may not publish comes back as empty strings, with flags telling the caller
' what was hidden.
Imports i9.Services
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs
Imports TalroZo.EnsinoBasico

Namespace Consulta.Avaliacao

    Public Class Sinteses

        ''' <summary>
        ''' Result shape returned by every Get method; Apreciacao and Medidas stay empty strings
        ''' when the team text is not published for the moment.
        ''' </summary>
        Public Class SinteseApreciacao
            Public Property Disciplinas As List(Of Disciplina)
            Public Property Apreciacao As String
            Public Property Medidas As String
        End Class

        ''' <summary>
        ''' One row per discipline and option group of the student; Nota, DescricaoNota and Sintese
        ''' are empty when the matching Mostra flag is False.
        ''' </summary>
        Public Class Disciplina
            Public Property Id As Integer
            Public Property GrupoOpcaoId As Integer
            Public Property Nome As String
            Public Property Nota As String
            Public Property DescricaoNota As String
            Public Property Sintese As String
            ''' <summary>
            ''' Filled from the service DTO in the intercalar and regular paths; the semester path
            ''' never sets it, so it stays False there.
            ''' </summary>
            Public Property Positiva As Boolean
            Public Property MostraNotas As Boolean
            Public Property MostraSinteses As Boolean
            Public Property IdLinhaMatricula As Integer
        End Class

        ''' <summary>
        ''' Summary for an intercalar moment, looked up by enrollment only; the class that decides
        ''' the team text comes from the student details rather than from a parameter.
        ''' </summary>
        Public Function GetSinteseIntercalar(ByVal matriculaId As Integer, ByVal tipoEnsino As Enumeracoes.TiposEnsino, ByVal periodo As ConsultasService.Momento) As SinteseApreciacao

            Dim inMatriculaService As New MatriculaService
            Dim inMatriculaServiceNovoLayout As New EnsinoBasico.MatriculasNovoLayoutService
            Dim inTurmaService As New EnsinoBasico.TurmaServiceNovoLayout

            ' Joins enrollment to its lines, shift offers, curricular offers and classes, filtered
            ' by this enrollment, so a student in several classes yields several rows.
            Dim DS As DataTable = DB.Select("DISTINCT " & DALENSINOBASICO.Turma.Columns.Pk_Turma) _
           .From(DALENSINOBASICO.Matricula.Schema) _
           .InnerJoin(DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn, DALENSINOBASICO.Matricula.Pk_MatriculaColumn) _
           .InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn) _
           .InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn) _
           .InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn) _
           .Where(DALENSINOBASICO.Matricula.Columns.Pk_Matricula).IsEqualTo(matriculaId) _
           .ExecuteDataSet.Tables(0)

            ' Deduplicates the class ids again, so each class is visited once in the loop below.
            Dim turmas = DataTables.Distinct(DS, DALENSINOBASICO.Turma.Columns.Pk_Turma)

            ' Semester moments skip the intercalar logic; only the first class found is passed on,
            ' and GetSinteseSemestres recomputes the classes from the enrollment itself.
            If periodo.Semestres = True Then
                Return GetSinteseSemestres(matriculaId, turmas.First, tipoEnsino, periodo)
            End If

            Dim StudentDetail = inMatriculaService.GetStudentDetails(matriculaId, tipoEnsino)
            Dim DICSPLINAS As New List(Of Disciplina)

            ' Disciplines from all classes are appended to one list, so a discipline taken in two
            ' classes can appear twice.
            For Each turmaId In turmas

                Dim OTurma As New TalroZo.Consulta.Conf.Turma(turmaId, tipoEnsino)

                Dim disciplinasAlunoLista As List(Of DTODisciplinaAluno) = inTurmaService.DaListaDisciplinasAlunoRegAvaliacoes(turmaId, matriculaId, True)

                ' Each discipline is identified by the pair (discipline id, option group id), the
                ' same pair used to match grades below; the query is deferred and is enumerated by
                ' the service call.
                Dim tuplos = From x In disciplinasAlunoLista Select Tuple.Create(x.Pk_Disciplina, x.Fk_GrupoOpcaoDisciplinar)

                ' Intercalar grades are requested with the class id as well as the enrollment,
                ' unlike the regular call in GetSintese.
                Dim notas As List(Of DTONotaAlineaSinteseAlunoDisciplina) = inMatriculaServiceNovoLayout.DaNotasAlineasSinteseDoAlunoEDisciplinasIntercalar(turmaId, matriculaId, tuplos, periodo.Periodo, True)

                ' Visibility is decided per class and per moment number, so different classes of
                ' one student may show different columns.
                Dim mostraPrimiera = OTurma.CanShowIntercalarScores(periodo.Periodo)
                Dim mostrarSinteses = OTurma.CanShowSintesesIntercalares(periodo.Periodo)

                For Each d In disciplinasAlunoLista
                    ' A discipline with no grade record for this moment is left out of the result,
                    ' not added with blank values.
                    Dim doutd = notas.Find(Function(x) x.PK_Disciplina = d.Pk_Disciplina AndAlso x.PK_GrupoOpcaoDisciplinar = d.Fk_GrupoOpcaoDisciplinar)

                    If doutd Is Nothing Then
                        Continue For
                    End If

                    ' Hidden values are cleared by writing empty strings onto the service's DTO
                    ' before it is copied, rather than through separate locals as GetSintese does.
                    If mostraPrimiera = False Then
                        doutd.Valor = ""
                        doutd.Descricao = ""
                    End If

                    If mostrarSinteses = False Then
                        doutd.Sintese = ""
                    End If

                    ' Positiva is copied from the DTO even when grades are hidden, whereas
                    ' GetSintese leaves it False in that case.
                    DICSPLINAS.Add(New Disciplina With {.Id = d.Pk_Disciplina, .GrupoOpcaoId = d.Fk_GrupoOpcaoDisciplinar, .Nome = d.NomeDisciplina, .Nota = doutd.Valor, .DescricaoNota = doutd.Descricao, .Sintese = doutd.Sintese, .Positiva = doutd.NotaPositiva, .MostraNotas = mostraPrimiera, .MostraSinteses = mostrarSinteses, .IdLinhaMatricula = d.Pk_LinhaMatricula})
                Next

            Next

            ' Team appreciation visibility follows the student's class from the student details,
            ' independent of the classes looped above.
            Dim otur As New TalroZo.Consulta.Conf.Turma(StudentDetail.TurmaId, tipoEnsino)
            Dim showSinteses As Boolean = otur.CanShowSintesesIntercalares(periodo.Periodo)

            Dim apreciacaoGlobal As String = ""
            Dim medidasApoio As String = ""

            ' Both team texts are fetched together and only when intercalar syntheses may be
            ' shown; otherwise they stay empty.
            If showSinteses Then
                Dim servicoProfessor As New ProfessorService
                Dim equipaSintese = servicoProfessor.DaEquipaPedagogicaSintesesIntercalar(matriculaId, periodo.Id)
                apreciacaoGlobal = equipaSintese.ApreciacaoGlobal
                medidasApoio = equipaSintese.MedidasApoio
            End If

            Return New SinteseApreciacao With {.Disciplinas = DICSPLINAS, .Apreciacao = apreciacaoGlobal, .Medidas = medidasApoio}

        End Function

        ''' <summary>
        ''' Summary for a regular evaluation moment; idTurma only decides whether the team
        ''' appreciation is shown, while discipline rows still come from every class of the
        ''' enrollment.
        ''' </summary>
        Public Function GetSintese(ByVal matriculaId As Integer, ByVal idTurma As Integer, ByVal tipoEnsino As Enumeracoes.TiposEnsino, ByVal periodo As ConsultasService.Momento) As SinteseApreciacao


            ' Semester moments are delegated before any service is created.
            If periodo.Semestres = True Then
                Return GetSinteseSemestres(matriculaId, idTurma, tipoEnsino, periodo)
            End If

            ' The deployment country decides where grades come from; for Angola the per-term
            ' values CT1 to CT3 replace the regular grade fields.
            Dim isAngola As Boolean = Culture.GetCountry = Culture.Country.Angola
            Dim inMatriculaService As New MatriculaService
            Dim inMatriculaServiceNovoLayout As New EnsinoBasico.MatriculasNovoLayoutService
            Dim inTurmaService As New EnsinoBasico.TurmaServiceNovoLayout

            Dim StudentDetail = inMatriculaService.GetStudentDetails(matriculaId, tipoEnsino)
            Dim ds As DataTable = DB.Select("DISTINCT " & DALENSINOBASICO.Turma.Columns.Pk_Turma) _
          .From(DALENSINOBASICO.Matricula.Schema) _
          .InnerJoin(DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn, DALENSINOBASICO.Matricula.Pk_MatriculaColumn) _
          .InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn) _
          .InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn) _
          .InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn) _
          .Where(DALENSINOBASICO.Matricula.Columns.Pk_Matricula).IsEqualTo(matriculaId) _
          .ExecuteDataSet.Tables(0)

            Dim turmas = DataTables.Distinct(ds, DALENSINOBASICO.Turma.Columns.Pk_Turma)

            Dim DICSPLINAS As New List(Of Disciplina)

            For Each turmaId In turmas
                Dim OTurma As New TalroZo.Consulta.Conf.Turma(turmaId, tipoEnsino)

                Dim disciplinasAlunoLista As List(Of DTODisciplinaAluno) = inTurmaService.DaListaDisciplinasAlunoRegAvaliacoes(turmaId, matriculaId, True)

                Dim tuplos = From x In disciplinasAlunoLista Select Tuple.Create(x.Pk_Disciplina, x.Fk_GrupoOpcaoDisciplinar)

                ' Unlike the intercalar path, these checks receive the whole moment object rather
                ' than only its number.
                Dim showPrimeira = OTurma.CanShowScores(periodo)
                Dim MostraSinteses = OTurma.CanShowSinteses(periodo)

                ' Regular grades are looked up by enrollment and discipline pairs, without the
                ' class id.
                Dim notas As List(Of DTONotaAlineaSinteseAlunoDisciplina) = inMatriculaServiceNovoLayout.DaNotasAlineasSinteseDoAlunoEDisciplinas(matriculaId, tuplos, periodo.Periodo, True)

                ' Outside Angola this empty object is passed along but not read, because
                ' GetNotaValorEdescricao only reads it when isAngola is True; for Angola it is
                ' loaded again for each class with the same student and school year.
                Dim aluAng As New Angola.AlunoAvaliar
                If isAngola Then
                    aluAng = (New Angola.AvaliacaoPorAluno).GetAluno(StudentDetail.AlunoId, StudentDetail.AnoLectivo)
                End If

                ' Each field starts blank or False, so anything not published stays empty in the
                ' row.
                For Each d In disciplinasAlunoLista
                    Dim nota As String = ""
                    Dim valor As String = ""
                    Dim sintese As String = ""
                    Dim positiva As Boolean = False

                    ' Matching uses both ids, as in the intercalar path; disciplines without a
                    ' grade record are dropped by the check below.
                    Dim ndoutd = notas.Find(Function(x) x.PK_Disciplina = d.Pk_Disciplina AndAlso x.PK_GrupoOpcaoDisciplinar = d.Fk_GrupoOpcaoDisciplinar)

                    If ndoutd Is Nothing Then
                        Continue For
                    End If

                    ' Grade text and description come from GetNotaValorEdescricao, while Positiva
                    ' is taken from the regular DTO even in Angola mode.
                    If showPrimeira Then
                        Dim strs = GetNotaValorEdescricao(ndoutd, aluAng, d.Pk_Disciplina, d.Fk_GrupoOpcaoDisciplinar, periodo.Periodo, isAngola)
                        nota = strs.Item1
                        valor = strs.Item2
                        positiva = ndoutd.NotaPositiva
                    End If

                    If MostraSinteses Then
                        sintese = ndoutd.Sintese
                    End If

                    DICSPLINAS.Add(New Disciplina With {.Id = d.Pk_Disciplina, .GrupoOpcaoId = d.Fk_GrupoOpcaoDisciplinar, .Nome = d.NomeDisciplina, .Nota = nota, .DescricaoNota = valor, .Sintese = sintese, .Positiva = positiva, .MostraNotas = showPrimeira, .MostraSinteses = MostraSinteses, .IdLinhaMatricula = d.Pk_LinhaMatricula})
                Next

            Next

            ' Team appreciation visibility is checked against the class passed in, not against the
            ' classes iterated.
            Dim OTur As New TalroZo.Consulta.Conf.Turma(idTurma, tipoEnsino)
            Dim showSin As Boolean = OTur.CanShowSinteses(periodo)

            Dim apreciacaoGlobal As String = ""
            Dim medidasApoio As String = ""

            If showSin Then
                Dim servicoProfessor As New ProfessorService
                Dim equipaSintese = servicoProfessor.DaEquipaPedagogicaSinteses(matriculaId, periodo.Id)
                apreciacaoGlobal = equipaSintese.ApreciacaoGlobal
                medidasApoio = equipaSintese.MedidasApoio
            End If

            Return New SinteseApreciacao With {.Disciplinas = DICSPLINAS, .Apreciacao = apreciacaoGlobal, .Medidas = medidasApoio}

        End Function


        ''' <summary>
        ''' Summary for semester-organised moments. Publication of grades and syntheses comes from
        ''' each class's ConfigTurmaAvaliacaoSemestres stored as extra class data, matched to the
        ''' moment by periodo.Id. Grades and syntheses are then read through the semester services
        ''' instead of the regular layout services.
        ''' </summary>
        Public Function GetSinteseSemestres(ByVal matriculaId As Integer, ByVal idTurma As Integer, ByVal tipoEnsino As Enumeracoes.TiposEnsino, ByVal periodo As ConsultasService.Momento) As SinteseApreciacao
            Dim isAngola As Boolean = Culture.GetCountry = Culture.Country.Angola
            Dim inMatriculaService As New MatriculaService
            Dim inMatriculaServiceNovoLayout As New EnsinoBasico.MatriculasNovoLayoutService
            Dim inTurmaService As New EnsinoBasico.TurmaServiceNovoLayout

            Dim StudentDetail = inMatriculaService.GetStudentDetails(matriculaId, tipoEnsino)
            Dim ds As DataTable = DB.Select("DISTINCT " & DALENSINOBASICO.Turma.Columns.Pk_Turma) _
          .From(DALENSINOBASICO.Matricula.Schema) _
          .InnerJoin(DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn, DALENSINOBASICO.Matricula.Pk_MatriculaColumn) _
          .InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn) _
          .InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn) _
          .InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn) _
          .Where(DALENSINOBASICO.Matricula.Columns.Pk_Matricula).IsEqualTo(matriculaId) _
          .ExecuteDataSet.Tables(0)

            Dim turmas = DataTables.Distinct(ds, DALENSINOBASICO.Turma.Columns.Pk_Turma)

            ' These flags are declared outside the class loop and reset for each class. A class
            ' without extra configuration for this period publishes nothing, and the appreciation
            ' check after the loop uses the values of the last class.
            Dim publicarS As Boolean = False
            Dim publicarSS As Boolean = False
            Dim DICSPLINAS As New List(Of Disciplina)

            For Each turmaId In turmas
                Dim dadosExtraService As New DadosExtraTurmaService
                ' Per-class semester configuration, holding the list of periods and per-period
                ' publication switches.
                Dim config = dadosExtraService.Get(Of GalmelioDal.DataStructRegular.ConfigTurmaAvaliacaoSemestres)(turmaId)
                Dim periodos = New List(Of GalmelioDal.IdentOrmModel.OrganizacaoPeriodo)
                ' The list holds just the period matching this moment, so the evaluation call
                ' below returns values for that one period; if no period matches, its single entry
                ' is Nothing.
                periodos.Add((From x In config.Periodos Where x.Id = periodo.Id).FirstOrDefault)

                ' Publication switches for this moment; when absent, both flags keep the False set
                ' just below.
                Dim configExtraPeriodos = (From x In config.ConfigExtra Where x.IdPeriodo = periodo.Id).FirstOrDefault

                Dim disciplinasAlunoLista As List(Of DTODisciplinaAluno) = inTurmaService.DaListaDisciplinasAlunoRegAvaliacoes(turmaId, matriculaId, True)

                publicarS = False
                publicarSS = False
                If configExtraPeriodos IsNot Nothing Then
                    publicarS = configExtraPeriodos.Publicar
                    publicarSS = configExtraPeriodos.PublicarSinteses
                End If

                Dim aluAng As New Angola.AlunoAvaliar
                If isAngola Then
                    aluAng = (New Angola.AvaliacaoPorAluno).GetAluno(StudentDetail.AlunoId, StudentDetail.AnoLectivo)
                End If

                For Each d In disciplinasAlunoLista
                    Dim nota = ""
                    Dim valor = ""
                    Dim sintese = ""

                    ' Publicar gates grades and PublicarSinteses gates the descriptive synthesis;
                    ' the two are independent.
                    If publicarS Then
                        Dim avals = Semestres.AvaliacaoService.GetAvaliacoesDosMomentosDaDisciplina(matriculaId, turmaId, d.Pk_Disciplina, d.Fk_GrupoOpcaoDisciplinar, d.IdTipoDisciplina, periodos, "", "")
                        ' Only the first evaluation is used, since the period list holds one
                        ' moment; with none, nota and valor stay empty.
                        Dim nfp = avals.FirstOrDefault
                        If nfp IsNot Nothing Then
                            nota = nfp.Nota
                            valor = nfp.NotaDescricao
                        End If
                    End If

                    If publicarSS Then

                        ' The synthesis is read by enrollment, discipline, period id, option
                        ' group, discipline type and school year.
                        sintese = Semestres.AvaliacaoSintesesService.GetSintesesDescritiva(matriculaId, d.Pk_Disciplina, periodo.Id, d.Fk_GrupoOpcaoDisciplinar, d.IdTipoDisciplina, StudentDetail.AnoLectivo, "", "")

                    End If


                    ' Every discipline is added even when nothing is published, unlike the other
                    ' paths, which drop disciplines lacking a grade record.
                    DICSPLINAS.Add(New Disciplina With {.Id = d.Pk_Disciplina, .GrupoOpcaoId = d.Fk_GrupoOpcaoDisciplinar, .Nome = d.NomeDisciplina, .Nota = nota, .DescricaoNota = valor, .MostraNotas = publicarS, .MostraSinteses = publicarSS, .Sintese = sintese, .IdLinhaMatricula = d.Pk_LinhaMatricula})
                Next

            Next

            Dim apreciacaoGlobal = ""
            Dim medidasApoio = ""

            ' Team texts are gated by the grade switch Publicar, not by PublicarSinteses.
            If publicarS Then
                Dim servicoProfessor As New ProfessorService
                Dim equipaSintese = servicoProfessor.DaEquipaPedagogicaSinteses(matriculaId, periodo.Id)
                apreciacaoGlobal = equipaSintese.ApreciacaoGlobal
                medidasApoio = equipaSintese.MedidasApoio
            End If

            Return New SinteseApreciacao With {.Disciplinas = DICSPLINAS, .Apreciacao = apreciacaoGlobal, .Medidas = medidasApoio}

        End Function


        ''' <summary>
        ''' Turns one regular grade record, or the Angola evaluation for the same discipline and
        ''' option group, into the pair (grade text, description) shown in the row. The regular DTO
        ''' is only read outside Angola, and the Angola object only inside it.
        ''' </summary>
        Public Function GetNotaValorEdescricao(notaRegular As DTONotaAlineaSinteseAlunoDisciplina, notasAngola As Angola.AlunoAvaliar, idDiscip As Integer, idGrupoDiscip As Integer, periodo As Integer, isAngola As Boolean) As Tuple(Of String, String)
            Dim nota As String = ""
            Dim valor As String = ""
            If isAngola = False Then
                nota = notaRegular.Valor
                valor = notaRegular.Descricao

                ' A NotaFantasia replaces both texts with the label followed by the original in
                ' parentheses; for example, label "B" with Valor "4" and Descricao "Good" gives "B
                ' (4)" and "B (Good)".
                If String.IsNullOrEmpty(notaRegular.NotaFantasia) = False Then
                    nota = notaRegular.NotaFantasia + " (" + notaRegular.Valor + ")"
                    valor = notaRegular.NotaFantasia + " (" + notaRegular.Descricao + ")"
                End If

            Else
                'Angola
                Dim DAvaliar = notasAngola.Disciplinas.Find(Function(x) x.DisciplinaId = idDiscip AndAlso x.GrupoId = idGrupoDiscip)

                ' A discipline missing from the Angola evaluation yields two empty strings.
                If DAvaliar Is Nothing Then
                    Return Tuple.Create(nota, valor)
                End If

                ' Moment numbers 1 to 3 pick CT1 to CT3; any other number leaves the grade empty.
                Select Case periodo
                    Case 1
                        nota = DAvaliar.CT1
                    Case 2
                        nota = DAvaliar.CT2
                    Case 3
                        nota = DAvaliar.CT3
                End Select

                ' The Angola values carry no separate description, so both items hold the same
                ' text; for example, period 2 with CT2 "14" returns ("14", "14").
                valor = nota
            End If
            Return Tuple.Create(nota, valor)
        End Function

    End Class

End Namespace
