' Merges a student's enrolment grades into a copy of the habilitation list for the year given by
' anoMatricula, where 14, 15 and 16 fill Nota10, Nota11 and Nota12. Each enrolment subject is
' matched by Disciplina, with fallbacks by ID, group and type. Matched entries in situation 1 or 8
' keep the higher year grade, then get a CIF from MatrizSecCH and, where it applies, a final grade
' with or without an exam. Unmatched subjects are appended with the current year's values, and
' empty year grades end as "0".
Imports TalroZo.EnsinoSecundario
Imports TalroZo.GLOBAL_
Imports MilaLia.Core.Extensions.Collections.Lists


Namespace CalculoAverbSecundario
Public Class CalculoDeAverbamentosV2


    ''' <summary>
    ''' idAluno only feeds the exam weighting lookup; anoLetivo only decides whether the exam path
    ''' applies.
    ''' </summary>
    Public Shared Function FundeHabilitacoesComMatricula(disciplinasDaMatricula As List(Of DTODisciplinasDaMatricula), disciplinasHabil As List(Of DTODisciplinaDaHabilitacao),
                                                         anoLetivo As Integer,
                                                         anoMatricula As Integer, matriz As MatrizSecCH, idAluno As Integer) _
     As List(Of DTODisciplinaDaHabilitacao)

        Dim disciplinas = Clone(disciplinasHabil)
        Dim util As New UtilService
        'verificar se é MACAU
        Dim ehMacau as boolean = MacauService.IsMacau()
        For Each dm As DTODisciplinasDaMatricula In disciplinasDaMatricula
            Dim dh = disciplinas.Find(Function(x) x.Disciplina = dm.Disciplina)
            ' Fallback for ungrouped subjects: takes the first entry with the same ID and group 0,
            ' then discards it when exactly one side has type 0, so typed and untyped subjects
            ' with the same ID stay apart.
            If dh Is Nothing And dm.Disciplina.IDGrupo = 0 Then '  então há que procurar só pelo ID da disciplina.
                ' provavelmente a disciplina foi averbada por nota
                ' sem frequentar
                dh = disciplinas.Find(Function(x) x.Disciplina.ID = dm.Disciplina.ID _
                And x.Disciplina.IDGrupo = dm.Disciplina.IDGrupo)

                ' este find exclui Moral e Batalhão
                If dh IsNot Nothing Then
                    If dm.Disciplina.IDTipo <> 0 Then
                        If Not dh Is Nothing AndAlso dh.Disciplina.IDTipo = 0 Then
                            dh = Nothing
                        End If
                    End If
                    If dm.Disciplina.IDTipo = 0 Then
                        If Not dh Is Nothing AndAlso dh.Disciplina.IDTipo <> 0 Then
                            dh = Nothing
                        End If
                    End If


                End If
            End If


            ''''''''''''''''''''''' caso ja exista uma disciplina com o mesmo Id , temos que considerar: ID, e Grupo 
            If dh Is Nothing And dm.Disciplina.IDGrupo <> 0 And MilaLia.Core.Extensions.Collections.Lists.IsIn(dm.Disciplina.IDTipo, New Integer() {5, 6}) Then
                ' Second fallback for grouped subjects of type 5 or 6: matches by ID and group
                ' among entries that are also of type 5 or 6.
                dh = disciplinas.Find(Function(x) x.Disciplina.ID = dm.Disciplina.ID _
                   And x.Disciplina.IDGrupo = dm.Disciplina.IDGrupo And MilaLia.Core.Extensions.Collections.Lists.IsIn(x.Disciplina.IDTipo, New Integer() {5, 6}))

            End If
            If Not dh Is Nothing Then


                ' Only situations 1 and 8 update an existing entry; other situations leave it
                ' unchanged.
                If New Integer() {1, 8}.Contains(dm.IDSituacao) Then
                    Dim disciplinasAvaliacaoQualitativa As List(Of Integer) = MacauService.GetIdsDisciplinasAvaliacaoQualitativa()
                    Dim temAvaliacaoQualitativa as boolean= disciplinasAvaliacaoQualitativa.Contains(dm.Disciplina.ID)

                    Select Case anoMatricula
                        Case 14
                            ' For qualitatively assessed subjects when IsMacau is true, the grade
                            ' is copied as is to the year and final grade, skipping the comparison
                            ' and the CIF and exam steps.
                            If ehMacau AndAlso temAvaliacaoQualitativa Then
                                dh.Nota10 = dm.Nota3P
                                dh.NotaFinal = dm.Nota3P
                                Continue For
                            End If

                            ' Keeps the higher of the stored and new year grades, compared through
                            ' util.CInteger. Example: stored 12 and new 11 keeps 12.
                            If util.CInteger(dm.Nota3P) > util.CInteger(dh.Nota10) Then
                                dh.Nota10 = dm.Nota3P
                            End If

                        Case 15
                            If ehMacau AndAlso temAvaliacaoQualitativa Then
                                dh.Nota11 = dm.Nota3P
                                dh.NotaFinal = dm.Nota3P
                                Continue For
                            End If

                            If util.CInteger(dm.Nota3P) > util.CInteger(dh.Nota11) Then
                                dh.Nota11 = dm.Nota3P
                            End If
                        Case 16
                            If ehMacau AndAlso temAvaliacaoQualitativa Then
                                dh.Nota12 = dm.Nota3P
                                dh.NotaFinal = dm.Nota3P
                                Continue For
                            End If

                            If util.CInteger(dm.Nota3P) > util.CInteger(dh.Nota12) Then
                                dh.Nota12 = dm.Nota3P
                            End If
                    End Select

                    ' Below 8 the year grade is stored, but the entry gets no IDLMN, CIF or final
                    ' grade from this enrolment.
                    If util.CInteger(dm.Nota3P) < 8 Then
                        Continue For
                    End If
                    If dm.Disciplina.ID = 12 Then ' para efeitos de disciplinas facultativas, a info Moral é ignorada
                        Continue For
                    End If

                    'Ainda que possa ser admitido a exame, guardo a info CIF
                    dh.IDLMN = dm.ID_LMN
                    ' CIF comes from the three year grades and the number of years the matrix
                    ' lists for the subject.
                    dh.CIF = MatrizSecCH.CalculaCIFDaDisciplina(dh.Nota10, dh.Nota11, dh.Nota12, 0,
                                                                matriz.DaListaAnosDisciplina(dm.Disciplina).Count)


                    '''''''''''  periodo de teste CFD
                    If (dh.SujeitaExameObrigatorio11 Or dh.SujeitaExameObrigatorio12) _
                        AndAlso Not MilaLia.Core.Extensions.Collections.Lists.IsIn(anoLetivo, New Integer() {2019, 2020, 2021, 2022}) _
                        AndAlso Not (anoLetivo = 2023 And anoMatricula = 16) Then
                        ' Reached only for subjects with a mandatory exam, outside academic years
                        ' 2019 to 2022 and outside 2023 in year 16. A zero exam grade leaves
                        ' NotaFinal untouched.
                        If dm.NotaExame = 0 Then
                            Continue For
                        End If

                        If dm.NotaExameExterno Then
                            dh.ExameExterno = dm.NotaExame
                        Else
                            dh.Exame = dm.NotaExame
                        End If

                        ' The student's exam weighting is passed as a flag telling whether it
                        ' equals 25. The exam-based grade is written only when above 9, so a lower
                        ' result keeps the previous final grade.
                        Dim ponderacaoExame = SecundarioService.GetPonderacaoExame(idAluno)
                        Dim CalculaCFDComExame = MatrizSecCH.CalculaCFDComExame(dh.CIF, dh.Exame, ponderacaoExame = 25)
                        If CalculaCFDComExame > 9 Then
                            dh.NotaFinal = CalculaCFDComExame
                        End If
                    Else
                        ' Without the exam path, the final grade becomes the CIF when it is 10 or
                        ' more.
                        If (dh.CIF > 9) Then dh.NotaFinal = dh.CIF
                    End If
                End If
            Else
                ' Unmatched subjects are added whatever their situation, with Nota3P in the slot
                ' for anoMatricula. In year 16 a numeric Nota3P is also passed as the following
                ' integer argument. NotaExame goes to the internal or external exam argument
                ' according to NotaExameExterno.
                disciplinas.Add(New DTODisciplinaDaHabilitacao(dm.Disciplina, If(anoMatricula = 14, dm.Nota3P, ""),
                                                               If(anoMatricula = 15, dm.Nota3P, ""), If(anoMatricula = 16, dm.Nota3P, ""),
                                                               If(anoMatricula = 16 And IsNumeric(dm.Nota3P), CInt(dm.Nota3P),
                                                                 0), "",
                                                               If(dm.NotaExameExterno, 0, dm.NotaExame),
                                                               If(dm.NotaExameExterno, dm.NotaExame, 0), False, False,
                                                               dm.ID_LMN))
            End If
        Next

        ' Runs after all merges, so both appended entries and years left unset compare as zero.
        disciplinas.ForEach(Sub(x) x.Nota10 = If(x.Nota10 = "", "0", x.Nota10))
        disciplinas.ForEach(Sub(x) x.Nota11 = If(x.Nota11 = "", "0", x.Nota11))
        disciplinas.ForEach(Sub(x) x.Nota12 = If(x.Nota12 = "", "0", x.Nota12))

        Return disciplinas
    End Function


End Class
End Namespace
