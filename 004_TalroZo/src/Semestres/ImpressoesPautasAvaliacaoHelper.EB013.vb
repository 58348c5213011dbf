Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports SituacaoMatricula = InovarDal.DALENSINOBASICO.Situacoes.SituacaoMatricula

Namespace Semestres
    Partial Public Class ImpressoesPautasAvaliacaoHelper

        ''' <summary>
        ''' Adds a student's absences in a subject to the sheet's counts: unjustified (type 1, and the
        ''' disciplinary type 3 with somaFDcomFI) to faltasI, justified (type 4) to faltasJ, the three
        ''' types to faltasTotais. A class that records absences per subject (PDAs por disciplina)
        ''' reads them from dtFaltas (Fk_Matricula, Fk_Disciplina, Fk_GrupoOpcaoDisciplinar,
        ''' Fk_TipoFalta, Faltas); one that records them by the day counts the student's days between
        ''' the dates once, on the first subject, as EB013_ComFaltasTotais does. The counts are the same
        ''' with or without comFaltasTotais: the sheet picks its columns.
        ''' </summary>
        Public Shared Sub UpdateFaltas(ByRef faltasTotais As Integer, ByRef faltasI As Integer, ByRef faltasJ As Integer, comFaltasTotais As Boolean, somaFDcomFI As Boolean,
                                       dtFaltas As DataTable, pdasPorDisciplina As Boolean, idMatricula As Integer, idDisciplina As Integer, idGrupo As Integer,
                                       dataInicio As Date, dataTermo As Date)
            Dim linhas As IEnumerable(Of DataRow)
            If pdasPorDisciplina Then
                If dtFaltas Is Nothing Then Exit Sub
                linhas = dtFaltas.Select("Fk_Matricula = " & idMatricula & " AND Fk_Disciplina = " & idDisciplina & " AND Fk_GrupoOpcaoDisciplinar = " & idGrupo)
            Else
                ' Whole-day absences belong to the student, not to a subject: counted once.
                If faltasTotais <> 0 OrElse faltasI <> 0 OrElse faltasJ <> 0 Then Exit Sub
                linhas = (New EnsinoBasico.FaltasServiceNovoLayout).DaNumeroDiasFaltasPrePriCiclo(idMatricula, dataInicio, dataTermo, somaFDcomFI).Rows.Cast(Of DataRow)()
            End If
            For Each r In linhas
                Dim faltas As Integer = r.Try("Faltas", 0)
                Select Case r.Try("Fk_TipoFalta", 0)
                    Case 1
                        faltasI += faltas
                        faltasTotais += faltas
                    Case 3
                        If somaFDcomFI Then faltasI += faltas
                        faltasTotais += faltas
                    Case 4
                        faltasJ += faltas
                        faltasTotais += faltas
                End Select
            Next
        End Sub

        ''' <summary>
        ''' The note the sheet prints for the student's situation: the reason when not assessed; none
        ''' for a regular enrolment (1, 6); the retention for absences (4) with its date, hidden on a
        ''' sheet before the year's last moment (the next moment starting, dtInicioCF, after this one's
        ''' end) when dated from that start, and, with verificaRetidoFaltas and the school's
        ''' VerificaRF, "RF" for students under 18 on that date; any other situation as its
        ''' abbreviation and date. The legends printed go into legendas, as EB013's own listing does.
        ''' </summary>
        Public Shared Function TrataAverbamento(sNaoAvaliacao As String, idSituacao As Integer, dataSituacao As Date, verificaRF As Boolean,
                                                dtFimPeriodo As Date, dtInicioCF As Date, verificaRetidoFaltas As Boolean, nascimento As Date,
                                                dicSituacoes As Dictionary(Of Integer, InovarDal.DALMISI.SituacaoMatricula),
                                                legendas As Dictionary(Of String, Integer)) As String
            If Not String.IsNullOrEmpty(sNaoAvaliacao) Then Return sNaoAvaliacao
            If idSituacao = SituacaoMatricula.Ativo OrElse idSituacao = SituacaoMatricula.Sucesso Then Return ""
            If Not dicSituacoes.ContainsKey(idSituacao) Then Return ""
            Dim situacao = dicSituacoes(idSituacao)
            Dim texto = situacao.Abreviatura & " - " & dataSituacao.To_ddmmyyyy_ZeroPadded

            If idSituacao = SituacaoMatricula.RetidoFaltas Then
                Dim anual = dtInicioCF.Date <= dtFimPeriodo.Date
                Dim s = If(Not anual AndAlso dataSituacao >= dtInicioCF.Date, "", texto)
                If verificaRetidoFaltas AndAlso s <> "" Then
                    If verificaRF Then
                        If New GLOBAL_.UtilService().CalculaIdade(nascimento, dataSituacao) < 18 Then
                            s = "RF - " & dataSituacao.To_ddmmyyyy_ZeroPadded
                            legendas("RF - Retido por Faltas") = 999
                        End If
                    Else
                        legendas(situacao.Abreviatura & " - " & situacao.Descricao) = 999
                    End If
                End If
                Return s
            End If

            legendas(situacao.Abreviatura & " - " & situacao.Descricao) = 999
            Return texto
        End Function

    End Class
End Namespace
