' Builds turma and enrolled-student lists for the Recorrente subsystem from the
' InovarRecorrenteDAL tables, shaped as shared DTOs. Each turma's year key is raised by 90 on
' output, and GetFKAnoDaTurmaRecorrenteReal lowers keys 104 to 106 back again. GetAnoDescricao
' builds the year label from the unshifted key. Student lists join the offer, shift,
' enrolment-line and enrolment tables for one turma, and each row is filled out with data loaded
' through Entidade.
Imports System.Collections.Generic
Imports System.Data
Imports System.Linq
Imports Ionic.Zip
Imports Telerik.Reporting.Processing
Imports TalroZo.DALDTOs
Imports TalroZo.EnsinoBasico
Imports TalroZo.EnsinoBasico.DAL
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data

Namespace GLOBAL_.Recorrente
    Public Class RecorrenteTurmaService

        Public Shared Function DaListaTurmasParaUtilizador(anoLectivo As Integer) As List(Of DTOTurmas)

            Dim lista As New List(Of DTOTurmas)

            ' When the subsystem is absent, the method returns an empty list without querying.
            If Not SubSistema.TemRecorrente() Then
                Return lista
            End If

            Dim dt As DataTable = InovarRecorrenteDAL.DAL.DB.Select(
                        InovarRecorrenteDAL.DAL.Turma.Columns.Pk_Turma,
                        InovarRecorrenteDAL.DAL.Turma.Columns.Designacao,
                        InovarRecorrenteDAL.DAL.Turma.Columns.Fk_Ano,
                        InovarRecorrenteDAL.DAL.Turma.Columns.Fk_ProfessorDirectorTurma) _
                .From(InovarRecorrenteDAL.DAL.Turma.Schema) _
                .Where(InovarRecorrenteDAL.DAL.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
                .ExecuteDataSet().Tables(0)

            For Each row As DataRow In dt.Rows
                ' A missing Fk_Ano becomes 0. That gives year key 90 and the label "-4º".
                Dim fkAno = DataRows.Try(Of Integer)(row, InovarRecorrenteDAL.DAL.Turma.Columns.Fk_Ano, 0)
                Dim fkAnoRecorrenteMarcerlado = GetFKAnoRecorrenteMartelado(fkAno)

                Dim anoDescricao = GetAnoDescricao(fkAno)

                ' The DTO gets the shifted year key, and the label in two positions. It also gets
                ' the director teacher key (0 when missing) and the anoLectivo that was asked for,
                ' not a value read from the row.
                Dim turma As New DTOTurmas _
                                (DataRows.Try(Of Integer)(row, InovarRecorrenteDAL.DAL.Turma.Columns.Pk_Turma, 0), fkAnoRecorrenteMarcerlado, 1, DataRows.Try(Of String)(row, InovarRecorrenteDAL.DAL.Turma.Columns.Designacao), anoDescricao, anoDescricao, "",
                                 False, 0, "", DataRows.Try(Of Integer)(row, InovarRecorrenteDAL.DAL.Turma.Columns.Fk_ProfessorDirectorTurma, 0), 0, 0, "", "", anoLectivo, ModalidadeDeEnsino.Recorrente)
                ' Every turma in this list gets FK_NivelEnsino 47 and the Recorrente AppItem.
                turma.FK_NivelEnsino = 47
                turma.AppItem_ = MilaLia.Core.Shared.AppItem.Recorrente
                lista.Add(turma)
            Next

            Return lista

        End Function

        ''' <summary>
        ''' For example, 14 becomes 104. GetFKAnoDaTurmaRecorrenteReal reverses this only for
        ''' results 104 to 106, which come from inputs 14 to 16.
        ''' </summary>
        Private Shared Function GetFKAnoRecorrenteMartelado(fkAno As Integer) As Integer
            Return fkAno + 90
        End Function

        Public Shared Function GetFKAnoDaTurmaRecorrenteReal(fkAno As Integer) As Integer
            ' Keys outside 104 to 106 are returned unchanged, so a key shifted from any other raw
            ' year stays shifted (raw 10 gives 100, which comes back as 100).
            If fkAno >= 104 AndAlso fkAno <= 106 Then
                Return fkAno - 90
            Else
                Return fkAno
            End If
        End Function

        Public Shared Function GetAnoDescricao(fkAno As Integer) As String

            ' For example, 14 gives "10º". The method expects the raw key: the shifted key 104
            ' would give "100º".
            Return (fkAno - 4).ToString() & "º"

        End Function


        Public Shared Function GetAlunosTurmaMatriculados(IDTurma As Integer) As List(Of DTOAlunosDaDisciplinaDoProfessor)

            Dim lista As New List(Of DTOAlunosDaDisciplinaDoProfessor)()

            ' Every selected column is grouped. The result has one row per distinct mix of order
            ' number, student, situation, enrolment, turma and guardian, so lines that differ only
            ' in other columns collapse into one row.
            Dim q As SubSonic.SqlQuery = InovarRecorrenteDAL.DAL.DB.Select(New SubSonic.Aggregate(InovarRecorrenteDAL.DAL.Matricula.NumeroOrdemTurmaColumn, "NumeroOrdem", SubSonic.AggregateFunction.GroupBy), New SubSonic.Aggregate(InovarRecorrenteDAL.DAL.Matricula.Fk_AlunoColumn, "IDAluno", SubSonic.AggregateFunction.GroupBy), New SubSonic.Aggregate(InovarRecorrenteDAL.DAL.SituacaoMatricula.AbreviaturaColumn, "Situacao", SubSonic.AggregateFunction.GroupBy), New SubSonic.Aggregate(InovarRecorrenteDAL.DAL.Matricula.Pk_MatriculaColumn, "IDMatricula", SubSonic.AggregateFunction.GroupBy), New SubSonic.Aggregate(InovarRecorrenteDAL.DAL.OfertaCurricular.Fk_TurmaColumn, SubSonic.AggregateFunction.GroupBy), New SubSonic.Aggregate(InovarRecorrenteDAL.DAL.Matricula.EncarregadoEducacaoColumn, "IDEncEdu", SubSonic.AggregateFunction.GroupBy))
            q.From(InovarRecorrenteDAL.DAL.OfertaCurricular.Schema).InnerJoin(InovarRecorrenteDAL.DAL.OfertaTurno.Fk_OfertaCurricularColumn, InovarRecorrenteDAL.DAL.OfertaCurricular.Pk_OfertaCurricularColumn).InnerJoin(InovarRecorrenteDAL.DAL.LinhaMatricula.Fk_OfertaTurnoColumn, InovarRecorrenteDAL.DAL.OfertaTurno.Pk_OfertaTurnoColumn).InnerJoin(InovarRecorrenteDAL.DAL.Matricula.Pk_MatriculaColumn, InovarRecorrenteDAL.DAL.LinhaMatricula.Fk_MatriculaColumn).InnerJoin(InovarRecorrenteDAL.DAL.SituacaoMatricula.Pk_SituacaoMatriculaColumn, InovarRecorrenteDAL.DAL.LinhaMatricula.Fk_SituacaoMatriculaColumn) _
                .Where(InovarRecorrenteDAL.DAL.OfertaCurricular.Columns.Fk_Turma).IsEqualTo(IDTurma) _
                .And(InovarRecorrenteDAL.DAL.LinhaMatricula.Columns.Fk_SituacaoMatricula).In(New Object() {6, 7})

            Dim ds As DataSet = q.ExecuteDataSet()
            Dim dt As DataTable = ds.Tables(0)

            For Each r As DataRow In dt.Rows
                Dim nid As Integer = MilaLia.Core.Extensions.Data.DataRows.Try(Of Integer)(r, "IDAluno", 0)
                Dim matid As Integer = MilaLia.Core.Extensions.Data.DataRows.Try(Of Integer)(r, "IDMatricula", 0)

                ' Situacao is part of the grouping, so an enrolment with lines in both situations
                ' comes back as two rows. Only the first is kept, and the abbreviation shown
                ' depends on row order.
                If lista.Exists(Function(x) x.IDMatricula = matid) Then
                    Continue For
                End If

                Dim entidade As New Entidade
                ' Name, age and process number come from this loaded Entidade, one load for each
                ' kept row.
                entidade.LoadAluno(nid, 0)

                Dim result As New DTOAlunosDaDisciplinaDoProfessor _
                (
                    DataRows.Try(Of Integer)(r, "NumeroOrdem", 0),
                    nid,
                    entidade.Nome,
                    entidade.Idade,
                    DataRows.Try(Of String)(r, "Situacao", ""),
                    entidade.Processo,
                    matid,
                    0,
                    IDTurma,
                    -1,
                    0,
                    -1,
                    0,
                    MilaLia.Core.Shared.AppItem.Recorrente
                )
                ' A missing guardian key becomes 0.
                result.IdEncarregadoEducacao = DataRows.Try(r, "IDEncEdu", 0)

                lista.Add(result)
            Next
            Return lista

        End Function



    End Class
End Namespace
