Imports TalroZo.GLOBAL_

Namespace Profissional

Public Class MarcacaoFaltasAlunosService

    ''' <summary>
    ''' idSumario = 0 means the summary is not saved yet, so students are found from the lesson
    ''' parameters. Otherwise they come from the saved summary.
    ''' </summary>
    Public Shared Function GetAlunos(idSumario As Integer, idProfessor As Integer, idTurma As Integer, idDisciplina As Integer, idOfertaTurno As Integer,
                            idTempoLetivo As Integer, dataSumario As Date, horaInicio As String, horaTermo As String, isAulaConjunta As Boolean, ofertasTurno As List(Of Tuple(Of Integer, Integer))) As List(Of BriteRix.DALDTOs.DTOFaltasAlunoParaSumario)
        Dim professorService As New BriteRix.DAL.ProfessorWebServise
        Dim lstAlunos As New List(Of BriteRix.DALDTOs.DTOFaltasAlunoParaSumario)
        If isAulaConjunta Then
            If idSumario = 0 Then
                ' está no preview (sem sumário)

                ' Aula conjunta, chamar para cada turno para ver os alunos dessas turnos
                ' O mais importante é que pk_OfertaTurno (e fk_OfertaTurno nas outras)  seja unico. (não pode é repetir, que seria para um OfertaTurno ter Turmas diferentes)
                If Not IsNothing(ofertasTurno) Then
                    ' Item1 is passed as the class id and Item2 as the shift offer id. The lists
                    ' of all shifts are appended in order.
                    For Each o In ofertasTurno
                        lstAlunos.AddRange(professorService.DaListaAlunosParaFaltasSemSumario_V2(idProfessor, o.Item1, idDisciplina, o.Item2, idTempoLetivo, dataSumario, horaInicio, horaTermo))
                    Next
                Else
                    ' Without a shift list, a joint lesson falls back to the single class and
                    ' shift given.
                    lstAlunos = professorService.DaListaAlunosParaFaltasSemSumario_V2(idProfessor, idTurma, idDisciplina, idOfertaTurno, idTempoLetivo, dataSumario, horaInicio, horaTermo)
                End If
            Else
                lstAlunos = professorService.DaListaAlunosParaFaltasSumarioAulasConjuntas(idSumario)
            End If
        Else
            If idSumario = 0 Then
                lstAlunos = professorService.DaListaAlunosParaFaltasSemSumario_V2(idProfessor, idTurma, idDisciplina, idOfertaTurno, idTempoLetivo, dataSumario, horaInicio, horaTermo)
            Else
                lstAlunos = professorService.DaListaAlunosParaFaltasSumario(idSumario)
            End If
        End If
        Return lstAlunos
    End Function

  
    ''' <summary>
    ''' Without a summary, the lists are built per module distribution and appended; if
    ''' idsDistribuicaoModulo is Nothing they stay empty. With a summary they come from the
    ''' summary's records.
    ''' </summary>
    Public Shared Function GetListasModulo(idSumario As Integer, isAulaConjunta As Boolean, idsDistribuicaoModulo As List(Of Integer), dataSumario As Date) As ListasModulo
        Dim listas As New ListasModulo
        Dim faltasService As New BriteRix.DAL.FaltasService

        ' !! Para aulas conjuntas, assume-se a mesma disciplina/distribuição modulo (não validamos para ser aula conjunta subsequente, mantivemos o código como estava
        Dim matriculaService As New BriteRix.DAL.MatriculaService
        If idSumario = 0 Then
            ' Esta a validar sem sumario (sumario esta em preenchimento)

            ' --------------- PASSO 1:  Preparar dados para validação
            '
            If Not idsDistribuicaoModulo Is Nothing Then
                For Each idDM In idsDistribuicaoModulo
                    ' 1.1 Obter a lista de alunos com Notas a módulo (e/ou equivalencia)
                    listas.NotasEquivalencia.AddRange(matriculaService.GetLinhaMatriculasModulosComNotas_SemSumario(idDM))

                    ' 1.2. Obter a lista de INDICADORDISCIPLINA (1#NF - Faltas, 3#NF - NEE) - List of String
                    listas.ExcluidoFaltasNF.AddRange(faltasService.GetLinhaMatriculasModulos_EF_NF_SemSumario(idDM, dataSumario))
                Next
            End If
        Else
            ' Esta a validar COM sumario
            '
            listas.NotasEquivalencia = matriculaService.GetLinhaMatriculasModulosComNotas(idSumario, isAulaConjunta)


            listas.ExcluidoFaltasNF = faltasService.GetLinhaMatriculasModulos_EF_NF(idSumario, isAulaConjunta)
        End If

        Return listas

    End Function

    ''' <summary>
    ''' Entries of ExcluidoFaltasNF are strings of the form "idLinhaMatricula#NF" or
    ''' "idLinhaMatricula#EF", e.g. "57#EF".
    ''' </summary>
    Public Class ListasModulo
        ''' <summary>
        ''' Alunos que nao podem ter faltas (pq têm Notas entrados ao Modulo)
        ''' </summary>
        Public Property NotasEquivalencia As New List(Of Integer)
        ''' <summary>
        ''' Alunos que NÂO TEM EF (excluido por faltas) e NÂO TEM NF (não frequenta) - Não podem ter faltas
        ''' </summary>
        Public Property ExcluidoFaltasNF As New List(Of String)
    End Class

    ''' <summary>
    ''' True only for the "#NF" marker; the "#EF" marker is checked in GetSituacaoAluno instead.
    ''' </summary>
    Public Shared Function ExcluiDaLista(idLinhaMatricula As Integer, listas As ListasModulo) As Boolean
        Return listas.ExcluidoFaltasNF.Contains(idLinhaMatricula & "#NF")
    End Function

    Public Shared Function GetSituacaoAluno(dMatricula As MatriculaService.DTOInfoMatriculaLinhaMatricula, idAluno As Integer,
                                            dataSumario As Date,
                                            listas As ListasModulo) As SituacaoAluno
        ' Age is taken at today's date, not the lesson date. The lambda runs only when
        ' GetSituacaoAluno needs it.
        Return GetSituacaoAluno(dMatricula, dataSumario, listas, Function() (New UtilService).CalculaIdade(idAluno, Now.Date))
    End Function

    ''' <summary>
    ''' Checks run in a fixed order and the first that applies decides: enrolment after the lesson,
    ''' then an inactive status, then a module grade, then EF. An inactive enrolment with no
    ''' situation date, or one dated on or after the lesson, stays enabled.
    ''' </summary>
    Public Shared Function GetSituacaoAluno(dMatricula As MatriculaService.DTOInfoMatriculaLinhaMatricula,
                                            dataSumario As Date,
                                            listas As ListasModulo,
                                            idade As Func(Of Integer)) As SituacaoAluno
        Dim sitAluno As New SituacaoAluno With {
            .IdSituacaoMatricula = dMatricula.IdSituacaoMatricula
        }

        ' Only dates are compared, so enrolling on the lesson day still allows absences.
        If dMatricula.DataMatricula.HasValue AndAlso dMatricula.DataMatricula.Value.Date > dataSumario.Date Then
            sitAluno.DisabledMessage = "A data de matricula do Aluno não permite a marcação de faltas."
            sitAluno.IsEnabled = False
        ElseIf dMatricula.IdSituacaoMatricula <> 1 Then
            ' Matricula INATIVA (no inicio do ano nao validamos a data de desistencia)

            '   ---Validação 1 02/12/2016
            '   A regra das datas é só para as situações de interrupção de matricula (licitura ou internamento). Se em 01-09-2016 o aluno tem uma interrupção de matricula com (licença ou internamento), não pode ter faltas marcadas após essa data.

            '  ---Validação 2 02/12/2016
            '   O aluno DESISTENTE só não pode ter faltas a partir do dia da desistência se tiver 18 ou mais anos de idade.
            '    Ex: Aluno entra DESISTENTE a 01-10-2016. Se o aluno NÂO tiver MENOS DE 18 ANOS no dia de hoje (ir buscar a idade à FO) não pode ter faltas NUNCA.. porque tem a desistencia com data APÒS entrada das faltas.

            ' Nota: As ANULADAS são validas para todo o ano. Neste metodo só é invocado uma vez para o dia (se matric inativa informa que é inválido todo dia esse aluno)

            If dMatricula.DataSituacao.HasValue AndAlso dMatricula.DataSituacao.Value.Date < dataSumario.Date Then ' A data da situacação (está na primeira linha matric) tem de ser <= da data da aula. Para situações ANULADA e INTERROMPIDA desde o 1º dia do ano
                ' Example: withdrawn (4) on 01-10 with a lesson on 05-10 is allowed if the student
                ' is 17 today and blocked at 18. A lesson on 01-10 itself is allowed, because the
                ' situation date must be strictly earlier.
                If (dMatricula.IdSituacaoMatricula = 4) Then ' matricula Desistente
                    ' a partir da desistencia
                    ' Vamos ver a idade atual vigente do aluno.
                    Dim resI As Integer = idade()
                    If resI < 18 Then
                        ' Se for menor de idade pode ter faltas
                        Return sitAluno
                    End If
                End If

                sitAluno.DisabledMessage = "A situação do Aluno não permite a marcação de faltas."
                sitAluno.IsEnabled = False
                Return sitAluno
            End If

        Else
            ' Matricula ATIVA

            ' validar  NOTA a Disciplina (Modulo)
            If listas.NotasEquivalencia.Contains(dMatricula.IdLinhaMatricula) = True Then
                sitAluno.DisabledMessage = "A situação do Aluno não permite a marcação de faltas (já tem Nota ao Módulo)."
                sitAluno.IsEnabled = False
                Return sitAluno
            End If

            If listas.ExcluidoFaltasNF.Contains(dMatricula.IdLinhaMatricula & "#EF") = True Then
                ' Se a disciplina O aluno tem faltas (EF - Excluido por faltas), também não pode ter Faltar
                sitAluno.DisabledMessage = "A situação do Aluno, ao módulo, não permite a marcação de faltas (excluido por faltas)."
                sitAluno.IsEnabled = False
                Return sitAluno
            End If
        End If
        Return sitAluno
    End Function

    ''' <summary>
    ''' Defaults to enabled with an empty message, so every path that sets nothing returns an
    ''' enabled student.
    ''' </summary>
    Public Class SituacaoAluno
        Public Property IsEnabled As Boolean = True
        Public Property DisabledMessage As String = ""
        Public Property IdSituacaoMatricula As Integer
    End Class


End Class
End Namespace
