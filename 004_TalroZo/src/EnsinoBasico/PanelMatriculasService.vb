' Builds the enrolment panel for one student and school year. It collects the student's enrolments
' from the new-layout service and, when the professional subsystem is present, from the
' professional service. It then orders them so that free-course enrolments come last. For each
' enrolment it looks up the course's internal code once and passes it to DaTitulo and
' DaTipoControlo, which turn it into a display title and a control type.
Imports InovarDal
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.[Shared]
Imports TalroZo.EnsinoBasico.SimNaoService
Imports TalroZo.EnsinoBasico.TurmaServiceNovoLayout
Imports TalroZo.EnsinoBasico.PresencasProfessor
Imports TalroZo.GLOBAL_.Profissional
Imports TalroZo.Semestres

Namespace EnsinoBasico

    Public Class PanelMatriculasService
        Public Enum TipoControloMatricula
            BasicoSemestral
            Secundario
            SecundarioSemestral
            BasicoArticulado
            BasicoIntegrado
            Profissional
        End Enum

        ''' <summary>
        ''' Returns an empty list when neither source yields an enrolment, so callers never receive
        ''' Nothing.
        ''' </summary>
        Public Shared Function DaMatriculasDoAluno(idAluno As Integer, anoLetivo As Integer) As List(Of DTOPanelMatricula)
            Dim matriculas As New List(Of DTOMatriculaTurma)
            matriculas.AddRange(MatriculasNovoLayoutService.DaMatriculasETurmasDoAluno(idAluno, anoLetivo))
            If SubSistema.TemProfissional(False) Then
                matriculas.AddRange(ProfissionalMatriculaService.DaMatriculaTurmaAluno(idAluno, anoLetivo))
            End If

            If Not matriculas.Any Then
                Return New List(Of DTOPanelMatricula)
            End If

            'Validação de exibição da última matricula.
            Dim matriculasFinais = matriculas.Where(Function(x) Not CursoLivreService.IsCursoLivreByIdNivelEnsino(x.Fk_NivelEnsino)).OrderBy(Function(x) If(x.Fk_SituacaoDaMatricula = 0, Integer.MaxValue, x.Fk_SituacaoDaMatricula)) _
                                                                                                                        .ThenByDescending(Function(x) x.DataMatricula) _
                                                                                                                        .ToList()
            ' Non-free enrolments are ordered by situation with 0 mapped to Integer.MaxValue, so 0
            ' sorts last, and newest DataMatricula first within a situation. Free-course
            ' enrolments keep 0 first. Example: situations 0, 2, 1 order as 1, 2, 0 in the main
            ' list but as 0, 1, 2 in this one.
            Dim matriculasRegimeLivreFinal = matriculas.Where(Function(x) CursoLivreService.IsCursoLivreByIdNivelEnsino(x.Fk_NivelEnsino)).OrderBy(Function(x) x.Fk_SituacaoDaMatricula) _
                                                                  .ThenByDescending(Function(x) x.DataMatricula) _
                                                                  .ToList()
            ' Free-course enrolments are appended after every other enrolment, whatever their
            ' situation or date.
            matriculasFinais.AddRange(matriculasRegimeLivreFinal)
            ' A single instance is reused by DaTipoControlo for every enrolment in the loop.
            Dim stnl = New TurmaServiceNovoLayout
            Dim resposta As New List(Of DTOPanelMatricula)
            For Each matricula In matriculasFinais
                ' The course code is fetched once per enrolment and shared by both helpers, which
                ' each test it against the artistic-course rules.
                Dim codigoInternoCurso = CurriculosService.GetCodigoInternoCursoDaTurma(matricula.Pk_Turma)
                Dim model As New DTOPanelMatricula

                With model
                    .Matricula = matricula
                    .Titulo = DaTitulo(matricula, codigoInternoCurso)
                    .TipoControlo = DaTipoControlo(matricula, codigoInternoCurso, stnl)
                End With

                resposta.Add(model)
            Next
            Return resposta
        End Function

        ''' <summary>
        ''' Removes the text "ano" from the abbreviated year name and trims it, then appends the
        ''' class designation. For example, "7º ano" with class "A" gives "7º A". Articulated
        ''' artistic courses at education levels 3, 4 or 5 use the grade name converted from
        ''' Designacao instead.
        ''' </summary>
        Private Shared Function DaTitulo(matricula As DTOMatriculaTurma, codigoInternoCurso As Integer) As String

            Dim artistico = CursoArtisticoHelper.EArtisticoArticulado(codigoInternoCurso)
            Dim nomeAno = New DALIDENT.NomeAnoEscolar(matricula.Fk_Ano)
            Dim nomeAnoTurma = Trim(nomeAno.NomeAbreviadoParaTurma.Replace("ano", ""))

            If artistico AndAlso matricula.Fk_NivelEnsino.IsIn({3, 4, 5}) Then
                nomeAnoTurma = CursoArtisticoHelper.ConverteAnosGrau(nomeAno.Designacao)
            End If

            Return nomeAnoTurma & " " & matricula.TurmaDesignacao
        End Function

        ''' <summary>
        ''' The checks run in order and the first match wins. A professional enrolment wins even if
        ''' its course is artistic, and artistic courses are recognised before the secondary check.
        ''' Any class that is not secondary falls through to BasicoSemestral.
        ''' </summary>
        Private Shared Function DaTipoControlo(matricula As DTOMatriculaTurma, codigoInternoCurso As Integer, stnl As TurmaServiceNovoLayout) As TipoControloMatricula
            If matricula.AppItem = AppItem.Profissional Then
                Return TipoControloMatricula.Profissional
            ElseIf CursoArtisticoHelper.EArtisticoArticulado(codigoInternoCurso) Then
                Return TipoControloMatricula.BasicoArticulado
            ElseIf CursoArtisticoHelper.isArtisticoBAsicoIntegrado(codigoInternoCurso) Then
                Return TipoControloMatricula.BasicoIntegrado
            ElseIf stnl.VerificaTurmaSecundario(matricula.Pk_Turma) Then
                If MomentosAvaliacaoHelper.VerificaTurmaUsaSemestres(matricula.Pk_Turma) Then
                    Return TipoControloMatricula.SecundarioSemestral
                Else
                    Return TipoControloMatricula.Secundario
                End If
            End If

            Return TipoControloMatricula.BasicoSemestral
        End Function

        ''' <summary>
        ''' Holds one panel row: the source enrolment plus the title and control type derived from
        ''' it.
        ''' </summary>
        Public Class DTOPanelMatricula
            Public Property Matricula As DTOMatriculaTurma
            Public Property Titulo As String
            Public Property TipoControlo As TipoControloMatricula

        End Class

    End Class

End Namespace
