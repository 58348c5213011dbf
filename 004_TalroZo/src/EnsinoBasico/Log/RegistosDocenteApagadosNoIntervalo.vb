' Turns stored log entries into list items that can be filtered. GetLog asks API.ListarTipos for
' the entities behind this log type and reads each entry's detail table through LogService. It
' reads ids from the table's first row and loads the matching professor, class, school year,
' subject and timetable slot. The results fill a DTOLog, which is kept only when every filter in
' the query matches. DTOLog then shows the filled DTO through FriendlyID and PrettyPrint.
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports InovarDal
Namespace EnsinoBasico.Log
Friend Class RegistosDocenteApagadosNoIntervalo
    Implements ILogType

    Public ReadOnly Property LogType As API.Tipo
        Get
            Return API.Tipo.ApagaRegistoDocenteNoIntervalo
        End Get
    End Property

    ''' <summary>
    ''' Lists the filters this log type accepts; GetLog reads the same five values from
    ''' query.NomeProfessor, AnoTurma, Turma, Disciplina and the DataDe/DataAte pair.
    ''' </summary>
    Public ReadOnly Property Filters As API.Filtro()
        Get
            Return New API.Filtro() {API.Filtro.NomeProfessor, API.Filtro.AnoTurma, API.Filtro.Turma, API.Filtro.Disciplina, API.Filtro.IntervaloDatas}
        End Get
    End Property

    ''' <summary>
    ''' Returns a new list on every call, in the order LogService yields entries per entity; an
    ''' empty list means nothing matched or no entries exist.
    ''' </summary>
    Public Function GetLog(query As API.Data) As IEnumerable(Of I) Implements ILogType.GetLog
        Dim results As New List(Of I)
        Dim LogService As New LogService("", "")
        For Each LogEntity In API.ListarTipos(LogType)
            For Each Log As LogService.LogItem In LogService.GetLogsAsDataTableWithDetails(LogEntity)
                ' Entries whose detail table has no rows carry no ids to resolve, so they are
                ' skipped before any lookup.
                Dim data As DataTable = Log.Obj
                If data.Rows.Count = 0 Then
                    Continue For
                End If
                Dim LogDTO As New DTOLog With {.CreatedBy = Log.CreatedBy, .CreatedOn = Log.CreatedOn, .IP = Log.IP}
                ' Only the first row is read; any further rows in the same table are ignored.
                Dim row As DataRow = data.Rows(0)
                ' A missing column gives 0 through Try, and the lookups below still run with id 0.
                Dim IdProfessor As Int32 = row.Try(DALENSINOBASICO.OfertaProfessor.Columns.Fk_Professor, 0)
                Dim OProfessor As New DALIDENT.Professor(IdProfessor)
                LogDTO.Data.OProfessor = New DTO.Professor With {.IdProfessor = IdProfessor,
                                                                 .NomeProfessor = OProfessor.Nome}
                Dim IdTurma As Int32 = row.Try(DALENSINOBASICO.OfertaCurricular.Columns.Fk_Turma, 0)
                Dim Turma As New DALENSINOBASICO.Turma(IdTurma)
                Dim AnoEscolar As New DALIDENT.NomeAnoEscolar(Turma.Fk_Ano)
                LogDTO.Data.ATurma = New DTO.Turma With {.IdTurma = IdTurma,
                                                         .DesignacaoTurma = Turma.Designacao,
                                                         .AnoLectivo = Turma.AnoLectivo,
                                                         .Ano = AnoEscolar.NomeAbreviadoParaTurma,
                                                         .IdAno = Turma.Fk_Ano}
                Dim IdDisciplina As Int32 = row.Try(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina, 0)
                Dim Disciplina As New DALENSINOBASICO.Disciplina(IdDisciplina)
                LogDTO.Data.ADisciplina = New DTO.Disciplina With {.IdDisciplina = IdDisciplina,
                                                                   .NomeDisciplina = Disciplina.NomeExtenso}
                Dim IdHorario As Int32 = row.Try(DALIDENT.Horario.Columns.Pk_Horario, 0)
                Dim Horario As New DALIDENT.Horario(IdHorario)
                ' A second Horario is loaded from Fk_GrupoOpcaoDisciplinar only to read its
                ' GrupoApoio.
                Dim GrupoHorario As New DALIDENT.Horario(Horario.Fk_GrupoOpcaoDisciplinar)
                LogDTO.Data.OHorario = New DTO.Horario With {.Dia = Horario.Dia,
                                                            .GrupoApoio = GrupoHorario.GrupoApoio,
                                                            .HoraInicio = Horario.HoraInicio,
                                                            .HoraTermo = Horario.HoraTermo,
                                                            .NumeroTurno = Horario.NumeroTurno,
                                                            .IdSala = Horario.Fk_Sala,
                                                            .CreatedBy = Horario.CreatedBy,
                                                            .CreatedOn = Horario.CreatedOn,
                                                            .ModifiedBy = Horario.ModifiedBy,
                                                            .ModifiedOn = Horario.ModifiedOn}

                ' Each text filter passes when the query value is empty; otherwise the stored name
                ' must be non-empty and contain the query text after NormComp2 is applied to both.
                ' For example, an empty query.Disciplina makes DisciplinaMatch True whatever the
                ' subject, while a non-empty query against an empty NomeExtenso gives False.
                Dim ProfessorMatch As Boolean = If(Not query.NomeProfessor.NullOrEmpty AndAlso Not OProfessor.Nome.NullOrEmpty AndAlso OProfessor.Nome.NormComp2.Contains(query.NomeProfessor.NormComp2), True, If(Not query.NomeProfessor.NullOrEmpty, False, True))
                Dim AnoMatch As Boolean = If(Not query.AnoTurma.NullOrEmpty AndAlso Not AnoEscolar.NomeAbreviadoParaTurma.NullOrEmpty AndAlso AnoEscolar.NomeAbreviadoParaTurma.NormComp2.Contains(query.AnoTurma.NormComp2), True, If(Not query.AnoTurma.NullOrEmpty, False, True))
                Dim DesignacaoTurmaMatch As Boolean = If(Not query.Turma.NullOrEmpty AndAlso Not Turma.Designacao.NullOrEmpty AndAlso Turma.Designacao.NormComp2.Contains(query.Turma.NormComp2), True, If(Not query.Turma.NullOrEmpty, False, True))
                Dim DisciplinaMatch As Boolean = If(Not query.Disciplina.NullOrEmpty AndAlso Not Disciplina.NomeExtenso.NullOrEmpty AndAlso Disciplina.NomeExtenso.NormComp2.Contains(query.Disciplina.NormComp2), True, If(Not query.Disciplina.NullOrEmpty, False, True))
                ' The date range applies only when both DataDe and DataAte have a year above 1900;
                ' then Horario.Dia's date must fall between them. If DataAte is left at its
                ' default (year 1), the range is ignored and this is True.
                Dim IntervaloMatch As Boolean = (If(query.DataDe.Year > 1900 AndAlso query.DataAte.Year > 1900 AndAlso Horario.Dia.Date.IsBetween(query.DataDe.Date, query.DataAte.Date), True, If(query.DataDe.Year > 1900 AndAlso query.DataAte.Year > 1900, False, True)))
                ' These nested checks add the entry only when all five matches hold; failing any
                ' one skips it.
                If ProfessorMatch Then
                    If Not AnoMatch Then Continue For
                    If Not DesignacaoTurmaMatch Then Continue For
                    If Not DisciplinaMatch Then Continue For
                    If Not IntervaloMatch Then Continue For
                    results.Add(LogDTO)
                End If
            Next
        Next
        Return results

    End Function

    ''' <summary>
    ''' Groups the resolved details of one log entry. Each property is created with New, so DTOLog
    ''' can read nested members even when GetLog has not assigned them.
    ''' </summary>
    Friend Class DTO

        Public Class Professor
            Property IdProfessor As Int32
            Property NomeProfessor As String
        End Class
        Public Class Turma
            Property IdTurma As Int32
            Property IdAno As Int32
            Property DesignacaoTurma As String
            Property Ano As String
            Property AnoLectivo As Int32
        End Class
        Public Class Disciplina
            Property IdDisciplina As Int32
            Property NomeDisciplina As String
        End Class
        Public Class Horario
            Inherits BaseDTO
            Property Dia As Date
            Property HoraInicio As String
            Property HoraTermo As String
            Property NumeroTurno As Int32
            Property GrupoApoio As String
            Property IdSala As Int32
        End Class
        Property OProfessor As New Professor
        Property ATurma As New Turma
        Property ADisciplina As New Disciplina
        Property OHorario As New Horario
    End Class

    Public Class DTOLog
        Implements I


        ''' <summary>
        ''' ReadOnly holds only the reference; GetLog replaces its inner properties (OProfessor,
        ''' ATurma and so on) after construction.
        ''' </summary>
        Friend ReadOnly Property Data As New DTO

        Public Property CreatedBy As String Implements I.CreatedBy

        Public Property CreatedOn As Date Implements I.CreatedOn

        ''' <summary>
        ''' Joins eight labelled parts with ", ". The "Hora início" part holds Dia, and HoraInicio
        ''' follows as its own unlabelled part.
        ''' </summary>
        Public Function FriendlyID() As String Implements I.FriendlyID
            Dim sep = ", "
            Dim toJoin As String() = {"Professor: " & Data.OProfessor.NomeProfessor,
                                      "Ano/Turma: " & Data.ATurma.Ano & " - " & Data.ATurma.DesignacaoTurma,
                                      "Disciplina: " & Data.ADisciplina.NomeDisciplina,
                                      "Hora início: " & Data.OHorario.Dia,
                                      Data.OHorario.HoraInicio,
                                      "Hora termo: " & Data.OHorario.HoraTermo,
                                      "Turno: " & Data.OHorario.NumeroTurno,
                                      "Id Sala; " & Data.OHorario.IdSala}

            Return String.Join(sep, toJoin)
        End Function

        ''' <summary>
        ''' Dumps only Data via ServiceStack's TypeSerializer, so CreatedBy, CreatedOn and IP do not
        ''' appear in this text.
        ''' </summary>
        Public Function PrettyPrint() As String Implements I.PrettyPrint
            Return ServiceStack.Text.TypeSerializer.Dump(Of DTO)(Me.Data)
        End Function

        Public Property IP As String Implements I.IP
    End Class

End Class
End Namespace
