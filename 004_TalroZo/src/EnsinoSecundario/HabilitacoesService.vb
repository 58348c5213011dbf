' Applies the grading rules of secondary-school records to lists of per-discipline rows. Each row
' holds 10th, 11th and 12th-year grades, an exam grade, CIF and a final grade, and each of these
' is paired with a Validacao flag. The list passes skip qualitatively assessed disciplines and
' treat disciplines 11 and 12 apart, then mark columns Incorrecto, Correcto or CorrectoSemExame;
' only when cores is False do they also blank or zero the grades themselves. The passes ask
' SecundarioService which of the year ids 14, 15 and 16 a discipline lacks, matching these ids to
' the 10th, 11th and 12th-year grades, and the two calculation passes use transition results
' computed once for the whole record. The remaining members read and write records: course
' disciplines, the active record, a new record built from a curriculum, and a per-school-year
' report of students with a diploma.
Imports InovarDal
Imports TalroZo.DALDTOs
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data

Namespace EnsinoSecundario
''' <summary>
''' Holds no fields: every method builds its own SecundarioService, UtilService and data objects, so
''' calls do not affect one another through instance state.
''' </summary>
Public Class HabilitacoesService

    ''' <summary>
    ''' Maps a discipline type id to a component code by membership tests checked in order. For
    ''' example 23 gives "C", 37 gives "E" and 0 gives "CC", while an unlisted id such as 7 falls
    ''' through to an empty string.
    ''' </summary>
    Public Function DaComponenteDisciplina(idTipo As Integer) As String
        If idTipo.IsIn(1, 2, 8, 9, 21, 22) Then
            Return "G" 'Geral 
        ElseIf idTipo.IsIn(3, 4, 5, 6) Then
            Return "E" 'Específica
        ElseIf idTipo.IsIn(11, 12, 13, 14, 25, 26) Then
            Return "T" 'Técnico
        ElseIf idTipo.IsIn(10, 23, 24) Then
            ' Types 10, 23 and 24 share the "C" code with type 36, which is tested separately
            ' further down.
            Return "C"
        ElseIf idTipo = 0 Then
            Return "CC"
        ElseIf idTipo = 36 Then
            Return "C"
        ElseIf idTipo = 37 Then
            Return "E"
        Else
            Return ""
        End If

    End Function

    ''' <summary>
    ''' Maps a type id to a group letter: 2 gives "A", 4 gives "B", 5 gives "C" and 6 gives "D"; any
    ''' other id, including 0, gives an empty string.
    ''' </summary>
    Public Function DaGrupoDisciplina(idTipo As Integer) As String

        Select Case idTipo
            Case 2
                Return "A"
            Case 4
                Return "B"
            Case 5
                Return "C"
            Case 6
                Return "D"
            Case Else
                Return ""
        End Select

    End Function

    ''' <summary>
    ''' Walks the rows once and applies two rules to each row that is not qualitatively assessed and
    ''' is not discipline 11 or 12. A grade below 8 invalidates that year and all later columns, and
    ''' two negative years in a row invalidate the 12th-year grade, CIF, exam and final grade. With
    ''' cores True only the flags change; with cores False the affected grade strings are blanked as
    ''' well. Every input item ends up in the returned list, in input order.
    ''' </summary>
    Function RemoveNotasInferioresA8EApagaNegativasSeguidas(lDiscipHabilitacoesNotas As List(Of DTOHabilitacoesSecundarioNotasComCores), ByVal pkCurso As Int32, ByVal cores As Boolean) As List(Of DTOHabilitacoesSecundarioNotasComCores)

        Dim utils As New TalroZo.GLOBAL_.UtilService
        Dim listRet As New List(Of DTOHabilitacoesSecundarioNotasComCores)

        ' Loaded once per call; only its Codigo_Interno is used, for the qualitative-assessment
        ' check on every row.
        Dim curso = New DALENSINOBASICO.Curso(pkCurso)

        For Each discip_hab_nota As DTOHabilitacoesSecundarioNotasComCores In lDiscipHabilitacoesNotas

            ' Qualitatively assessed disciplines are passed through unchanged, so the numeric
            ' rules below never see their grades.
            If MacauService.IsDisciplinaAvaliacaoQualitativa(curso.Codigo_Interno, discip_hab_nota.FK_Disciplina) Then
                listRet.Add(discip_hab_nota)
                Continue For
            End If
            '12Ano - Educação Moral e Religiosa
            If discip_hab_nota.FK_Disciplina.IsIn(11, 12) Then
                ' Disciplines 11 and 12 skip every rule but are still added, keeping the output
                ' the same length as the input.
                listRet.Add(discip_hab_nota)
                Continue For
            End If

            ' IsNumeric keeps markers such as "E" out of the comparison. A 10th-year grade under 8
            ' flags this and every later column, but with cores False only the 10th-year value
            ' itself is blanked and later grades stay. Because the blanking happens first, a
            ' blanked grade no longer counts as negative in the consecutive check below.
            If IsNumeric(discip_hab_nota.Nota10_Ano) AndAlso utils.CDouble(discip_hab_nota.Nota10_Ano) < 8 Then
                discip_hab_nota.vNota10Ano = Validacao.Incorrecto
                discip_hab_nota.vNota11Ano = Validacao.Incorrecto
                discip_hab_nota.vNota12Ano = Validacao.Incorrecto
                discip_hab_nota.vCIF = Validacao.Incorrecto
                discip_hab_nota.vNotaExame = Validacao.Incorrecto
                discip_hab_nota.vNotaFinal = Validacao.Incorrecto
                If Not cores Then discip_hab_nota.Nota10_Ano = ""
            End If
            ' Same rule for the 11th year: it flags the 11th, 12th, CIF, exam and final columns
            ' and leaves the 10th-year flag as set above.
            If IsNumeric(discip_hab_nota.Nota11_Ano) AndAlso utils.CDouble(discip_hab_nota.Nota11_Ano) < 8 Then
                discip_hab_nota.vNota11Ano = Validacao.Incorrecto
                discip_hab_nota.vNota12Ano = Validacao.Incorrecto
                discip_hab_nota.vCIF = Validacao.Incorrecto
                discip_hab_nota.vNotaExame = Validacao.Incorrecto
                discip_hab_nota.vNotaFinal = Validacao.Incorrecto
                If Not cores Then discip_hab_nota.Nota11_Ano = ""
            End If
            ' Same rule for the 12th year, reaching only the 12th-year and later columns.
            If IsNumeric(discip_hab_nota.Nota12_Ano) AndAlso utils.CDouble(discip_hab_nota.Nota12_Ano) < 8 Then
                discip_hab_nota.vNota12Ano = Validacao.Incorrecto
                discip_hab_nota.vCIF = Validacao.Incorrecto
                discip_hab_nota.vNotaExame = Validacao.Incorrecto
                discip_hab_nota.vNotaFinal = Validacao.Incorrecto
                If Not cores Then discip_hab_nota.Nota12_Ano = ""
            End If

            ' count_negativas_seguidas holds the length of the current run of negative years; the
            ' negou flags remember which years were negative so the clearing step can decide about
            ' the 11th-year column.
            Dim count_negativas_seguidas As Int32 = 0
            Dim negou10, negou11, negou12 As Boolean
            negou10 = False
            negou11 = False
            negou12 = False

            ' A year counts as negative when it is non-empty, below 10 and not one of the markers
            ' "E" or "E)". The And operators do not short-circuit, so utils.CDouble is also called
            ' on empty or marker values; only the combined result decides.
            If discip_hab_nota.Nota10_Ano <> "" And utils.CDouble(discip_hab_nota.Nota10_Ano) < 10 And Not {"E", "E)"}.Contains(discip_hab_nota.Nota10_Ano) Then
                negou10 = True
                count_negativas_seguidas += 1
            End If
            ' The Else resets the run when the 11th year is not negative, which makes the count
            ' measure consecutive years. For example, a negative 10th year, a positive 11th year
            ' and a negative 12th year end at 1, not 2.
            If discip_hab_nota.Nota11_Ano <> "" And utils.CDouble(discip_hab_nota.Nota11_Ano) < 10 And Not {"E", "E)"}.Contains(discip_hab_nota.Nota11_Ano) Then
                negou11 = True
                count_negativas_seguidas += 1
            Else
                count_negativas_seguidas = 0
            End If
            ' No reset here, since nothing follows the 12th year; a negative 12th year only
            ' extends a run started at the 11th.
            If discip_hab_nota.Nota12_Ano <> "" And utils.CDouble(discip_hab_nota.Nota12_Ano) < 10 And Not {"E", "E)"}.Contains(discip_hab_nota.Nota12_Ano) Then
                negou12 = True
                count_negativas_seguidas += 1
            End If

            ' nao_tem lists the year ids (14, 15, 16) the discipline does not have in this course,
            ' so 3 - nao_tem.Count is the number of years it runs.
            Dim nao_tem = New SecundarioService().DaListaAnosQueDisciplinaNaoTem(pkCurso, discip_hab_nota.FK_Disciplina, discip_hab_nota.Fk_TipoDisciplina)

            ' Lowers the run by one when the discipline still ended with a final grade above 9.
            ' For a three-year discipline this needs a negative 12th year; for a two-year
            ' discipline, an 11th year below 11. A discipline running one year or none gets no
            ' adjustment.
            Select Case 3 - nao_tem.Count
                Case 3
                    ' Example: 10th 12, 11th 8, 12th 9 and final 10 give a run of 2, lowered to 1,
                    ' so the row is kept. With the 10th at 8 as well, the run is 3 and drops only
                    ' to 2, so the row is still cleared.
                    If utils.CDouble(discip_hab_nota.Nota12_Ano) < 10 And utils.CDouble(discip_hab_nota.NotaFinal) > 9 Then
                        count_negativas_seguidas -= 1
                    End If
                Case 2
                    ' The threshold here is 11, not 10, and the test reads the 11th-year grade
                    ' whichever years the discipline lacks.
                    If utils.CDouble(discip_hab_nota.Nota11_Ano) < 11 And utils.CDouble(discip_hab_nota.NotaFinal) > 9 Then
                        count_negativas_seguidas -= 1
                    End If
            End Select

            ' Example: 10th 9, 11th 8 and 12th 12 on a three-year discipline give a run of 2 with
            ' no adjustment, because the 12th year is not below 10, so this block runs.
            If count_negativas_seguidas > 1 Then
                ' Marks, or without colours blanks, the 11th-year grade belonging to the negative
                ' pair.
                If (negou10 And negou11) Or (negou11 And negou12) Then
                    If cores Then
                        discip_hab_nota.vNota11Ano = Validacao.Incorrecto
                    Else
                        discip_hab_nota.Nota11_Ano = ""
                    End If
                End If
                ' The 12th-year, CIF, exam and final flags are set whichever pair of years caused
                ' the run.
                discip_hab_nota.vNota12Ano = Validacao.Incorrecto
                discip_hab_nota.vCIF = Validacao.Incorrecto
                discip_hab_nota.vNotaExame = Validacao.Incorrecto
                discip_hab_nota.vNotaFinal = Validacao.Incorrecto
                ' Without colours the values themselves are cleared; CIF is numeric and set to 0
                ' rather than blanked. The 10th-year grade is never blanked by this rule.
                If Not cores Then
                    discip_hab_nota.Nota12_Ano = ""
                    discip_hab_nota.CIF = 0
                    discip_hab_nota.NotaFinal = ""
                End If
            End If

            listRet.Add(discip_hab_nota)
        Next

        Return listRet
    End Function

    ''' <summary>
    ''' Applies the same two rules as RemoveNotasInferioresA8EApagaNegativasSeguidas, with two
    ''' differences in the consecutive-negative step. A two-year discipline lacking year 14 is
    ''' tested on its 12th-year grade instead of its 11th. The 11th-year column is only touched when
    ''' the 10th and 11th years form the negative pair.
    ''' </summary>
    Function RemoveNotasInferioresA8EApagaNegativasSeguidasTecnologicos(lDiscipHabilitacoesNotas As List(Of DTOHabilitacoesSecundarioNotasComCores), ByVal pkCurso As Int32, ByVal cores As Boolean) As List(Of DTOHabilitacoesSecundarioNotasComCores)

        Dim utils As New TalroZo.GLOBAL_.UtilService
        Dim listRet As New List(Of DTOHabilitacoesSecundarioNotasComCores)

        Dim curso = New DALENSINOBASICO.Curso(pkCurso)

        For Each discip_hab_nota As DTOHabilitacoesSecundarioNotasComCores In lDiscipHabilitacoesNotas

            If MacauService.IsDisciplinaAvaliacaoQualitativa(curso.Codigo_Interno, discip_hab_nota.FK_Disciplina) Then
                listRet.Add(discip_hab_nota)
                Continue For
            End If
            '12Ano - Educação Moral e Religiosa
            If discip_hab_nota.FK_Disciplina.IsIn(11, 12) Then
                listRet.Add(discip_hab_nota)
                Continue For
            End If

            If IsNumeric(discip_hab_nota.Nota10_Ano) AndAlso utils.CDouble(discip_hab_nota.Nota10_Ano) < 8 Then
                discip_hab_nota.vNota10Ano = Validacao.Incorrecto
                discip_hab_nota.vNota11Ano = Validacao.Incorrecto
                discip_hab_nota.vNota12Ano = Validacao.Incorrecto
                discip_hab_nota.vCIF = Validacao.Incorrecto
                discip_hab_nota.vNotaExame = Validacao.Incorrecto
                discip_hab_nota.vNotaFinal = Validacao.Incorrecto
                If Not cores Then discip_hab_nota.Nota10_Ano = ""
            End If
            If IsNumeric(discip_hab_nota.Nota11_Ano) AndAlso utils.CDouble(discip_hab_nota.Nota11_Ano) < 8 Then
                discip_hab_nota.vNota11Ano = Validacao.Incorrecto
                discip_hab_nota.vNota12Ano = Validacao.Incorrecto
                discip_hab_nota.vCIF = Validacao.Incorrecto
                discip_hab_nota.vNotaExame = Validacao.Incorrecto
                discip_hab_nota.vNotaFinal = Validacao.Incorrecto
                If Not cores Then discip_hab_nota.Nota11_Ano = ""
            End If
            If IsNumeric(discip_hab_nota.Nota12_Ano) AndAlso utils.CDouble(discip_hab_nota.Nota12_Ano) < 8 Then
                discip_hab_nota.vNota12Ano = Validacao.Incorrecto
                discip_hab_nota.vCIF = Validacao.Incorrecto
                discip_hab_nota.vNotaExame = Validacao.Incorrecto
                discip_hab_nota.vNotaFinal = Validacao.Incorrecto
                If Not cores Then discip_hab_nota.Nota12_Ano = ""
            End If

            Dim count_negativas_seguidas As Int32 = 0
            Dim negou10, negou11, negou12 As Boolean
            negou10 = False
            negou11 = False
            negou12 = False

            If discip_hab_nota.Nota10_Ano <> "" And utils.CDouble(discip_hab_nota.Nota10_Ano) < 10 And Not {"E", "E)"}.Contains(discip_hab_nota.Nota10_Ano) Then
                negou10 = True
                count_negativas_seguidas += 1
            End If
            If discip_hab_nota.Nota11_Ano <> "" And utils.CDouble(discip_hab_nota.Nota11_Ano) < 10 And Not {"E", "E)"}.Contains(discip_hab_nota.Nota11_Ano) Then
                negou11 = True
                count_negativas_seguidas += 1
            Else
                count_negativas_seguidas = 0
            End If
            If discip_hab_nota.Nota12_Ano <> "" And utils.CDouble(discip_hab_nota.Nota12_Ano) < 10 And Not {"E", "E)"}.Contains(discip_hab_nota.Nota12_Ano) Then
                negou12 = True
                count_negativas_seguidas += 1
            End If

            Dim nao_tem = New SecundarioService().DaListaAnosQueDisciplinaNaoTem(pkCurso, discip_hab_nota.FK_Disciplina, discip_hab_nota.Fk_TipoDisciplina)

            Select Case 3 - nao_tem.Count
                Case 3
                    If utils.CDouble(discip_hab_nota.Nota12_Ano) < 10 And utils.CDouble(discip_hab_nota.NotaFinal) > 9 Then
                        count_negativas_seguidas -= 1
                    End If
                ' With year 14 missing, the discipline runs in the 11th and 12th years, so its
                ' last grade is the 12th-year one; otherwise the 11th-year grade is checked. Both
                ' tests use the threshold 11.
                Case 2
                    'a Area Comum era um caso de exceção em q faz no 11º e no 12º. Nao está prevista essa possibilidade
                    If nao_tem.Contains(14) Then
                        If utils.CDouble(discip_hab_nota.Nota12_Ano) < 11 And utils.CDouble(discip_hab_nota.NotaFinal) > 9 Then
                            count_negativas_seguidas -= 1
                        End If
                    Else
                        If utils.CDouble(discip_hab_nota.Nota11_Ano) < 11 And utils.CDouble(discip_hab_nota.NotaFinal) > 9 Then
                            count_negativas_seguidas -= 1
                        End If
                    End If
            End Select

            If count_negativas_seguidas > 1 Then
                ' A run formed by the 11th and 12th years flags the 12th-year and later columns
                ' but leaves the 11th-year column as it is.
                If (negou10 And negou11) Then
                    If cores Then
                        discip_hab_nota.vNota11Ano = Validacao.Incorrecto
                    Else
                        discip_hab_nota.Nota11_Ano = ""
                    End If
                End If
                discip_hab_nota.vNota12Ano = Validacao.Incorrecto
                discip_hab_nota.vCIF = Validacao.Incorrecto
                discip_hab_nota.vNotaExame = Validacao.Incorrecto
                discip_hab_nota.vNotaFinal = Validacao.Incorrecto
                If Not cores Then
                    discip_hab_nota.Nota12_Ano = ""
                    discip_hab_nota.CIF = 0
                    discip_hab_nota.NotaFinal = ""
                End If
            End If

            listRet.Add(discip_hab_nota)
        Next

        Return listRet
    End Function

    ''' <summary>
    ''' Runs a second pass driven by each row's final grade. A final grade strictly between 0 and 10
    ''' invalidates the other columns, and a final above 9 leaves the row alone. Any other value, 0
    ''' or less as utils.CDouble reads it, is treated as a missing result, unless the discipline has
    ''' an exam. Rows are changed in place and the same list is returned.
    ''' </summary>
    Function FazLimpeza(lDiscipHabilitacoesNotas As List(Of DTOHabilitacoesSecundarioNotasComCores), pkCurso As Int32, ByVal cores As Boolean) As List(Of DTOHabilitacoesSecundarioNotasComCores)
        Dim SecService As New SecundarioService
        Dim utils As New TalroZo.GLOBAL_.UtilService

        ' Only Codigo_Interno is used, for the qualitative-assessment check.
        Dim curso = New DALENSINOBASICO.Curso(pkCurso)

        For Each discip_hab_nota As DTOHabilitacoesSecundarioNotasComCores In lDiscipHabilitacoesNotas

            If MacauService.IsDisciplinaAvaliacaoQualitativa(curso.Codigo_Interno, discip_hab_nota.FK_Disciplina) Then
                Continue For
            End If
            '12Ano - Educação Moral e Religiosa
            If discip_hab_nota.FK_Disciplina.IsIn(11, 12) Then
                Continue For
            End If

            ' Rows whose final grade is the marker "E" or "E)" are left untouched.
            If {"E", "E)"}.Contains(discip_hab_nota.NotaFinal) Then
                Continue For
            End If

            Dim valor As String = discip_hab_nota.NotaFinal
            ' CIF keeps its flag in this case; the other five columns are marked and, without
            ' colours, only NotaFinal is blanked.
            If utils.CDouble(valor) < 10 AndAlso utils.CDouble(valor) > 0 Then
                discip_hab_nota.vNota10Ano = Validacao.Incorrecto
                discip_hab_nota.vNota11Ano = Validacao.Incorrecto
                discip_hab_nota.vNota12Ano = Validacao.Incorrecto
                discip_hab_nota.vNotaExame = Validacao.Incorrecto
                discip_hab_nota.vNotaFinal = Validacao.Incorrecto
                If Not cores Then discip_hab_nota.NotaFinal = ""
            ElseIf utils.CDouble(valor) > 9 Then

            Else
                ' Both course arguments receive pkCurso. When the discipline has an exam the row
                ' is skipped entirely, so no column is flagged or cleared.
                Dim tem_exame = SecService.VerificaDisciplinaComExame(discip_hab_nota.FK_Disciplina, discip_hab_nota.Fk_GrupoOpcaoDisciplinar, pkCurso, discip_hab_nota.Fk_TipoDisciplina, pkCurso)
                If tem_exame Then
                    'P555 se tem exame passa para o calculo de medias , nao é atribuido o incorrecto
                    Continue For
                End If

                Dim nao_tem = SecService.DaListaAnosQueDisciplinaNaoTem(pkCurso, discip_hab_nota.FK_Disciplina, discip_hab_nota.Fk_TipoDisciplina)

                ' The year count alone picks the failing column, regardless of which ids nao_tem
                ' holds: one year means the 10th-year grade, two the 11th and three the 12th. A
                ' discipline with none of the years matches no case and only gets the flags set
                ' after the Select.
                Select Case 3 - nao_tem.Count
                    Case 1 'nao tem 2 anos
                        discip_hab_nota.vNota10Ano = Validacao.Incorrecto
                        discip_hab_nota.vNota11Ano = Validacao.Incorrecto
                        discip_hab_nota.vNota12Ano = Validacao.Incorrecto
                        ' Markers "E" and "E)" are kept even without colours.
                        If Not cores And
                            Not {"E", "E)"}.Contains(discip_hab_nota.Nota10_Ano) Then discip_hab_nota.Nota10_Ano = ""
                    Case 2 'nao tem 1 ano
                        discip_hab_nota.vNota11Ano = Validacao.Incorrecto
                        discip_hab_nota.vNota12Ano = Validacao.Incorrecto
                        If Not cores And
                            Not {"E", "E)"}.Contains(discip_hab_nota.Nota11_Ano) Then discip_hab_nota.Nota11_Ano = ""
                    Case 3 'tem 3 anos
                        discip_hab_nota.vNota12Ano = Validacao.Incorrecto
                        If Not cores And
                            Not {"E", "E)"}.Contains(discip_hab_nota.Nota12_Ano) Then discip_hab_nota.Nota12_Ano = ""
                End Select

                ' These three flags, and the clearing of CIF, exam, final grade and Conclusao,
                ' apply to every missing-result row whichever case matched.
                discip_hab_nota.vCIF = Validacao.Incorrecto
                discip_hab_nota.vNotaExame = Validacao.Incorrecto
                discip_hab_nota.vNotaFinal = Validacao.Incorrecto
                If Not cores Then
                    discip_hab_nota.CIF = 0
                    discip_hab_nota.Nota_Exame = ""
                    discip_hab_nota.NotaFinal = ""
                    discip_hab_nota.Conclusao = ""
                End If
            End If
        Next


        ' Returns the list it received, with its items changed in place.
        Return lDiscipHabilitacoesNotas
    End Function

    ''' <summary>
    ''' Technological counterpart of FazLimpeza. It does not skip marker final grades first and does
    ''' not consult the exam check, so a row with a missing result is always cleared. In the
    ''' two-year case, a discipline lacking year 14 has its 12th-year column treated as the failing
    ''' one.
    ''' </summary>
    Function FazLimpezaTecnologico(lDiscipHabilitacoesNotas As List(Of DTOHabilitacoesSecundarioNotasComCores), pkCurso As Int32, ByVal cores As Boolean) As List(Of DTOHabilitacoesSecundarioNotasComCores)
        Dim SecService As New SecundarioService
        Dim utils As New TalroZo.GLOBAL_.UtilService

        Dim curso = New DALENSINOBASICO.Curso(pkCurso)

        For Each discip_hab_nota As DTOHabilitacoesSecundarioNotasComCores In lDiscipHabilitacoesNotas

            If MacauService.IsDisciplinaAvaliacaoQualitativa(curso.Codigo_Interno, discip_hab_nota.FK_Disciplina) Then
                Continue For
            End If
            '12Ano - Educação Moral e Religiosa
            If discip_hab_nota.FK_Disciplina.IsIn(11, 12) Then
                Continue For
            End If

            Dim valor As String = discip_hab_nota.NotaFinal
            If utils.CDouble(valor) < 10 AndAlso utils.CDouble(valor) > 0 Then
                discip_hab_nota.vNota10Ano = Validacao.Incorrecto
                discip_hab_nota.vNota11Ano = Validacao.Incorrecto
                discip_hab_nota.vNota12Ano = Validacao.Incorrecto
                discip_hab_nota.vNotaExame = Validacao.Incorrecto
                discip_hab_nota.vNotaFinal = Validacao.Incorrecto
                If Not cores Then discip_hab_nota.NotaFinal = ""
            ElseIf utils.CDouble(valor) > 9 Then

            Else
                Dim nao_tem = SecService.DaListaAnosQueDisciplinaNaoTem(pkCurso, discip_hab_nota.FK_Disciplina, discip_hab_nota.Fk_TipoDisciplina)

                Select Case 3 - nao_tem.Count
                    Case 1 'nao tem 2 anos
                        discip_hab_nota.vNota10Ano = Validacao.Incorrecto
                        discip_hab_nota.vNota11Ano = Validacao.Incorrecto
                        discip_hab_nota.vNota12Ano = Validacao.Incorrecto
                        If Not cores And
                            Not {"E", "E)"}.Contains(discip_hab_nota.Nota10_Ano) Then discip_hab_nota.Nota10_Ano = ""
                    Case 2                         'nao tem 1 ano
                        ' With year 14 missing, the two years are the 11th and 12th, so only the
                        ' 12th-year flag is set and the 11th keeps its flag.
                        If nao_tem.Contains(14) Then
                            discip_hab_nota.vNota12Ano = Validacao.Incorrecto
                            If Not cores And
                            Not {"E", "E)"}.Contains(discip_hab_nota.Nota12_Ano) Then discip_hab_nota.Nota12_Ano = ""
                        Else
                            discip_hab_nota.vNota11Ano = Validacao.Incorrecto
                            discip_hab_nota.vNota12Ano = Validacao.Incorrecto
                            If Not cores And
                            Not {"E", "E)"}.Contains(discip_hab_nota.Nota11_Ano) Then discip_hab_nota.Nota11_Ano = ""
                        End If
                    Case 3 'tem 3 anos
                        discip_hab_nota.vNota12Ano = Validacao.Incorrecto
                        If Not cores And
                            Not {"E", "E)"}.Contains(discip_hab_nota.Nota12_Ano) Then discip_hab_nota.Nota12_Ano = ""
                End Select

                discip_hab_nota.vCIF = Validacao.Incorrecto
                discip_hab_nota.vNotaExame = Validacao.Incorrecto
                discip_hab_nota.vNotaFinal = Validacao.Incorrecto
                If Not cores Then
                    discip_hab_nota.CIF = 0
                    discip_hab_nota.Nota_Exame = ""
                    discip_hab_nota.NotaFinal = ""
                    discip_hab_nota.Conclusao = ""
                End If
            End If
        Next


        Return lDiscipHabilitacoesNotas
    End Function

    ''' <summary>
    ''' Computes CIF and the final grade for each row and sets the flags. A row whose offered,
    ''' non-marker years all have non-zero grades gets a rounded average, optionally combined with
    ''' an exam grade. Any other row is judged year by year against transition results computed up
    ''' front for the whole record. The list must not be empty, since the record and student are
    ''' read from its first item.
    ''' </summary>
    Function CalculaOsCalculos(lDiscipHabilitacoesNotas As List(Of DTOHabilitacoesSecundarioNotasComCores), pkCurso As Int32, ByVal cores As Boolean) As List(Of DTOHabilitacoesSecundarioNotasComCores)

        Dim SecService As New SecundarioService
        Dim utils As New TalroZo.GLOBAL_.UtilService

        ' Transition checks receive the whole record converted with ToNotas, so they reflect all
        ' disciplines at once, not the row being processed.
        Dim lNotas = lDiscipHabilitacoesNotas.Select(Function(x) x.ToNotas).ToList
        ' Computed once per call for cumulative year sets: up to the 10th, the 11th and the 12th
        ' year. A True result means a negative grade in that year is not flagged or blanked below.
        Dim discip_hab10_calc As Boolean = SecService.CalculaTransicaoDeAnoParaAutomatismo(lNotas, pkCurso, {14}.ToList)
        Dim discip_hab11_calc As Boolean = SecService.CalculaTransicaoDeAnoParaAutomatismo(lNotas, pkCurso, {14, 15}.ToList)
        Dim discip_hab12_calc As Boolean = SecService.CalculaTransicaoDeAnoParaAutomatismo(lNotas, pkCurso, {14, 15, 16}.ToList)
        ' First() throws on an empty list; every row is taken to belong to the same record and
        ' student.
        Dim habil = New DALIDENT.HabilitacoesSecundario(lDiscipHabilitacoesNotas.First().FK_HabilitacaoSecundario)

        ' Holds the first school year in which the student attended each year id; their maximum
        ' decides below which exam flag applies.
        Dim ano_letivo_10 = SecundarioService.GetPrimeiroAnoLetivoDeFrequenciaDoAno(habil.Fk_Aluno, 14)
        Dim ano_letivo_11 = SecundarioService.GetPrimeiroAnoLetivoDeFrequenciaDoAno(habil.Fk_Aluno, 15)
        Dim ano_letivo_12 = SecundarioService.GetPrimeiroAnoLetivoDeFrequenciaDoAno(habil.Fk_Aluno, 16)

        ' Discipline 185's Exame11 switches the exam rule for type-4 disciplines and for 185
        ' itself; when 185 is absent the switch stays off.
        Dim exame_AMF As Boolean = False
        Dim item_exame_AMF = lDiscipHabilitacoesNotas.Find(Function(x) x.FK_Disciplina = 185)
        If item_exame_AMF IsNot Nothing Then
            exame_AMF = item_exame_AMF.Exame11
        End If

        Dim curso = New DALENSINOBASICO.Curso(pkCurso)

        For Each discip_hab_nota As DTOHabilitacoesSecundarioNotasComCores In lDiscipHabilitacoesNotas

            If MacauService.IsDisciplinaAvaliacaoQualitativa(curso.Codigo_Interno, discip_hab_nota.FK_Disciplina) Then
                Continue For
            End If
            '12Ano - Educação Moral e Religiosa
            If discip_hab_nota.FK_Disciplina = 12 Then
                Continue For
            End If


            ' Discipline 11 takes its 10th-year grade as both CIF and final grade, with no average
            ' or validation; discipline 12 was skipped just above.
            If discip_hab_nota.FK_Disciplina = 11 Then
                discip_hab_nota.CIF = utils.CDouble(discip_hab_nota.Nota10_Ano)
                discip_hab_nota.NotaFinal = discip_hab_nota.Nota10_Ano
                Continue For
            End If

            ' The exam requirement comes from the course configuration and may be replaced twice
            ' below: first by the 185 switch, then by the school-year rule, which wins when it
            ' applies.
            Dim tem_exame As Boolean = SecService.VerificaDisciplinaComExame(discip_hab_nota.FK_Disciplina, discip_hab_nota.Fk_GrupoOpcaoDisciplinar, pkCurso, discip_hab_nota.Fk_TipoDisciplina, pkCurso)

            If exame_AMF And (discip_hab_nota.Fk_TipoDisciplina = 4 Or discip_hab_nota.FK_Disciplina = 185) Then
                tem_exame = discip_hab_nota.Exame11
            End If

            ' Only non-zero values enter lNotasMedia, so its count is the number of years with a
            ' usable grade.
            Dim nota_10_Ano As Double = utils.CDouble(discip_hab_nota.Nota10_Ano)
            Dim nota_11_Ano As Double = utils.CDouble(discip_hab_nota.Nota11_Ano)
            Dim nota_12_Ano As Double = utils.CDouble(discip_hab_nota.Nota12_Ano)

            ' Zero grades add nothing to the sum, so dividing it by lNotasMedia.Count averages
            ' only the non-zero grades.
            Dim nota_media_soma As Double = nota_10_Ano + nota_11_Ano + nota_12_Ano

            Dim lNotasMedia As New List(Of Double)

            If nota_10_Ano <> 0 Then lNotasMedia.Add(nota_10_Ano)
            If nota_11_Ano <> 0 Then lNotasMedia.Add(nota_11_Ano)
            If nota_12_Ano <> 0 Then lNotasMedia.Add(nota_12_Ano)


            ' qtd_n_embaixo_sempre_tinguindo_no_mesmo_ano_em_casos_exepcionais starts as the
            ' number of years the discipline runs and loses one for each year marked "E" or "E)".
            ' This gives the number of grades the average expects; for example, a three-year
            ' discipline with an 11th year of "E" expects 2.
            Dim nao_tem = SecService.DaListaAnosQueDisciplinaNaoTem(pkCurso, discip_hab_nota.FK_Disciplina, discip_hab_nota.Fk_TipoDisciplina)

            Dim qtd_n_embaixo_sempre_tinguindo_no_mesmo_ano_em_casos_exepcionais As Integer = 3 - nao_tem.Count
            'Se a Disciplina NAO é da A.Comum e está fixa no 10º, 11º e 12º anos
            'não terá notas negativas seguidas ao mesmo aluno na mesma disciplina, pois a partir do nosso poder computacional alcansavel
            'é impossivel (para já), porque será apenas uma disciplina por ano que o aluno tem, a excepção era a A.Comum em q 
            'um aluno poderia fazer dois anos seguidos, que nao está atribuido uma funcionalidade para esse caso excepcional.
            If {"E", "E)"}.Contains(discip_hab_nota.Nota10_Ano) Then
                qtd_n_embaixo_sempre_tinguindo_no_mesmo_ano_em_casos_exepcionais -= 1
            End If
            If {"E", "E)"}.Contains(discip_hab_nota.Nota11_Ano) Then
                qtd_n_embaixo_sempre_tinguindo_no_mesmo_ano_em_casos_exepcionais -= 1
            End If
            If {"E", "E)"}.Contains(discip_hab_nota.Nota12_Ano) Then
                qtd_n_embaixo_sempre_tinguindo_no_mesmo_ano_em_casos_exepcionais -= 1
            End If

            ' True when GetPonderacaoExame returns 25 for the student; it selects
            ' CalculaMedia75x25 over CalculaMedia.
            Dim MeioX25 As Boolean = SecundarioService.GetPonderacaoExame(habil.Fk_Aluno) = 25
            ' When the latest of the three first-attendance years reaches the threshold, the exam
            ' requirement comes only from the row's own flags. Type-4 disciplines and 185 use
            ' Exame11, the rest use Exame12, and this overrides both earlier values.
            If {ano_letivo_10, ano_letivo_11, ano_letivo_12}.Max() >= 2023 Then
                If discip_hab_nota.Fk_TipoDisciplina = 4 OrElse discip_hab_nota.FK_Disciplina = 185 Then
                    tem_exame = discip_hab_nota.Exame11
                Else
                    tem_exame = discip_hab_nota.Exame12
                End If
            End If

            'DOIS ANOS COM NOTAS
            If qtd_n_embaixo_sempre_tinguindo_no_mesmo_ano_em_casos_exepcionais = lNotasMedia.Count Then

                ' This branch runs when the count of non-zero grades equals the expected count,
                ' for example 12, 13 and 14 on a three-year discipline. An external student with
                ' an exam grade above 9 takes that exam grade as the final grade, with no CIF or
                ' flag changes.
                If discip_hab_nota.externo AndAlso utils.CDouble(discip_hab_nota.Nota_Exame) > 9 Then
                    discip_hab_nota.NotaFinal = discip_hab_nota.Nota_Exame
                Else

                    ' Rounds half away from zero. For example, 9, 10 and 12 give 31 / 3 = 10.33,
                    ' so 10; 10 and 11 give 10.5, so 11. A count of 0 yields 0.
                    Dim nota_media As Double = If(lNotasMedia.Count = 0, 0, Math.Round(nota_media_soma / lNotasMedia.Count, 0, MidpointRounding.AwayFromZero))

                    ' A zero average leaves the row untouched and moves on to the next one.
                    If nota_media = 0 Then Continue For
                    ' CIF is the rounded average before any exam weighting.
                    discip_hab_nota.CIF = nota_media

                    If tem_exame Then
                        ' An exam is required, but the exam grade is 0 and the average passes. The
                        ' row is marked CorrectoSemExame and NotaFinal is not changed. The year
                        ' flag goes to the 11th year when two grades are expected, otherwise to
                        ' the 12th.
                        If utils.CDouble(discip_hab_nota.Nota_Exame) = 0 And nota_media > 9 Then
                            'nao tem exame mas passa sem exame
                            If qtd_n_embaixo_sempre_tinguindo_no_mesmo_ano_em_casos_exepcionais = 2 Then
                                discip_hab_nota.vNota11Ano = Validacao.CorrectoSemExame
                                discip_hab_nota.vCIF = Validacao.CorrectoSemExame
                                discip_hab_nota.vNotaExame = Validacao.CorrectoSemExame
                                discip_hab_nota.vNotaFinal = Validacao.CorrectoSemExame
                            Else
                                discip_hab_nota.vNota12Ano = Validacao.CorrectoSemExame
                                discip_hab_nota.vCIF = Validacao.CorrectoSemExame
                                discip_hab_nota.vNotaExame = Validacao.CorrectoSemExame
                                discip_hab_nota.vNotaFinal = Validacao.CorrectoSemExame
                            End If

                            Continue For
                        End If

                        ' nota_media is replaced by the exam-weighted value, which the final grade
                        ' and the below-10 test then use.
                        If MeioX25 Then
                            nota_media = ClassificacoesService.CalculaMedia75x25(nota_media, utils.CDouble(discip_hab_nota.Nota_Exame))
                        Else
                            nota_media = ClassificacoesService.CalculaMedia(nota_media, utils.CDouble(discip_hab_nota.Nota_Exame))
                        End If
                        ' NotaFinal is only ever raised, never lowered: a stored 14 with a
                        ' computed 13 stays 14.
                        If nota_media > utils.CDouble(discip_hab_nota.NotaFinal) Then
                            discip_hab_nota.NotaFinal = nota_media
                        End If
                    Else
                        If nota_media > utils.CDouble(discip_hab_nota.NotaFinal) Then
                            discip_hab_nota.NotaFinal = nota_media
                        End If
                    End If


                    ' Uses the possibly exam-weighted average, so a CIF of 10 that drops to 9
                    ' after weighting still fails here.
                    If nota_media < 10 Then
                        discip_hab_nota.vNota12Ano = Validacao.Incorrecto
                        discip_hab_nota.vCIF = Validacao.Incorrecto
                        discip_hab_nota.vNotaFinal = Validacao.Incorrecto
                        discip_hab_nota.vNotaExame = Validacao.Incorrecto
                        '2023-05-23 LIMPEZA E COR do ano retido incorrecto
                        If qtd_n_embaixo_sempre_tinguindo_no_mesmo_ano_em_casos_exepcionais <> 3 Then
                            ' For a row expecting fewer than three grades, the 11th-year column is
                            ' also taken as the failed one.
                            discip_hab_nota.vNota11Ano = Validacao.Incorrecto
                        End If
                        ' Without colours, the 12th-year grade and Conclusao are emptied as well,
                        ' and the 11th-year grade under the same rule as its flag.
                        If Not cores Then
                            discip_hab_nota.Nota_Exame = ""
                            discip_hab_nota.NotaFinal = ""
                            discip_hab_nota.CIF = 0
                            discip_hab_nota.Nota12_Ano = ""
                            discip_hab_nota.Conclusao = ""
                            '2023-05-23 LIMPEZA do ano retido incorrecto
                            If qtd_n_embaixo_sempre_tinguindo_no_mesmo_ano_em_casos_exepcionais <> 3 Then
                                discip_hab_nota.Nota11_Ano = ""
                            End If
                        End If
                    End If

                End If

            Else ' ENOVADO UM OU DOIS ANOS
                'ANO RETIDO
                Dim nota_final As Double = New GLOBAL_.UtilService().CDouble(discip_hab_nota.NotaFinal)
                'Marca as transições em que o aluno transicionou

                If Not nao_tem.Contains(14) Then
                    ' Reached when the counts differ, meaning some expected year has no non-zero
                    ' grade. Each year the discipline has is checked on its own: a grade below 10
                    ' not covered by a True transition result flags that year and every later
                    ' column.
                    If nota_10_Ano < 10 And Not discip_hab10_calc Then
                        discip_hab_nota.vNota10Ano = Validacao.Incorrecto
                        discip_hab_nota.vNota11Ano = Validacao.Incorrecto
                        discip_hab_nota.vNota12Ano = Validacao.Incorrecto
                        discip_hab_nota.vCIF = Validacao.Incorrecto
                        discip_hab_nota.vNotaExame = Validacao.Incorrecto
                        discip_hab_nota.vNotaFinal = Validacao.Incorrecto
                    End If
                End If

                If Not nao_tem.Contains(15) Then
                    If nota_11_Ano < 10 And Not discip_hab11_calc Then
                        discip_hab_nota.vNota11Ano = Validacao.Incorrecto
                        discip_hab_nota.vNota12Ano = Validacao.Incorrecto
                        discip_hab_nota.vCIF = Validacao.Incorrecto
                        discip_hab_nota.vNotaExame = Validacao.Incorrecto
                        discip_hab_nota.vNotaFinal = Validacao.Incorrecto
                    End If
                End If

                If Not nao_tem.Contains(16) Then
                    ' The 12th year also fails when the stored final grade is below 10, even with
                    ' a passing 12th-year grade.
                    If (nota_12_Ano < 10 Or nota_final < 10) And Not discip_hab12_calc Then
                        discip_hab_nota.vNota12Ano = Validacao.Incorrecto
                        discip_hab_nota.vCIF = Validacao.Incorrecto
                        discip_hab_nota.vNotaExame = Validacao.Incorrecto
                        discip_hab_nota.vNotaFinal = Validacao.Incorrecto
                    End If
                End If

                ' For a discipline running all three years, CIF is always flagged in this branch
                ' and zeroed without colours.
                If nao_tem.Count = 0 Then
                    If Not cores Then discip_hab_nota.CIF = 0
                    discip_hab_nota.vCIF = Validacao.Incorrecto
                End If

                ' A stored final grade above 9 overrides every flag set above with Correcto,
                ' including CIF. Otherwise only the final-grade flag is set to Incorrecto and the
                ' year flags stay as computed.
                If nota_final > 9 Then
                    discip_hab_nota.vNota10Ano = Validacao.Correcto
                    discip_hab_nota.vNota11Ano = Validacao.Correcto
                    discip_hab_nota.vNota12Ano = Validacao.Correcto
                    discip_hab_nota.vCIF = Validacao.Correcto
                    discip_hab_nota.vNotaExame = Validacao.Correcto
                    discip_hab_nota.vNotaFinal = Validacao.Correcto
                Else
                    discip_hab_nota.vNotaFinal = Validacao.Incorrecto
                End If

                ' Blanking reuses the per-year tests, ignoring nao_tem and the Correcto reset
                ' above. Without colours, a negative year without transition is emptied even when
                ' the final grade passes.
                If Not cores Then
                    If nota_10_Ano < 10 And Not discip_hab10_calc Then
                        discip_hab_nota.Nota10_Ano = ""
                    End If
                    If nota_11_Ano < 10 And Not discip_hab11_calc Then
                        discip_hab_nota.Nota11_Ano = ""
                    End If
                    If nota_12_Ano < 10 And Not discip_hab12_calc Then
                        discip_hab_nota.Nota12_Ano = ""
                    End If
                    If nota_final < 10 Then
                        discip_hab_nota.NotaFinal = ""
                        discip_hab_nota.Conclusao = ""
                    End If
                End If

            End If


        Next

        ' Returns the input list, changed in place.
        Return lDiscipHabilitacoesNotas
    End Function


    ''' <summary>
    ''' Technological and artistic counterpart of CalculaOsCalculos without any exam handling: the
    ''' rounded average is used directly. eArtistico picks the transition rule. For types 24 and 26,
    ''' it also lets a per-row offer configuration replace nao_tem. No record or student lookup is
    ''' done, so school years play no part.
    ''' </summary>
    Function CalculaOsCalculosTecnologicos(lDiscipHabilitacoesNotas As List(Of DTOHabilitacoesSecundarioNotasComCores), pkCurso As Int32, ByVal cores As Boolean, eArtistico As Boolean) As List(Of DTOHabilitacoesSecundarioNotasComCores)

        Dim SecService As New SecundarioService
        Dim utils As New TalroZo.GLOBAL_.UtilService

        Dim lNotas = lDiscipHabilitacoesNotas.Select(Function(x) x.ToNotas).ToList
        ' These defaults are always overwritten by one of the two transition rules below.
        Dim discip_hab10_calc As Boolean = False
        Dim discip_hab11_calc As Boolean = False
        Dim discip_hab12_calc As Boolean = False

        If eArtistico Then
            discip_hab10_calc = SecService.CalculaTransicaoDeAnoArtistico(lNotas, pkCurso, {14}.ToList)
            discip_hab11_calc = SecService.CalculaTransicaoDeAnoArtistico(lNotas, pkCurso, {14, 15}.ToList)
            discip_hab12_calc = SecService.CalculaTransicaoDeAnoArtistico(lNotas, pkCurso, {14, 15, 16}.ToList)
        Else
            discip_hab10_calc = SecService.CalculaTransicaoDeAnoParaAutomatismo(lNotas, pkCurso, {14}.ToList)
            discip_hab11_calc = SecService.CalculaTransicaoDeAnoParaAutomatismo(lNotas, pkCurso, {14, 15}.ToList)
            discip_hab12_calc = SecService.CalculaTransicaoDeAnoParaAutomatismo(lNotas, pkCurso, {14, 15, 16}.ToList)
        End If

        Dim curso = New DALENSINOBASICO.Curso(pkCurso)

        For Each discip_hab_nota As DTOHabilitacoesSecundarioNotasComCores In lDiscipHabilitacoesNotas

            If MacauService.IsDisciplinaAvaliacaoQualitativa(curso.Codigo_Interno, discip_hab_nota.FK_Disciplina) Then
                Continue For
            End If
            '12Ano - Educação Moral e Religiosa
            If discip_hab_nota.FK_Disciplina = 12 Then
                Continue For
            End If

            If discip_hab_nota.FK_Disciplina = 11 Then
                discip_hab_nota.CIF = utils.CDouble(discip_hab_nota.Nota10_Ano)
                discip_hab_nota.NotaFinal = discip_hab_nota.Nota10_Ano
                Continue For
            End If

            Dim nota_10_Ano As Double = utils.CDouble(discip_hab_nota.Nota10_Ano)
            Dim nota_11_Ano As Double = utils.CDouble(discip_hab_nota.Nota11_Ano)
            Dim nota_12_Ano As Double = utils.CDouble(discip_hab_nota.Nota12_Ano)

            Dim nota_media_soma As Double = nota_10_Ano + nota_11_Ano + nota_12_Ano

            Dim lNotasMedia As New List(Of Double)

            If nota_10_Ano <> 0 Then lNotasMedia.Add(nota_10_Ano)
            If nota_11_Ano <> 0 Then lNotasMedia.Add(nota_11_Ano)
            If nota_12_Ano <> 0 Then lNotasMedia.Add(nota_12_Ano)


            Dim nao_tem = SecService.DaListaAnosQueDisciplinaNaoTem(pkCurso, discip_hab_nota.FK_Disciplina, discip_hab_nota.Fk_TipoDisciplina)

            If eArtistico And (discip_hab_nota.Fk_TipoDisciplina.IsIn(24, 26)) Then 'conforme a configuração do aluno
                ' The configuration is loaded by the row's PK_HabilitacaoSecundarioNotas. When it
                ' is not new, its three offer flags rebuild nao_tem from scratch, overriding the
                ' course matrix. For example, Oferta10 False with the others True gives nao_tem
                ' {14}, so the discipline counts as running two years.
                Dim config_artistico = ConfigOfertasArticulado.LoadConfig(discip_hab_nota.PK_HabilitacaoSecundarioNotas)
                If Not config_artistico.IsNew Then
                    nao_tem = New List(Of Int32)
                    If Not config_artistico.Oferta10 Then nao_tem.Add(14)
                    If Not config_artistico.Oferta11 Then nao_tem.Add(15)
                    If Not config_artistico.Oferta12 Then nao_tem.Add(16)
                End If
            End If

            ' Sets the expected grade count, minus one per "E" or "E)" marker, as in
            ' CalculaOsCalculos.
            Dim qtd_n_embaixo_sempre_tinguindo_no_mesmo_ano_em_casos_exepcionais As Integer = 3 - nao_tem.Count

            If {"E", "E)"}.Contains(discip_hab_nota.Nota10_Ano) Then
                qtd_n_embaixo_sempre_tinguindo_no_mesmo_ano_em_casos_exepcionais -= 1
            End If
            If {"E", "E)"}.Contains(discip_hab_nota.Nota11_Ano) Then
                qtd_n_embaixo_sempre_tinguindo_no_mesmo_ano_em_casos_exepcionais -= 1
            End If
            If {"E", "E)"}.Contains(discip_hab_nota.Nota12_Ano) Then
                qtd_n_embaixo_sempre_tinguindo_no_mesmo_ano_em_casos_exepcionais -= 1
            End If

            ' When all expected grades are present, the rounded average becomes CIF and, if higher
            ' than the stored value, the final grade.
            If qtd_n_embaixo_sempre_tinguindo_no_mesmo_ano_em_casos_exepcionais = lNotasMedia.Count Then

                ' Rounds half away from zero over the non-zero grades only, so 10 and 11 give 11.
                Dim nota_media As Double = If(lNotasMedia.Count = 0, 0, Math.Round(nota_media_soma / lNotasMedia.Count, 0, MidpointRounding.AwayFromZero))

                If nota_media = 0 Then Continue For
                discip_hab_nota.CIF = nota_media

                If nota_media > utils.CDouble(discip_hab_nota.NotaFinal) Then
                    discip_hab_nota.NotaFinal = nota_media
                End If

                ' Failure handling matches the general version: a row expecting three grades keeps
                ' its 11th-year column.
                If nota_media < 10 Then
                    discip_hab_nota.vNota12Ano = Validacao.Incorrecto
                    discip_hab_nota.vCIF = Validacao.Incorrecto
                    discip_hab_nota.vNotaFinal = Validacao.Incorrecto
                    discip_hab_nota.vNotaExame = Validacao.Incorrecto
                    If qtd_n_embaixo_sempre_tinguindo_no_mesmo_ano_em_casos_exepcionais <> 3 Then
                        discip_hab_nota.vNota11Ano = Validacao.Incorrecto
                    End If
                    If Not cores Then
                        discip_hab_nota.Nota_Exame = ""
                        discip_hab_nota.NotaFinal = ""
                        discip_hab_nota.CIF = 0
                        discip_hab_nota.Nota12_Ano = ""
                        discip_hab_nota.Conclusao = ""
                        If qtd_n_embaixo_sempre_tinguindo_no_mesmo_ano_em_casos_exepcionais <> 3 Then
                            discip_hab_nota.Nota11_Ano = ""
                        End If
                    End If
                End If

            Else ' ENOVADO UM OU DOIS ANOS
                'ANO RETIDO
                Dim nota_final As Double = New GLOBAL_.UtilService().CDouble(discip_hab_nota.NotaFinal)
                'Marca as transições em que o aluno transicionou

                If Not nao_tem.Contains(14) Then
                    ' Each offered year is checked against the transition result from the rule
                    ' chosen by eArtistico.
                    If nota_10_Ano < 10 And Not discip_hab10_calc Then
                        discip_hab_nota.vNota10Ano = Validacao.Incorrecto
                        discip_hab_nota.vNota11Ano = Validacao.Incorrecto
                        discip_hab_nota.vNota12Ano = Validacao.Incorrecto
                        discip_hab_nota.vCIF = Validacao.Incorrecto
                        discip_hab_nota.vNotaExame = Validacao.Incorrecto
                        discip_hab_nota.vNotaFinal = Validacao.Incorrecto
                    End If
                End If

                If Not nao_tem.Contains(15) Then
                    If nota_11_Ano < 10 And Not discip_hab11_calc Then
                        discip_hab_nota.vNota11Ano = Validacao.Incorrecto
                        discip_hab_nota.vNota12Ano = Validacao.Incorrecto
                        discip_hab_nota.vCIF = Validacao.Incorrecto
                        discip_hab_nota.vNotaExame = Validacao.Incorrecto
                        discip_hab_nota.vNotaFinal = Validacao.Incorrecto
                    End If
                End If

                If Not nao_tem.Contains(16) Then
                    If (nota_12_Ano < 10 Or nota_final < 10) And Not discip_hab12_calc Then
                        discip_hab_nota.vNota12Ano = Validacao.Incorrecto
                        discip_hab_nota.vCIF = Validacao.Incorrecto
                        discip_hab_nota.vNotaExame = Validacao.Incorrecto
                        discip_hab_nota.vNotaFinal = Validacao.Incorrecto
                    End If
                End If


                ' Unlike the general version, a three-year discipline without colours also loses
                ' its final grade and Conclusao here.
                If nao_tem.Count = 0 Then
                    If Not cores Then
                        discip_hab_nota.CIF = 0
                        discip_hab_nota.NotaFinal = ""
                        discip_hab_nota.Conclusao = ""
                    End If
                    discip_hab_nota.vCIF = Validacao.Incorrecto
                End If

                ' nota_final was read before any blanking, so a stored final above 9 still resets
                ' every flag to Correcto.
                If nota_final > 9 Then
                    discip_hab_nota.vNota10Ano = Validacao.Correcto
                    discip_hab_nota.vNota11Ano = Validacao.Correcto
                    discip_hab_nota.vNota12Ano = Validacao.Correcto
                    discip_hab_nota.vCIF = Validacao.Correcto
                    discip_hab_nota.vNotaExame = Validacao.Correcto
                    discip_hab_nota.vNotaFinal = Validacao.Correcto
                Else
                    discip_hab_nota.vNotaFinal = Validacao.Incorrecto
                End If

                ' Per-year blanking works as in the general version, independent of the Correcto
                ' reset.
                If Not cores Then
                    If nota_10_Ano < 10 And Not discip_hab10_calc Then
                        discip_hab_nota.Nota10_Ano = ""
                    End If
                    If nota_11_Ano < 10 And Not discip_hab11_calc Then
                        discip_hab_nota.Nota11_Ano = ""
                    End If
                    If nota_12_Ano < 10 And Not discip_hab12_calc Then
                        discip_hab_nota.Nota12_Ano = ""
                    End If

                    If nota_final < 10 Then
                        discip_hab_nota.NotaFinal = ""
                        discip_hab_nota.Conclusao = ""
                    End If
                End If

            End If

        Next

        Return lDiscipHabilitacoesNotas
    End Function

    ''' <summary>
    ''' Sets all six flags of every row to Correcto without touching any grade, and returns the same
    ''' list.
    ''' </summary>
    Function AlteraCorreccaoNotas(lista As List(Of DTOHabilitacoesSecundarioNotasComCores)) As List(Of DTOHabilitacoesSecundarioNotasComCores)

        For Each disch In lista
            disch.vNota10Ano = Validacao.Correcto
            disch.vNota11Ano = Validacao.Correcto
            disch.vNota12Ano = Validacao.Correcto
            disch.vNotaExame = Validacao.Correcto
            disch.vNotaFinal = Validacao.Correcto
            disch.vCIF = Validacao.Correcto
        Next

        Return lista
    End Function

    ''' <summary>
    ''' Loads the grade row by id, replaces only its Fk_TipoDisciplina and saves it; its other
    ''' fields keep their stored values.
    ''' </summary>
    Public Sub SaveTipo(idHabNota As Int32, idTipo As Int32)
        Dim HabNota = New DALIDENT.HabilitacoesSecundarioNota(idHabNota)
        HabNota.Fk_TipoDisciplina = idTipo
        HabNota.Save()
    End Sub

    ''' <summary>
    ''' Lists each curriculum entry of a course with its discipline names, order, option group and
    ''' type. Inner joins drop entries without a type correspondence, and an entry with several
    ''' correspondences appears once per correspondence.
    ''' </summary>
    Function DaDisciplinasDoCursoParaHabilitacoes(idCurso As Int32) As List(Of DTODisciplinasTurmaSecundario)
        Dim dt = DALENSINOBASICO.DB.Select(
           DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina,
           DALENSINOBASICO.MatrizCurricular.Columns.Pk_MatrizCurricular,
           DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar,
           DALENSINOBASICO.Disciplina.Columns.NomeExtenso,
           DALENSINOBASICO.Disciplina.Columns.NomeReduzido,
           DALENSINOBASICO.MatrizCurricular.Columns.Ordem,
           DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina) _
        .From(DALENSINOBASICO.Curso.Schema) _
        .InnerJoin(DALENSINOBASICO.MatrizCurricular.Fk_CursoColumn, DALENSINOBASICO.Curso.Pk_CursoColumn) _
        .InnerJoin(DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn) _
        .InnerJoin(DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn) _
        .Where(DALENSINOBASICO.Curso.Columns.Pk_Curso).IsEqualTo(idCurso) _
        .ExecuteDataSet().Tables(0)

        Dim lista As New List(Of DTODisciplinasTurmaSecundario)
        For Each r As DataRow In dt.Rows
            ' CInt and CStr throw on DBNull, so every selected column must be filled; the
            ' remaining constructor arguments are fixed values.
            Dim idDisciplina = CInt(r(DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina))
            Dim idDCT = CInt(r(DALENSINOBASICO.MatrizCurricular.Columns.Pk_MatrizCurricular))
            Dim idGrupo = CInt(r(DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar))
            Dim nomeE = CStr(r(DALENSINOBASICO.Disciplina.Columns.NomeExtenso))
            Dim nomeR = CStr(r(DALENSINOBASICO.Disciplina.Columns.NomeReduzido))
            Dim ordem = CInt(r(DALENSINOBASICO.MatrizCurricular.Columns.Ordem))
            Dim idTipo = CInt(r(DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina))
            lista.Add(New DTODisciplinasTurmaSecundario(idDisciplina, 0, idDCT, 0, idGrupo, nomeE, nomeR, ordem, "", 0, 0, 0, False, idTipo, False))
        Next

        Return lista
    End Function


    ''' <summary>
    ''' Finds the student's active record and returns the DTO built by AlunoService. The query reads
    ''' Fk_Curriculo and passes that value as the second argument of DaHabilitacoesSecundario.
    ''' </summary>
    Function DaHabilitacaoActivaSecundario(idAluno As Int32) As DTOHabilitacoesSecundario

        ' Activo is compared with IsNotEqualTo(0), so any non-zero value counts as active; with
        ' several active records only the first cell read is used.
        Dim idHab As Integer = DALIDENT.DB.Select(DALIDENT.HabilitacoesSecundario.Columns.Fk_Curriculo) _
            .From(DALIDENT.HabilitacoesSecundario.Schema) _
            .Where(DALIDENT.HabilitacoesSecundario.Columns.Fk_Aluno).IsEqualTo(idAluno) _
            .And(DALIDENT.HabilitacoesSecundario.Columns.Activo).IsNotEqualTo(0) _
            .ExecuteDataSet().Tables(0).FirstCell(Of Int32)(0)

        Dim AlS As New GLOBAL_.AlunoService()

        Return AlS.DaHabilitacoesSecundario(idAluno, idHab)

    End Function


    ''' <summary>
    ''' Result of VerificaNivelEnsinoAluno; Unknown covers both a student with no enrolment and an
    ''' unmapped year id.
    ''' </summary>
    Enum TipoNivelEnsinoHab
        Secundario
        Basico
        CEF
        Unknown
    End Enum

    ''' <summary>
    ''' Classifies the student by the year id of the most recent enrolment, ordered by AnoLectivo
    ''' descending; older enrolments are ignored.
    ''' </summary>
    Function VerificaNivelEnsinoAluno(idAluno As Int32) As TipoNivelEnsinoHab
        Dim tPassado As DataTable = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Turma.Columns.Fk_Ano) _
            .From(DALENSINOBASICO.Turma.Schema) _
            .InnerJoin(DALENSINOBASICO.Matricula.Fk_TurmaColumn, DALENSINOBASICO.Turma.Pk_TurmaColumn) _
            .Where(DALENSINOBASICO.Matricula.Columns.Fk_Aluno).IsEqualTo(idAluno) _
            .OrderDesc(New String() {DALENSINOBASICO.Turma.Columns.AnoLectivo}) _
            .ExecuteDataSet().Tables(0)

        If tPassado.Rows.Count = 0 Then Return TipoNivelEnsinoHab.Unknown

        Dim idAno = tPassado.FirstCell(Of Int32)(0)
        ' Year ids 14 to 16 map to Secundario and 1 to 13 to Basico; the listed ids map to CEF,
        ' while 17, for example, gives Unknown.
        Select Case idAno
            Case 14, 15, 16
                Return TipoNivelEnsinoHab.Secundario
            Case 1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 13
                Return TipoNivelEnsinoHab.Basico
            Case 18, 19, 20, 21, 22, 23, 42, 43, 44, 45
                Return TipoNivelEnsinoHab.CEF
            Case Else
                Return TipoNivelEnsinoHab.Unknown
        End Select

    End Function


    ''' <summary>
    ''' Creates a new active record for a course. All existing records of the student are first set
    ''' inactive and saved, so only the new one stays active. Then one grade row is created per
    ''' curriculum entry, with its discipline, option group, name and type.
    ''' </summary>
    Sub CriaHabilitacoesComBaseNoCurso(idAluno As Int32, curso As DALENSINOBASICO.Curso, user As String, ip As String)
        Dim TodasHabs = New DALIDENT.HabilitacoesSecundarioCollection() _
            .Where(DALIDENT.HabilitacoesSecundario.Columns.Fk_Aluno, idAluno) _
            .Load()

        For Each hab In TodasHabs
            hab.Activo = False
        Next
        ' Deactivation is persisted before the new record exists.
        TodasHabs.BatchSave()

        Dim conteudos = New DALENSINOBASICO.MatrizCurricularCollection() _
            .Where(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Curso, curso.Pk_Curso) _
            .Load()

        'Criação da Habilitacao
        Dim habNovita = New DALIDENT.HabilitacoesSecundario()
        habNovita.Fk_Aluno = idAluno
        habNovita.Fk_Curriculo = curso.Pk_Curso
        habNovita.CodigoInternoCurso = curso.Codigo_Interno
        habNovita.NomeCurriculo = curso.Nome
        habNovita.Activo = True
        ' The record is saved here, before its Pk_HabilitacoesSecundario is read for the grade
        ' rows.
        habNovita.Save()

        ' Distinct entry keys and discipline ids feed the two IN queries, so names and types are
        ' loaded in two queries rather than one per entry.
        Dim ids10 = conteudos.Distinct(DALENSINOBASICO.MatrizCurricular.Columns.Pk_MatrizCurricular)
        Dim diisc10 = conteudos.Distinct(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina)

        Dim todsDisciplinas As List(Of DALENSINOBASICO.Disciplina) = New DALENSINOBASICO.DisciplinaCollection().Where(DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina, SubSonic.Comparison.In, diisc10).Load().GetList
        Dim todasCorrespondenciaTipoDisciplinas As List(Of DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario) = _
            New DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundarioCollection().Where(DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_MatrizCurricular,
                            SubSonic.Comparison.In, ids10).Load().GetList

        Dim todasHabNota As New DALIDENT.HabilitacoesSecundarioNotaCollection()

        For Each md10 In conteudos
            ' Find returns Nothing when there is no match, and reading NomeExtenso or
            ' Fk_TipoDisciplina then throws. Every curriculum entry therefore needs a discipline
            ' and a type correspondence; with several correspondences the first one found is used.
            Dim noem10 = todsDisciplinas.Find(Function(x) x.Pk_Disciplina = md10.Fk_Disciplina).NomeExtenso
            Dim TipoDisc = todasCorrespondenciaTipoDisciplinas.Find(Function(x) x.Fk_MatrizCurricular = md10.Pk_MatrizCurricular).Fk_TipoDisciplina

            Dim hab10 = New GalmelioDal.DALIDENT.HabilitacoesSecundarioNota()
            hab10.Fk_Disciplina = md10.Fk_Disciplina
            hab10.Fk_GrupoOpcaoDisciplinar = md10.Fk_GrupoOpcaoDisciplinar
            hab10.NomeDisciplina = noem10
            hab10.Fk_TipoDisciplina = TipoDisc

            hab10.Fk_HabilitacoesSecundario = habNovita.Pk_HabilitacoesSecundario
            ' Each grade row is saved on its own and also added to todasHabNota, which is
            ' batch-saved again below with the text user - ip.
            hab10.Save()
            todasHabNota.Add(hab10)
        Next

        todasHabNota.BatchSave(user & " - " & ip)

    End Sub


    ''' <summary>
    ''' Returns the student's active record for the enrolment, or Nothing when the enrolment's class
    ''' is in year 14 or no active record exists. With more than one active record, the first one
    ''' returned is used.
    ''' </summary>
    Function GetFolhaELivroHabilitacao(idMatricula As Int32) As DALIDENT.HabilitacoesSecundario

        Dim matricula = New DALENSINOBASICO.Matricula(idMatricula)
        Dim turma = New DALENSINOBASICO.Turma(matricula.Fk_Turma)
        If turma.Fk_Ano = 14 Then Return Nothing 'Se estamos na 10a pode não haver habilitações

        Dim cHabs = DALIDENT.DB.Select() _
            .From(DALIDENT.HabilitacoesSecundario.Schema) _
            .Where(DALIDENT.HabilitacoesSecundario.Columns.Fk_Aluno).IsEqualTo(matricula.Fk_Aluno) _
            .And(DALIDENT.HabilitacoesSecundario.Columns.Activo).IsNotEqualTo(0) _
            .ExecuteAsCollection(Of DALIDENT.HabilitacoesSecundarioCollection)

        If cHabs Is Nothing OrElse cHabs.Count = 0 Then Return Nothing

        Return cHabs.FirstOrDefault

    End Function

    ''' <summary>
    ''' Persists whatever changes the caller made to the record.
    ''' </summary>
    Sub SaveFolhaELivroHabilitacao(hab As DALIDENT.HabilitacoesSecundario)
        hab.Save()
    End Sub


    ''' <summary>
    ''' Row of the GetAlunosComHabilitacao report: student id, process number, name, and a class
    ''' label built from the abbreviated year name and the class designation.
    ''' </summary>
    Class AlunoTurmaHabilitacoesSecundario
        Public Property IdAluno As Int32
        Public Property Processo As Int32
        Public Property Nome As String
        Public Property NomeTurma As String
    End Class


    ''' <summary>
    ''' Lists, for one school year, each enrolment in year ids 14 to 16 of a student whose active
    ''' record has a diploma date and a positive Media. One item is produced per query row, so a
    ''' student matching through several rows appears several times.
    ''' </summary>
    Shared Function GetAlunosComHabilitacao(anoLetivo As Int32) As List(Of AlunoTurmaHabilitacoesSecundario)
        Dim lista As New List(Of AlunoTurmaHabilitacoesSecundario)

        ' {0} is replaced below with the identification database name from GetBdName, because the
        ' query joins a table of that database to the enrolment tables. The school year is passed
        ' as the @anoLetivo parameter rather than written into the text.
        Dim query = "select m.FK_Aluno, t.pk_Turma, t.Designacao, t.FK_ano " _
            & " from m_turma t " _
            & " join M_Matricula m on PK_Turma = FK_Turma " _
            & " join {0}.dbo.D_HabilitacoesSecundario h on m.FK_Aluno = h.FK_Aluno " _
            & " where AnoLectivo = @anoLetivo " _
            & " and FK_Ano in (14, 15, 16) " _
            & " and Activo = 1 and h.DataDiploma > '19000101' " _
            & " and Media > 0 "
        query = query.FormatWith(MilaLia.Core.SQL.GetBdName(MilaLia.Core.[Shared].BdItem.Iden))

        Dim dtHabsAnoletivo = MilaLia.Core.SQL.Q(MilaLia.Core.[Shared].BdItem.Ensino,
                                                   query,
                                                   New SqlClient.SqlParameter("@anoLetivo", anoLetivo))

        ' No matching rows gives an empty list without loading any names.
        If dtHabsAnoletivo.Rows.Count = 0 Then Return lista

        Dim todosIdsAno As New List(Of Int32)
        Dim todosIdsAluno As New List(Of Int32)

        ' Distinct year and student ids are gathered first, so names are loaded with one call each
        ' instead of one per row.
        For Each rw As DataRow In dtHabsAnoletivo.Rows
            Dim idAno = rw.Try("FK_Ano", 0)
            Dim idAluno = rw.Try("FK_Aluno", 0)
            If Not todosIdsAno.Contains(idAno) Then todosIdsAno.Add(idAno)
            If Not todosIdsAluno.Contains(idAluno) Then todosIdsAluno.Add(idAluno)
        Next

        Dim DictAnos = EnsinoBasico.UtilService.HashNomeAnoEscolar(todosIdsAno)
        Dim todosAlunos = New GLOBAL_.AlunoService().GetIdentificacoesSimples(todosIdsAluno)
        ' GroupBy keeps the first identification per student id, so duplicate entries do not make
        ' ToDictionary throw.
        Dim DictAlunos = todosAlunos.GroupBy(Function(x) x.IdAluno).ToDictionary(Function(x) x.Key, Function(z) z.First)

        For Each rw As DataRow In dtHabsAnoletivo.Rows
            Dim idAluno = rw.Try("FK_Aluno", 0)
            ' Rows whose student has no identification are skipped.
            If Not DictAlunos.ContainsKey(idAluno) Then Continue For
            Dim stu = DictAlunos(idAluno)

            Dim item As New AlunoTurmaHabilitacoesSecundario
            item.IdAluno = idAluno
            item.Nome = stu.Nome
            item.Processo = stu.Processo

            Dim idAno = rw.Try("FK_Ano", 0)
            ' An unknown year id gives an empty abbreviation, so NomeTurma then starts with a
            ' space.
            Dim nomeAnoAbrevt = If(DictAnos.ContainsKey(idAno), NomeAnoEscolarService.GetNomeAnoAbreviadoTurma(DictAnos(idAno)), "")

            item.NomeTurma = nomeAnoAbrevt & " " & rw.Try("Designacao")

            lista.Add(item)

        Next

        Return lista
    End Function


    ''' <summary>
    ''' Fixed id-to-label table in which 0 maps to the "--" placeholder. Ids 2, 4 and 5 are also
    ''' cases of DaGrupoDisciplina, whose case 6 has no entry here.
    ''' </summary>
    Shared Function GetVariantes() As Dictionary(Of Int32, String)

        Dim d As New Dictionary(Of Int32, String)

        d.Add(0, "--")
        d.Add(2, "Composição")
        d.Add(4, "Formação musical")
        d.Add(5, "Instrumento")

        Return d

    End Function


End Class
End Namespace
