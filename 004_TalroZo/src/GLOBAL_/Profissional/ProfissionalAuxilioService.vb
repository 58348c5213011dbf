' Applies one set of exit permissions in bulk to the enrollments of the given classes. Enrollment
' IDs and their Extra data are read class chunk by class chunk. Each record's Extra data gets the
' lunch-exit days applied and is serialized again. After all chunks are read, each enrollment is
' saved once through ProfissionalMatriculaService with the shared flags.
Imports Milalia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports BriteRix.DAL
Imports System.Collections.Generic

Namespace GLOBAL_.Profissional
Public Class ProfissionalAuxilioService

    Public Sub AutorizarSaidasEmMassa(idsTurmas As IEnumerable(Of Integer), SaidaLivre As Boolean, SaidaAcompanhado As Boolean, SaidaHoraAlmoco As Boolean, SaidaFuros As Boolean, SaidaUltimoTempo As Boolean, SaidaIntervalos As Boolean, DiasSaidaAlmoco As Dictionary(Of DayOfWeek, Boolean), user As String, IP As String)

        ' An empty class list ends the call before any query or write.
        If Not idsTurmas.HasItems Then
            Return
        End If

        ' With no days given, Monday through Saturday are set to False, and Sunday gets no entry.
        If Not DiasSaidaAlmoco.HasItems Then
            DiasSaidaAlmoco = New Dictionary(Of DayOfWeek, Boolean)
            DiasSaidaAlmoco(DayOfWeek.Monday) = False
            DiasSaidaAlmoco(DayOfWeek.Tuesday) = False
            DiasSaidaAlmoco(DayOfWeek.Wednesday) = False
            DiasSaidaAlmoco(DayOfWeek.Thursday) = False
            DiasSaidaAlmoco(DayOfWeek.Friday) = False
            DiasSaidaAlmoco(DayOfWeek.Saturday) = False
        End If

        Dim u As New UtilService()
        ' Keyed by enrollment ID, so an enrollment reached through several classes or chunks is
        ' saved only once, with the last serialized data built for it.
        Dim mapaMatriculaExtra As New Dictionary(Of Integer, String)

        ' The class IDs are queried chunk by chunk, with 2000 passed to GetSplittedList as the
        ' chunk size.
        For Each idTurmas As List(Of Integer) In u.GetSplittedList(idsTurmas, 2000)

            ' The class is reached from the enrollment through the enrollment line, offer shift
            ' and curricular offer. Only lines whose situation equals 1 count.
            Dim dataList As DataTable = DB.Select(New String() {"DISTINCT " & Matricula.Columns.Pk_Matricula, Matricula.Columns.Extra}) _
                        .From(Matricula.Schema).InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn) _
                        .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
                        .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                        .Where(OfertaCurricular.Columns.Fk_Turma).In(CType(idTurmas, IEnumerable)) _
                        .And(LinhaMatricula.Columns.Fk_SituacaoMatricula).IsEqualTo(1).ExecuteDataSet().Tables(0)

            For Each row As DataRow In dataList.Rows

                ' Extra is read with an empty-string default.
                Dim dadosExtra As New BriteRix.GLOBAL_.DadosMatriculaExtra(row.Try(Matricula.Columns.Extra, ""))

                dadosExtra.SetSaidaAlmoco(DiasSaidaAlmoco)

                mapaMatriculaExtra(row.Try(Matricula.Columns.Pk_Matricula, 0)) = dadosExtra.Serialize()

            Next


        Next

        Dim matriculaService As New ProfissionalMatriculaService()

        For Each pair As KeyValuePair(Of Integer, String) In mapaMatriculaExtra

            ' CInt of True is -1 in Visual Basic, so multiplying by -1 sends 1 for True and 0 for
            ' False.
            matriculaService.GravaDadosMatriculaSaida(pair.Key, CInt(SaidaLivre) * -1, CInt(SaidaHoraAlmoco) * -1, CInt(SaidaUltimoTempo) * -1, CInt(SaidaAcompanhado) * -1, CInt(SaidaFuros) * -1, CInt(SaidaIntervalos) * -1, pair.Value, user, IP)

        Next


    End Sub

End Class
End Namespace
