Imports BriteRix.DALDTOs
Imports MilaLia.Core.Extensions.Data

Namespace DAL
    Partial Public Class ApoiosService

        ''' <summary>
        ''' The support-lesson summaries (A_SumarioApoioIndividual) of a teacher, subject and group whose date and
        ''' time lie between inicio and termo, both included, in date order; without their absences.
        ''' </summary>
        Public Function DaListaSumariosAulasApoioIndividuais(pkProfessor As Integer, pkDisciplina As Integer, grupo As String, inicio As Date, termo As Date, anoLectivo As Integer, carregaFaltas As Boolean) As List(Of DTOSumarioApoioIndividual)
            ' Every caller reads the summaries alone; the students of the support lesson are not loaded here.
            If carregaFaltas Then Throw New NotSupportedException("The absences of the support summaries are not loaded by this list.")

            Dim dt = DB.Select().From(SumarioApoioIndividual.Schema).Where(SumarioApoioIndividual.Columns.Fk_Professor).IsEqualTo(pkProfessor) _
                .And(SumarioApoioIndividual.Columns.Fk_Disciplina).IsEqualTo(pkDisciplina).And(SumarioApoioIndividual.Columns.Grupo).IsEqualTo(grupo) _
                .And(SumarioApoioIndividual.Columns.DataSumario).IsBetweenAnd(inicio, termo) _
                .OrderAsc(SumarioApoioIndividual.Columns.DataSumario).ExecuteDataSet().Tables(0)

            Dim tempos As New Dictionary(Of Integer, AnoLectivoTempoLectivoTurma)
            Dim lista As New List(Of DTOSumarioApoioIndividual)
            For Each r As DataRow In dt.Rows
                Dim idTempo = r.Try(SumarioApoioIndividual.Columns.Fk_TempoLectivo, 0)
                If Not tempos.ContainsKey(idTempo) Then tempos(idTempo) = New AnoLectivoTempoLectivoTurma(idTempo)
                lista.Add(New DTOSumarioApoioIndividual(r.Try(SumarioApoioIndividual.Columns.Pk_SumarioApoioIndividual, 0), r.Try(Of Date)(SumarioApoioIndividual.Columns.DataSumario, Date.MinValue), "",
                    idTempo, r.Try(SumarioApoioIndividual.Columns.NumeroSumario, 0), r.Try(Of String)(SumarioApoioIndividual.Columns.DescricaoSumario, ""), r.Try(Of Date)(SumarioApoioIndividual.Columns.DataGravacao, Date.MinValue),
                    grupo, pkProfessor, pkDisciplina, New List(Of DTOSumarioFaltaApoio), r.Try(Of Boolean)(SumarioApoioIndividual.Columns.SemNumeracao, False), False, tempos(idTempo).HoraInicio, tempos(idTempo).HoraTermo))
            Next
            Return lista
        End Function

        ''' <summary>Deletes a support-lesson summary and the absences marked in it, logging who did it.</summary>
        Public Sub ApagaSumarioApoioIndividual(idSumarioApoio As Integer, user As String, ip As String)
            Dim logServ As New LogService
            logServ.SaveLog("APAGOU SUMARIO APOIO", ip, "Apagou Sumario de Apoio Individual PK: " & idSumarioApoio, "", Nothing, user, idSumarioApoio)
            SubSonic.ActiveRecord(Of SumarioFaltaApoioIndividual).Delete(SumarioFaltaApoioIndividual.Columns.Fk_SumarioApoio, idSumarioApoio)
            SubSonic.ActiveRecord(Of SumarioApoioIndividual).Delete(idSumarioApoio)
        End Sub

    End Class
End Namespace
