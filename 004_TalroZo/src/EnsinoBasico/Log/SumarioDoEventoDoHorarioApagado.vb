' Reads log records of the LogType kind that carry a Horario, and turns them into entries filtered
' by teacher, year, class and subject. GetLog goes through each type string that API.ListarTipos
' returns for LogType and reads each logged Horario. It loads the linked teacher, class, year,
' subject, option group and subject type by foreign key. It keeps only the entries that match
' every non-empty query field. Each kept entry is a DTOLog whose nested DTO holds the looked-up
' names. FriendlyID joins them into one line and PrettyPrint dumps the whole DTO.
Imports InovarDal.CONFIG
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALGINASIO
Imports InovarDal.DALIDENT
Imports InovarDal.DALISSUE
Imports InovarDal.DALMISI
Imports InovarDal.DALSECUNDARIO
Imports MilaLia.Core.Extensions
Imports ServiceStack.Text
Imports SisoDb

Namespace EnsinoBasico.Log
    Class SumarioDoEventoDoHorarioApagado
        Implements ILogType

        Public Function GetLog(ByVal query As _
                               API.Data) As _
                               IEnumerable(Of I) _
            Implements ILogType.GetLog
            ' Collects only the entries that pass all four filters, in the order the log service
            ' returns them.
            Dim LogEntries As New List(Of I)
            Dim logService = New LogService("", "")
            For Each strLogType In API.ListarTipos(LogType)
                ' Each log item's Obj is cast to Horario below, so every item returned for a type
                ' string must hold one.
                For Each logitem In logService.GetLogAsSubSonicWithDetails(Of GalmelioDal.DALIDENT.Horario)(strLogType)
                    Dim objLog = CType(logitem.Obj, GalmelioDal.DALIDENT.Horario)
                    Dim entry As New DTOLog With {.CreatedBy = logitem.CreatedBy, .CreatedOn = logitem.CreatedOn, .IP = logitem.IP}
                    ' Every related record is loaded before filtering, so entries that are later
                    ' dropped still cost one load per lookup.
                    Dim objProfessor As New GalmelioDal.DALIDENT.Professor(objLog.Fk_Professor)
                    entry.Data.OProfessor = New DTO.Professor() With {.IdProfessor = objLog.Fk_Professor, .NomeProfessor = objProfessor.Nome}
                    Dim objTurma As New GalmelioDal.DALENSINOBASICO.Turma(objLog.Fk_Turma)
                    ' The year is reached through the class's Fk_Ano, not through the logged
                    ' Horario, so it follows the class record as it is now.
                    Dim objAno As New GalmelioDal.DALIDENT.NomeAnoEscolar(objTurma.Fk_Ano)
                    entry.Data.ATurma = New DTO.Turma() With {.IdTurma = objLog.Fk_Turma, .DesignacaoTurma = objTurma.Designacao, .IdAno = objTurma.Fk_Ano, .Ano = objAno.NomeAbreviadoParaTurma, .AnoLectivo = objTurma.AnoLectivo}
                    Dim objDisciplina As New GalmelioDal.DALENSINOBASICO.Disciplina(objLog.Fk_Disciplina)
                    Dim objgOD As New GalmelioDal.DALMISI.GrupoOpcaoDisciplinar(objLog.Fk_GrupoOpcaoDisciplinar)
                    Dim objtd As New GalmelioDal.DALENSINOBASICO.TipoDisciplinaSecundario(objLog.Fk_TipoDisciplina)
                    entry.Data.ADisciplina = New DTO.Disciplina() With {.IdDisciplina = objLog.Fk_Disciplina, .NomeDisciplina = objDisciplina.NomeExtenso, .IdTipoDisciplina = objLog.Fk_TipoDisciplina, .TipoDisciplina = objtd.Designacao, .IdGrupoOpcaoDisciplinar = objLog.Fk_GrupoOpcaoDisciplinar, .GrupoOpcaoDiscipinar = objgOD.Abreviatura}
                    ' Each flag is True when its query field is empty. Otherwise it is True only
                    ' when the record's text is non-empty and its NormComp2 form contains the
                    ' query's NormComp2 form. For example, an empty NomeProfessor query passes
                    ' every teacher. A non-empty query against a teacher with an empty Nome fails.
                    Dim bProfessor As Boolean = (Not query.NomeProfessor.NullOrEmpty AndAlso Not objProfessor.Nome.NullOrEmpty AndAlso objProfessor.Nome.NormComp2.Contains(query.NomeProfessor.NormComp2)) OrElse query.NomeProfessor.NullOrEmpty
                    Dim bTurma As Boolean = (Not query.Turma.NullOrEmpty AndAlso Not objTurma.Designacao.NullOrEmpty AndAlso objTurma.Designacao.NormComp2.Contains(query.Turma.NormComp2)) OrElse query.Turma.NullOrEmpty
                    Dim bAno As Boolean = (Not query.AnoTurma.NullOrEmpty AndAlso Not objAno.NomeAbreviadoParaTurma.NullOrEmpty AndAlso objAno.NomeAbreviadoParaTurma.NormComp2.Contains(query.AnoTurma.NormComp2)) OrElse query.AnoTurma.NullOrEmpty
                    Dim bDisciplina As Boolean = (Not query.Disciplina.NullOrEmpty AndAlso Not objDisciplina.NomeExtenso.NullOrEmpty AndAlso objDisciplina.NomeExtenso.NormComp2.Contains(query.Disciplina.NormComp2)) OrElse query.Disciplina.NullOrEmpty
                    ' Only entries that pass all four checks get OHorario and are kept. So every
                    ' returned entry has OProfessor, ATurma, ADisciplina and OHorario set, which
                    ' FriendlyID depends on.
                    If bProfessor AndAlso bTurma AndAlso bAno AndAlso bDisciplina Then
                        entry.Data.OHorario = New DTO.Horario() With {.Dia = objLog.Dia, .HoraInicio = objLog.HoraInicio, .HoraTermo = objLog.HoraTermo, .IdSala = objLog.Fk_Sala}
                        LogEntries.Add(entry)
                    End If
                Next
            Next
            Return LogEntries
        End Function

        ''' <summary>
        ''' Selects which log type strings GetLog reads through API.ListarTipos.
        ''' </summary>
        Public ReadOnly Property LogType As _
            API.Tipo
            Get
                Return API.Tipo.ApagaSumariodoEventoDoHorario
            End Get
        End Property

        Public ReadOnly Property Filters() As API.Filtro()
            Get
                ' Names the same four query fields that GetLog checks: NomeProfessor, AnoTurma,
                ' Turma and Disciplina.
                Return {API.Filtro.NomeProfessor, API.Filtro.AnoTurma, API.Filtro.Turma, API.Filtro.Disciplina}
            End Get
        End Property

        ''' <summary>
        ''' Nested data for one log entry. GetLog fills the professor, class, subject and timetable
        ''' parts, but never sets OSumario.
        ''' </summary>
        Friend Class DTO
            Public Property OProfessor As Professor
            Public Property ATurma As Turma
            Public Property ADisciplina As Disciplina
            Public Property OSumario As Sumario
            Public Property OHorario As Horario

            Class Professor
                Public Property IdProfessor As Integer
                Public Property NomeProfessor As String
            End Class

            Class Turma
                Public Property IdTurma As Integer
                Public Property IdAno As Integer
                Public Property DesignacaoTurma As String
                ''' <summary>
                ''' Holds the year's NomeAbreviadoParaTurma, which is the text the AnoTurma filter
                ''' matches against.
                ''' </summary>
                Public Property Ano As String
                Public Property AnoLectivo As Integer
            End Class

            Class Disciplina
                Public Property IdDisciplina As Integer
                Public Property NomeDisciplina As String
                Public Property IdGrupoOpcaoDisciplinar As Integer
                Public Property GrupoOpcaoDiscipinar As String
                Public Property IdTipoDisciplina As Integer
                Public Property TipoDisciplina As String
            End Class

            Class Sumario
                Inherits BaseDTO
                Public Property IdSumario As Integer
                Public Property NumeroTurno As Integer
                Public Property GrupoApoio As String
                Public Property IdActividadeNaoLectiva As Integer
            End Class

            Class Horario
                Public Property Dia As DateTime
                Public Property HoraInicio As String
                Public Property HoraTermo As String
                Public Property IdSala As Integer
            End Class
        End Class

        Public Class DTOLog
            Implements I

            Public Property CreatedBy As String Implements I.CreatedBy
            Public Property CreatedOn As DateTime Implements I.CreatedOn

            ''' <summary>
            ''' A new DTO is created with each DTOLog, so Data is never Nothing and GetLog can set
            ''' its properties directly.
            ''' </summary>
            Private _Data As New DTO

            Friend ReadOnly Property Data As DTO
                Get
                    Return _Data
                End Get
            End Property

            ''' <summary>
            ''' Builds a comma-separated line from the nested DTO. It reads OProfessor, ATurma,
            ''' ADisciplina and OHorario without null checks, so it relies on GetLog having set all
            ''' four.
            ''' </summary>
            Public Function FriendlyID() As String _
                Implements I.FriendlyID
                Return String.Join(", ", {"Professor: " & _Data.OProfessor.NomeProfessor,
                        "Ano-Turma: " & _Data.ATurma.Ano & " - " & _Data.ATurma.DesignacaoTurma,
                        "Disciplina: " & _Data.ADisciplina.NomeDisciplina,
                        "Dia: " & _Data.OHorario.Dia,
                        "Sala: " & _Data.OHorario.IdSala,
                        "Hora início: " & _Data.OHorario.HoraInicio,
                        "Hora termo: " & _Data.OHorario.HoraTermo})
            End Function

            Public Function PrettyPrint() As String _
                Implements I.PrettyPrint
                ' Returns a text dump of the whole nested DTO, including OSumario even though it
                ' is left unset.
                Return _Data.Dump
            End Function

            Public Property IP As String Implements I.IP
        End Class
    End Class
End Namespace
