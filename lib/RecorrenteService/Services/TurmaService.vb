Imports InovarRecorrenteDAL.DAL
Imports RecorrenteService.DALDTOs
Imports MilaLia.Core.Extensions.Data
Imports SubSonic

Namespace Services
    ''' <summary>
    ''' Each method builds its own SubSonic query or loads generated records, and the class keeps no
    ''' fields, so the methods need no set-up and can be called in any order.
    ''' </summary>
    Public Class TurmaService

        ''' <summary>
        ''' True when the teacher is the class's director; False also when the class has none.
        ''' </summary>
        Public Function VerificaDirectorTumaDaTurma(ByVal IDTurma As Integer, ByVal IDProfessor As Integer) As Boolean
            Dim Turma As New Turma(IDTurma)

            ' Checking HasValue first keeps an empty director column out of the comparison, which
            ' is why a class without a director gives False instead of matching any teacher ID.
            If Turma.Fk_ProfessorDirectorTurmaHasValue Then
                Return Turma.Fk_ProfessorDirectorTurma = IDProfessor
            End If

            Return False
        End Function

        ''' <summary>
        ''' The class's director with the attendance weekday (2 to 7 give segunda-feira to sábado, any
        ''' other value "") and the attendance lesson time ("" when none is set).
        ''' </summary>
        Public Function DaDadosDirectorTurma(ByVal IDTurma As Integer) As List(Of DTODirectorTurma)
            Dim ListaDirectoresTurma As New List(Of DTODirectorTurma)

            ' The filter is on the class's primary key, so the query returns at most one row and
            ' the list holds zero or one directors; an unknown class ID gives an empty list.
            Dim DsDirectores As DataSet = DB.Select(Turma.DTDiaSemanaAtendeColumn, Turma.Fk_TempoLectivoDTTempoAtendeColumn, Turma.Fk_ProfessorDirectorTurmaColumn) _
                .From(Turma.Schema).Where(Turma.Pk_TurmaColumn).IsEqualTo(IDTurma).ExecuteDataSet()

            For Each DRProfessor As DataRow In DsDirectores.Tables(0).Rows
                Dim Professor As New InovarDal.DALIDENT.Professor(DRProfessor.Try(Turma.Columns.Fk_ProfessorDirectorTurma, 0))
                Dim NomeDia As String = ""

                ' Values 2 to 7 map Monday to Saturday, so 4 gives "quarta-feira", while 1 or the
                ' fallback 0 matches no case and leaves the weekday as "".
                Select Case DRProfessor.Try(Turma.Columns.DTDiaSemanaAtende, 0)
                    Case 2
                        NomeDia = "segunda-feira"
                    Case 3
                        NomeDia = "terça-feira"
                    Case 4
                        NomeDia = "quarta-feira"
                    Case 5
                        NomeDia = "quinta-feira"
                    Case 6
                        NomeDia = "sexta-feira"
                    Case 7
                        NomeDia = "sábado"
                End Select

                Dim StrHoraTempo As String = ""
                ' A zero ID stands for no lesson time, so no time record is loaded and the text
                ' stays "".
                Dim IDTempo As Integer = DRProfessor.Try(Turma.Columns.Fk_TempoLectivoDTTempoAtende, 0)
                If IDTempo <> 0 Then
                    Dim Tempo As New AnoLectivoTempoLectivo(IDTempo)
                    ' A start of 10:00 and an end of 10:50 would give "10:00 às 10:50 horas".
                    StrHoraTempo = Tempo.HoraInicio & " às " & Tempo.HoraTermo & " horas"
                End If

                ListaDirectoresTurma.Add(New DTODirectorTurma(Professor.Nome, NomeDia, StrHoraTempo))
            Next

            Return ListaDirectoresTurma
        End Function

        ''' <summary>
        ''' The class of the enrolment's first line found, or 0 when there is none.
        ''' </summary>
        Public Function DaIDTurmaPelaMatricula(ByVal IDMatricula As Integer) As Integer
            ' Each enrolment line reaches a class through its shift offer and curricular offer;
            ' grouping by class and enrolment turns many lines into one row per distinct class,
            ' and only the first row is used.
            Dim DsTurma As DataSet = DB.Select(New Aggregate(OfertaCurricular.Fk_TurmaColumn, "IDTurma", AggregateFunction.GroupBy),
                                               New Aggregate(LinhaMatricula.Fk_MatriculaColumn, AggregateFunction.GroupBy)) _
                .From(LinhaMatricula.Schema) _
                .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
                .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                .Where(LinhaMatricula.Fk_MatriculaColumn).IsEqualTo(IDMatricula).ExecuteDataSet()

            ' An enrolment with no lines gives no rows, and a class column that is null on the
            ' first row also returns 0.
            If DsTurma.Tables(0).Rows.Count = 0 Then Return 0
            If DsTurma.Tables(0).Rows(0).Item(0) Is DBNull.Value Then Return 0

            Return CInt(DsTurma.Tables(0).Rows(0).Item(0))
        End Function

    End Class
End Namespace
