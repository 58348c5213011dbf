Imports MilaLia.Core.Extensions.Data

Namespace DAL
    ''' <summary>
    ''' Marking and deleting a student's absences (one M_LinhaMatriculaFalta per day and one
    ''' M_TempoTipoFalta per lesson time and kind), the record of deleted ones (D_ApagouFaltaAluno),
    ''' and the days and students with absences.
    ''' </summary>
    Partial Public Class FaltasService

        Private Shared ReadOnly Property CnnFaltas As String
            Get
                Return DataService.GetInstance("SubSonicProvider").DefaultConnectionString
            End Get
        End Property

        ''' <summary>The days (without time) on which the enrolment has an absence between both dates.</summary>
        Public Function DaListaDiasFaltasAluno(ByVal IDMatricula As Integer, ByVal DataInicio As Date, ByVal DataFim As Date) As List(Of Date)
            Dim dt As DataTable = MilaLia.Core.SQL.Q(CnnFaltas,
                "SELECT DISTINCT CONVERT(DATE, M_LinhaMatriculaFalta.DataFalta) AS Dia FROM M_LinhaMatriculaFalta " &
                "INNER JOIN M_LinhaMatricula ON M_LinhaMatriculaFalta.FK_LinhaMatricula = M_LinhaMatricula.PK_LinhaMatricula " &
                "WHERE M_LinhaMatricula.FK_Matricula = @Matricula AND CONVERT(DATE, M_LinhaMatriculaFalta.DataFalta) BETWEEN @Inicio AND @Fim ORDER BY Dia",
                MilaLia.Core.SQL.Parameter("@Matricula", IDMatricula), MilaLia.Core.SQL.Parameter("@Inicio", DataInicio.Date), MilaLia.Core.SQL.Parameter("@Fim", DataFim.Date))
            Return dt.Rows.Cast(Of DataRow).Select(Function(r) CDate(r("Dia")).Date).ToList
        End Function

        ''' <summary>The students with an absence on the day, in the lesson time given, in any of the shifts.</summary>
        Public Function DaListaPKAlunosFaltaramDiaTempoLectivoDisciplina(ByVal Dia As Date, ByVal IDTempoLectivo As Integer, ByVal OfertasTurno As List(Of Integer)) As List(Of Integer)
            Dim parametros As New List(Of SqlClient.SqlParameter) From {MilaLia.Core.SQL.Parameter("@Dia", Dia.Date), MilaLia.Core.SQL.Parameter("@TempoLectivo", IDTempoLectivo)}
            Dim dt As DataTable = MilaLia.Core.SQL.Q(CnnFaltas,
                "SELECT DISTINCT M_Matricula.FK_Aluno FROM M_TempoTipoFalta " &
                "INNER JOIN M_LinhaMatriculaFalta ON M_TempoTipoFalta.FK_LinhaMatriculaFalta = M_LinhaMatriculaFalta.PK_LinhaMatriculaFalta " &
                "INNER JOIN M_LinhaMatricula ON M_LinhaMatriculaFalta.FK_LinhaMatricula = M_LinhaMatricula.PK_LinhaMatricula " &
                "INNER JOIN M_Matricula ON M_LinhaMatricula.FK_Matricula = M_Matricula.PK_Matricula " &
                "WHERE CONVERT(DATE, M_LinhaMatriculaFalta.DataFalta) = @Dia " &
                "AND M_TempoTipoFalta.Tempo = (SELECT Tempo FROM D_AnoLectivoTempoLectivo WHERE PK_AnoLectivoTempoLectivo = @TempoLectivo) " &
                "AND M_LinhaMatricula.FK_OfertaTurno IN " & UtilService.ParametrosIN("Turno", If(OfertasTurno, New List(Of Integer)), parametros),
                parametros.ToArray())
            Return dt.Distinct("FK_Aluno")
        End Function

        ''' <summary>
        ''' Keeps, for the day line and lesson time, exactly the kinds of absence given: kinds no
        ''' longer given are recorded as deleted and removed, new ones are added.
        ''' </summary>
        Public Sub ActualizaFaltaAluno(ByVal IDLinhaMatriculaFalta As Integer, ByVal Tempo As Integer, ByVal TiposFalta As List(Of Integer), ByVal NomeUtilizador As String, ByVal UtilizadorLOG As String)
            Dim existentes As DataTable = DB.Select(TempoTipoFaltum.Columns.Pk_TempoTipoFalta, TempoTipoFaltum.Columns.Fk_TipoFalta).From(TempoTipoFaltum.Schema) _
                .Where(TempoTipoFaltum.Columns.Fk_LinhaMatriculaFalta).IsEqualTo(IDLinhaMatriculaFalta) _
                .And(TempoTipoFaltum.Columns.Tempo).IsEqualTo(Tempo).ExecuteDataSet.Tables(0)
            Dim jaMarcados As New List(Of Integer)
            For Each r As DataRow In existentes.Rows
                Dim tipo As Integer = r.Try(Of Integer)(TempoTipoFaltum.Columns.Fk_TipoFalta, 0)
                Dim pk As Integer = r.Try(Of Integer)(TempoTipoFaltum.Columns.Pk_TempoTipoFalta, 0)
                If TiposFalta.Contains(tipo) AndAlso Not jaMarcados.Contains(tipo) Then
                    jaMarcados.Add(tipo)
                Else
                    GravaRegistoApagouFaltaAluno(IDLinhaMatriculaFalta, pk, NomeUtilizador, "ACTUALIZOU FALTA", UtilizadorLOG)
                    SubSonic.ActiveRecord(Of TempoTipoFaltum).Delete(pk)
                End If
            Next
            For Each tipo In TiposFalta.Distinct()
                If jaMarcados.Contains(tipo) Then Continue For
                Dim t As New TempoTipoFaltum()
                t.Fk_LinhaMatriculaFalta = IDLinhaMatriculaFalta
                t.Tempo = Tempo
                t.Fk_TipoFalta = tipo
                t.Save(Mid(UtilizadorLOG & "", 1, 50))
            Next
        End Sub

        ''' <summary>Records each lesson-time absence of the day line as deleted, then removes them and the line.</summary>
        Public Sub ApagaFaltaAluno(ByVal IDLinhaMatriculaFalta As Integer, ByVal NomeUtilizador As String, ByVal TipoPrograma As String, ByVal UtilizadorLOG As String)
            Dim tempos As List(Of Integer) = DB.Select(TempoTipoFaltum.Columns.Pk_TempoTipoFalta).From(TempoTipoFaltum.Schema) _
                .Where(TempoTipoFaltum.Columns.Fk_LinhaMatriculaFalta).IsEqualTo(IDLinhaMatriculaFalta).ExecuteDataSet.Tables(0).Distinct(TempoTipoFaltum.Columns.Pk_TempoTipoFalta)
            For Each pk In tempos
                GravaRegistoApagouFaltaAluno(IDLinhaMatriculaFalta, pk, NomeUtilizador, TipoPrograma, UtilizadorLOG)
                SubSonic.ActiveRecord(Of TempoTipoFaltum).Delete(pk)
            Next
            SubSonic.ActiveRecord(Of LinhaMatriculaFaltum).Delete(IDLinhaMatriculaFalta)
        End Sub

        ''' <summary>Records in D_ApagouFaltaAluno a lesson-time absence that is about to be deleted (who, when, from where).</summary>
        Public Sub GravaRegistoApagouFaltaAluno(ByVal IDLinhaMatriculaFalta As Integer, ByVal IDTempoTipoFalta As Integer, ByVal NomeUtilizador As String, ByVal TipoPrograma As String, ByVal UtilizadorLOG As String)
            Dim linha As New LinhaMatriculaFaltum(IDLinhaMatriculaFalta)
            Dim tempo As New TempoTipoFaltum(IDTempoTipoFalta)
            If linha.IsNew OrElse tempo.IsNew Then Exit Sub
            Dim registo As New ApagouFaltaAluno()
            registo.Fk_LinhaMatriculaFalta = IDLinhaMatriculaFalta
            registo.Fk_LinhaMatricula = linha.Fk_LinhaMatricula
            registo.DataFalta = linha.DataFalta
            registo.Fk_TempoTipoFalta = IDTempoTipoFalta
            registo.Fk_TipoFalta = tempo.Fk_TipoFalta
            registo.Tempo = tempo.Tempo
            registo.TipoPrograma = Mid(TipoPrograma & "", 1, 255)
            registo.Save(Mid(If(String.IsNullOrEmpty(NomeUtilizador), UtilizadorLOG, NomeUtilizador) & "", 1, 50))
        End Sub

    End Class
End Namespace
