Imports SubSonic
Imports MilaLia.Core.Extensions.Data
Imports BriteRix.DALDTOs

Namespace DAL
    Partial Public Class FaltasService

        ''' <summary>
        ''' The absences of every student of the class, day by day, as DaListaFaltasAlunoDiscriminado gives them for
        ''' each enrolment of the class (same arguments), one list after the other.
        ''' </summary>
        Public Function DaListaFaltasTurma_GalmelioAlunos(ByVal IDTurma As Integer, ByVal DataInicio As Date, ByVal DataFim As Date, ByVal SoFaltasdoAnoLectivo As Boolean,
                                                          ByVal IDEscola As Integer, ByVal OrdemNaturalModulos As Boolean) As List(Of DTOFaltasAlunoDisciplinaDiscriminado)
            Dim lista As New List(Of DTOFaltasAlunoDisciplinaDiscriminado)
            Dim matriculas = New TurmaService().DaListaAlunosTurma(IDTurma).Select(Function(a) a.IDMatricula).Distinct().ToList()
            For Each idMatricula In matriculas
                lista.AddRange(DaListaFaltasAlunoDiscriminado(idMatricula, DataInicio, DataFim, SoFaltasdoAnoLectivo, IDEscola, OrdemNaturalModulos))
            Next
            Return lista
        End Function

        ''' <summary>
        ''' Fills each absence's lesson start and end and justification reason from its M_TempoTipoFalta row (same day
        ''' line, lesson time and kind).
        ''' </summary>
        Public Sub CompletaHorasEMotivo(ByVal lista As List(Of DTOFaltasAlunoDisciplinaDiscriminado))
            Dim pks = lista.Select(Function(x) x.PK_LinhaMatriculaFalta).Distinct().ToList()
            If pks.Count = 0 Then Exit Sub
            Dim dt As DataTable = DB.Select(TempoTipoFaltum.Columns.Fk_LinhaMatriculaFalta, TempoTipoFaltum.Columns.Tempo, TempoTipoFaltum.Columns.Fk_TipoFalta,
                                            TempoTipoFaltum.Columns.HoraInicio, TempoTipoFaltum.Columns.HoraTermo, TempoTipoFaltum.Columns.Fk_MotivoJustificacaoFalta) _
                .From(TempoTipoFaltum.Schema).Where(TempoTipoFaltum.Columns.Fk_LinhaMatriculaFalta).In(pks).ExecuteDataSet().Tables(0)
            For Each f In lista
                Dim r = dt.Rows.Cast(Of DataRow).FirstOrDefault(Function(x) x.Try(Of Integer)(TempoTipoFaltum.Columns.Fk_LinhaMatriculaFalta, 0) = f.PK_LinhaMatriculaFalta AndAlso
                                                                 x.Try(Of Integer)(TempoTipoFaltum.Columns.Tempo, 0) = f.ID_TempoLectivo AndAlso
                                                                 x.Try(Of Integer)(TempoTipoFaltum.Columns.Fk_TipoFalta, 0) = f.FK_TipoFalta)
                If r Is Nothing Then Continue For
                f.HoraInicio = r.Try(Of String)(TempoTipoFaltum.Columns.HoraInicio, "")
                f.HoraFim = r.Try(Of String)(TempoTipoFaltum.Columns.HoraTermo, "")
                f.FK_MotivoJustificacaoFalta = r.Try(Of Integer)(TempoTipoFaltum.Columns.Fk_MotivoJustificacaoFalta, 0)
            Next
        End Sub

        ''' <summary>
        ''' As the five-argument ActualizaFaltaAluno (the day line keeps exactly the kinds given for the lesson time),
        ''' then stores on the lesson time's rows the lesson's start and end and its summary, and the justification
        ''' reason on the justified kind (4) alone.
        ''' </summary>
        Public Sub ActualizaFaltaAluno(ByVal IDLinhaMatriculaFalta As Integer, ByVal Tempo As Integer, ByVal HoraInicio As String, ByVal HoraTermo As String, ByVal TiposFalta As List(Of Integer),
                                       ByVal IDMotivoJustificacao As Integer, ByVal NomeUtilizador As String, ByVal UtilizadorLOG As String, ByVal IDSumario As Integer)
            ActualizaFaltaAluno(IDLinhaMatriculaFalta, Tempo, TiposFalta, NomeUtilizador, UtilizadorLOG)
            Dim pks As List(Of Integer) = DB.Select(TempoTipoFaltum.Columns.Pk_TempoTipoFalta).From(TempoTipoFaltum.Schema) _
                .Where(TempoTipoFaltum.Columns.Fk_LinhaMatriculaFalta).IsEqualTo(IDLinhaMatriculaFalta) _
                .And(TempoTipoFaltum.Columns.Tempo).IsEqualTo(Tempo).ExecuteDataSet.Tables(0).Distinct(TempoTipoFaltum.Columns.Pk_TempoTipoFalta)
            For Each pk In pks
                Dim t As New TempoTipoFaltum(pk)
                t.HoraInicio = HoraInicio
                t.HoraTermo = HoraTermo
                If IDSumario <> 0 Then t.Fk_ProfessorSumario = IDSumario
                t.Fk_MotivoJustificacaoFalta = If(t.Fk_TipoFalta = TipoFaltasEnum.FaltajUSTIFICADAaoDia, IDMotivoJustificacao, 0)
                t.Save(Mid(UtilizadorLOG & "", 1, 50))
            Next
        End Sub

    End Class
End Namespace
