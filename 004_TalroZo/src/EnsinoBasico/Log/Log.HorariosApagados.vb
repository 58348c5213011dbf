' Turns log entries for two timetable log types into entries that can be listed and filtered.
' HorarioApagado casts each logged object to a DALIDENT.Horario and loads the related professor,
' class, school year and subject by their foreign keys. It filters on the query's professor,
' class, class-year and date range, then wraps the results in DTOLog items. HorarioDiaApagado
' keeps each logged object as text and filters it only by date, when that text parses as one. Both
' classes loop over every type that API.ListarTipos returns for their LogType, so one query can
' gather several log types.
Imports InovarDal
Imports InovarDal.DALIDENT
Imports MilaLia.Core.Extensions

Namespace EnsinoBasico.Log

    Friend Class HorarioApagado
        Implements ILogType

#Region "DTO"
        ''' <summary>
        ''' Snapshot of the logged timetable entry. Each group is created with New, so FriendlyID
        ''' and PrettyPrint can read nested properties even when GetLog has not filled a group.
        ''' </summary>
        Friend Class DTO
            Public Class Professor
                Public Property IdProfessor As Integer
                Public Property NomeProfessor As String
            End Class

            ''' <summary>
            ''' The audit fields CreatedBy, CreatedOn, ModifiedBy and ModifiedOn come from BaseDTO;
            ''' GetLog copies them from the timetable record itself, separate from the log entry's
            ''' own CreatedBy/CreatedOn.
            ''' </summary>
            Public Class Horario : Inherits BaseDTO
                Public Property Dia As Date
                Public Property HoraInicio As String
                Public Property HoraTermo As String
                ''' <summary>
                ''' Holds the room's foreign key (Fk_Sala) as stored, not a number looked up from a
                ''' room record.
                ''' </summary>
                Public Property NumeroSala As Integer
            End Class

            Public Class Disciplina
                Public Property IdDisciplina As Integer
                Public Property NomeDisciplina As String
                Public Property IdTipoDisciplina As Integer
                Public Property TipoDisciplina As String
                Public Property NumeroTurno As Integer
                Public Property IdGrupoOpcaoDisciplinar As Integer
                Public Property GrupoOpcaoDisciplinar As String
            End Class

            Public Class Turma
                Public Property IdTurma As Integer
                Public Property IdAno As Integer
                Public Property DesignacaoTurma As String
                Public Property Ano As String
                Public Property AnoLectivo As Integer

            End Class



            Public Property OProfessor As New Professor
            Public Property OHorario As New Horario
            Public Property ADisciplina As New Disciplina
            Public Property ATurma As New Turma


        End Class
#End Region

        Public ReadOnly Property LogType As API.Tipo
            Get
                Return API.Tipo.ApagaHorario
            End Get
        End Property

        Public ReadOnly Property Filters As API.Filtro()
            Get
                ' Each filter advertised here has a matching check in GetLog; adding one here
                ' without a check there would not filter anything.
                Return {API.Filtro.NomeProfessor, API.Filtro.AnoTurma, API.Filtro.Turma, API.Filtro.IntervaloDatas}
            End Get
        End Property

        Public Function GetLog(query As API.Data) As IEnumerable(Of I) Implements ILogType.GetLog
            Dim items As New List(Of I)

            Dim service As New LogService

            For Each type In API.ListarTipos(Me.LogType)
                ' DirectCast throws if a logged object is not a DALIDENT.Horario, which stops the
                ' whole query rather than skipping the entry.
                For Each o As LogService.LogItem In service.GetLogAsSubSonicWithDetails(Of DALIDENT.Horario)(type)

                    Dim horario = DirectCast(o.Obj, DALIDENT.Horario)
                    Dim dto As New DTOLog With {.CreatedBy = o.CreatedBy, .CreatedOn = o.CreatedOn, .IP = o.IP}
                    ' Building a DAL object from a key loads that record, so each log entry costs
                    ' several lookups; professor, class and school year are loaded before
                    ' filtering because the filters need their names.
                    Dim oProfessor As New DALIDENT.Professor(horario.Fk_Professor)
                    dto.Data.OProfessor = New DTO.Professor With {
                        .IdProfessor = horario.Fk_Professor,
                        .NomeProfessor = oProfessor.Nome
                    }
                    dto.Data.OHorario = New DTO.Horario With {
                        .HoraInicio = horario.HoraInicio,
                        .HoraTermo = horario.HoraTermo,
                        .Dia = horario.Dia,
                        .NumeroSala = horario.Fk_Sala,
                        .CreatedBy = horario.CreatedBy,
                        .CreatedOn = horario.CreatedOn,
                        .ModifiedBy = horario.ModifiedBy,
                        .ModifiedOn = horario.ModifiedOn
                    }
                    Dim oTurma As New DALENSINOBASICO.Turma(horario.Fk_Turma)
                    Dim oAnoEscolar As New DALIDENT.NomeAnoEscolar(oTurma.Fk_Ano)
                    dto.Data.ATurma = New DTO.Turma With {
                        .IdTurma = horario.Fk_Turma,
                        .DesignacaoTurma = oTurma.Designacao,
                        .Ano = oAnoEscolar.NomeAbreviadoParaTurma,
                        .IdAno = oTurma.Fk_Ano,
                        .AnoLectivo = oTurma.AnoLectivo
                    }
                    ' The date range is active only when both bounds have a year after 1900. A
                    ' bound left at the Date default (year 1) turns the range off, and every entry
                    ' passes.
                    Dim filtroDatas As Boolean = ((query.DataDe.Year > 1900 AndAlso query.DataAte.Year > 1900 AndAlso horario.Dia.Date.IsBetween(query.DataDe.Date, query.DataAte.Date)) OrElse query.DataDe.Year <= 1900 OrElse query.DataAte.Year <= 1900)
                    ' Each text filter passes when its query field is empty. Otherwise both sides
                    ' are normalised with NormComp2 and matched as a substring, so a partial name
                    ' matches. A record with an empty name fails any non-empty query.
                    Dim filtroProfessor As Boolean = ((Not query.NomeProfessor.NullOrEmpty() AndAlso Not oProfessor.Nome.NullOrEmpty() AndAlso oProfessor.Nome.NormComp2().Contains(query.NomeProfessor.NormComp2())) OrElse query.NomeProfessor.NullOrEmpty())
                    Dim filtroTurma As Boolean = ((Not query.Turma.NullOrEmpty() AndAlso Not oTurma.Designacao.NullOrEmpty() AndAlso oTurma.Designacao.NormComp2().Contains(query.Turma.NormComp2())) OrElse query.Turma.NullOrEmpty())

                    Dim filtroAnoTurma As Boolean = ((Not query.AnoTurma.NullOrEmpty() AndAlso Not oAnoEscolar.NomeAbreviadoParaTurma.NullOrEmpty() AndAlso oAnoEscolar.NomeAbreviadoParaTurma.NormComp2().Contains(query.AnoTurma.NormComp2())) OrElse query.AnoTurma.NullOrEmpty())
                    ' Entries are rejected before the subject, option-group and subject-type
                    ' lookups, so filtered-out entries skip three more loads.
                    If Not (filtroDatas AndAlso filtroProfessor AndAlso filtroTurma AndAlso filtroAnoTurma) Then Continue For

                    Dim oDisciplina As DALENSINOBASICO.Disciplina = New DALENSINOBASICO.Disciplina(horario.Fk_Disciplina)
                    Dim oGrupoOpcaoDisciplinar As DALMISI.GrupoOpcaoDisciplinar = New DALMISI.GrupoOpcaoDisciplinar(horario.Fk_GrupoOpcaoDisciplinar)
                    Dim oTipoDisciplina As DALENSINOBASICO.TipoDisciplinaSecundario = New DALENSINOBASICO.TipoDisciplinaSecundario(horario.Fk_TipoDisciplina)

                    ' Stored ids are kept next to the looked-up names, so the entry still shows
                    ' which keys were referenced even if a name comes back empty.
                    dto.Data.ADisciplina = New DTO.Disciplina With {
                        .IdDisciplina = horario.Fk_Disciplina,
                        .NomeDisciplina = oDisciplina.NomeExtenso,
                        .GrupoOpcaoDisciplinar = oGrupoOpcaoDisciplinar.Abreviatura,
                        .IdGrupoOpcaoDisciplinar = horario.Fk_GrupoOpcaoDisciplinar,
                        .NumeroTurno = horario.NumeroTurno,
                        .TipoDisciplina = oTipoDisciplina.Designacao,
                        .IdTipoDisciplina = horario.Fk_TipoDisciplina
                    }
                    items.Add(dto)
                Next
            Next

            Return items
        End Function

        ''' <summary>
        ''' Entry returned to the log API; Data is read-only and pre-created, so GetLog fills its
        ''' groups in place.
        ''' </summary>
        Public Class DTOLog : Implements I
            Friend ReadOnly Property Data As New DTO

#Region "I"
            Public Property CreatedBy As String Implements I.CreatedBy
            Public Property CreatedOn As Date Implements I.CreatedOn
            Public Function FriendlyID() As String Implements I.FriendlyID


                ' Produces one comma-separated summary line: professor, subject, "year - class",
                ' day, and start/end hours. The day is converted to text by default Date
                ' conversion, so its format follows the current culture.
                Return String.Join(", ", {
                            Data.OProfessor.NomeProfessor,
                            Data.ADisciplina.NomeDisciplina,
                            Data.ATurma.Ano + " - " + Data.ATurma.DesignacaoTurma,
                            Data.OHorario.Dia,
                            "Hora Inicio: " + Data.OHorario.HoraInicio,
                            "Hora Termo: " + Data.OHorario.HoraTermo
                    })
            End Function
            Public Function PrettyPrint() As String Implements I.PrettyPrint
                ' Dumps the whole nested DTO, including the ids and audit fields that FriendlyID
                ' leaves out.
                Return ServiceStack.Text.TypeSerializer.Dump(Data)
            End Function
            Public Property IP As String Implements I.IP
#End Region

        End Class

    End Class

    ''' <summary>
    ''' Log type whose payload is only text; there are no related records to resolve.
    ''' </summary>
    Friend Class HorarioDiaApagado
        Implements ILogType

#Region "DTO"



        Public Class DTOLog : Implements I

            ''' <summary>
            ''' Raw text of the logged object; it serves as both the summary and the detailed view.
            ''' </summary>
            Friend Property Data As String

#Region "I"
            Public Property CreatedBy As String Implements I.CreatedBy
            Public Property CreatedOn As Date Implements I.CreatedOn
            Public Function FriendlyID() As String Implements I.FriendlyID

                Return Data

            End Function
            Public Function PrettyPrint() As String Implements I.PrettyPrint
                Return Data
            End Function
            Public Property IP As String Implements I.IP
#End Region

        End Class
#End Region

        Public ReadOnly Property LogType As API.Tipo
            Get
                Return API.Tipo.ApagaDiaHorario
            End Get
        End Property

        Public ReadOnly Property Filters As API.Filtro()
            Get
                ' Only a date range is offered because the text payload carries nothing else to
                ' filter on.
                Return {API.Filtro.IntervaloDatas}
            End Get
        End Property

        Public Function GetLog(query As API.Data) As IEnumerable(Of I) Implements ILogType.GetLog
            Dim items As New List(Of I)

            Dim service As New LogService

            For Each type In API.ListarTipos(Me.LogType)
                ' Uses GetLogWithDetails instead of the typed variant, so objects are not cast and
                ' any payload type is accepted through ToString.
                For Each o As LogService.LogItem In service.GetLogWithDetails(type)

                    Dim x = o.Obj.ToString
                    Dim dto As New DTOLog With {.CreatedBy = o.CreatedBy, .CreatedOn = o.CreatedOn, .IP = o.IP}
                    dto.Data = x


                    ' Text that IsDate rejects keeps this year-1900 fallback. When the range is
                    ' active, both of its bounds have a year after 1900, so the fallback always
                    ' lies before them. When the range is off, the entry passes regardless.
                    Dim w = New Date(1900, 1, 1)
                    ' IsDate and CDate parse with the current culture, so the same text can be
                    ' accepted or rejected depending on regional settings.
                    If IsDate(dto.Data) Then w = CDate(dto.Data)

                    Dim filtroDatas As Boolean = ((query.DataDe.Year > 1900 AndAlso query.DataAte.Year > 1900 AndAlso w.Date.IsBetween(query.DataDe.Date, query.DataAte.Date)) OrElse query.DataDe.Year <= 1900 OrElse query.DataAte.Year <= 1900)
                    If Not (filtroDatas) Then Continue For


                    items.Add(dto)
                Next
            Next

            Return items
        End Function

    End Class


End Namespace
