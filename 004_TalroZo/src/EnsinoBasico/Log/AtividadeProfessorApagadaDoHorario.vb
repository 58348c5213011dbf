' Turns stored log entries about a teacher's activity being deleted from the timetable into
' filterable, readable records. GetLog asks API.ListarTipos for the log types behind LogType and
' pulls each type's entries with their detail tables from LogService. For each entry it reads the
' first detail row and loads the teacher, class, school year and subject by the ids in that row.
' It fills a DTOLog and keeps it only if it passes every filter in the query. DTOLog then gives a
' one-line summary through FriendlyID and a full dump of its Data through PrettyPrint.
Imports InovarDal
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports ServiceStack.Text

Namespace EnsinoBasico.Log
''' <summary>
''' Audit fields shared by the DTOs; Atividade inherits them to carry the creator and last editor of
''' the deleted timetable row.
''' </summary>
Friend Class BaseDTO
    Property CreatedOn As Date
    Property CreatedBy As String
    Property ModifiedOn As Date
    Property ModifiedBy As String
End Class
Friend Class AtividadeProfessorApagadaDoHorario
    Implements ILogType

    ''' <summary>
    ''' GetLog passes this value to API.ListarTipos to choose which stored log types it reads.
    ''' </summary>
    Public ReadOnly Property LogType As API.Tipo
        Get
            Return API.Tipo.ApagaAtividadeProfessorDoHorario
        End Get
    End Property

    ''' <summary>
    ''' GetLog applies these five filters: teacher name, subject, date range, class and class year.
    ''' </summary>
    Public ReadOnly Property Filters As API.Filtro()
        Get
            Return New API.Filtro() {API.Filtro.NomeProfessor, API.Filtro.Disciplina, API.Filtro.IntervaloDatas, API.Filtro.Turma, API.Filtro.AnoTurma}
        End Get
    End Property

    Public Function GetLog(query As API.Data) As IEnumerable(Of I) Implements ILogType.GetLog
        Dim resultado As New List(Of I)

        Dim service As New LogService("", "")

        For Each tipo In API.ListarTipos(LogType)
            For Each item In service.GetLogsAsDataTableWithDetails(tipo)
                Dim _Data As DataTable = item.Obj
                ' Entries without detail rows are skipped, because only row 0 is read below.
                If _Data.Rows.Count = 0 Then
                    Continue For
                End If
                Dim _Item = New AtividadeProfessorApagadaDoHorario.DTOLog With {
                    .CreatedBy = item.CreatedBy,
                    .CreatedOn = item.CreatedOn,
                    .IP = item.IP
                }
                Dim row = _Data.Rows(0)

                ' Each id falls back to 0 when Try cannot supply the column, and the entity is
                ' still constructed with that id.
                Dim idProfessor As Integer = row.Try(DALIDENT.Horario.Columns.Fk_Professor, 0)
                Dim oProfessor As New DALIDENT.Professor(idProfessor)

                Dim idTurma As Integer = row.Try(DALIDENT.Horario.Columns.Fk_Turma, 0)
                Dim oTurma As New DALENSINOBASICO.Turma(idTurma)
                ' The year comes from the loaded class's Fk_Ano, not from the log row, so it
                ' reflects the class as it is now.
                Dim oAno As New DALIDENT.NomeAnoEscolar(oTurma.Fk_Ano)


                Dim idDisciplina As Integer = row.Try(DALIDENT.Horario.Columns.Fk_Disciplina, 0)
                Dim oDisciplina As New DALENSINOBASICO.Disciplina(idDisciplina)


                _Item.Data.OProfessor = New DTO.Professor With {
                    .IdProfessor = idProfessor,
                    .NomeProfessor = oProfessor.Nome
                }

                _Item.Data.AAtividade = New DTO.Atividade With {
                    .Dia = row.Try(Of DateTime)(DALIDENT.Horario.Columns.Dia, #01/01/1900#),
                    .HoraInicio = row.Try(Of String)(DALIDENT.Horario.Columns.HoraInicio, "00:00"),
                    .HoraTermo = row.Try(Of String)(DALIDENT.Horario.Columns.HoraTermo, "00:00"),
                    .IdSala = row.Try(DALIDENT.Horario.Columns.Fk_Sala, 0),
                    .CreatedBy = row.Try(Of String)(DALIDENT.Horario.Columns.CreatedBy, ""),
                    .CreatedOn = row.Try(Of DateTime)(DALIDENT.Horario.Columns.CreatedOn, #01/01/1900#),
                    .ModifiedBy = row.Try(Of String)(DALIDENT.Horario.Columns.ModifiedBy, ""),
                    .ModifiedOn = row.Try(Of DateTime)(DALIDENT.Horario.Columns.ModifiedOn, #01/01/1900#)
                }

                _Item.Data.ATurma = New DTO.Turma With {
                    .IdTurma = idTurma,
                    .DesignacaoTurma = oTurma.Designacao,
                    .AnoLectivo = oTurma.AnoLectivo,
                    .Ano = oAno.NomeAbreviadoParaTurma,
                    .IdAno = oTurma.Fk_Ano
                }

                _Item.Data.ADisciplina = New DTO.Disciplina With {
                    .IdDisciplina = idDisciplina,
                    .NomeDisciplina = oDisciplina.NomeExtenso,
                    .IdTipoDisciplina = row.Try(DALIDENT.Horario.Columns.Fk_TipoDisciplina, 0),
                    .IdGrupoOpcaoDisciplinar = row.Try(DALIDENT.Horario.Columns.Fk_GrupoOpcaoDisciplinar, 0),
                    .IdActividadeNaoLectiva = row.Try(DALIDENT.Horario.Columns.Fk_ActividadeNaoLectiva, 0),
                    .GrupoApoio = row.Try(Of String)(DALIDENT.Horario.Columns.GrupoApoio, ""),
                    .NumeroTurno = row.Try(DALIDENT.Horario.Columns.NumeroTurno, 0)
                }

                ' Each text filter passes when its query field is empty. Otherwise the entity's
                ' name must be non-empty and its NormComp2 form must contain the query's NormComp2
                ' form. Example: an empty query.Turma sets fTurma True whatever the class
                ' designation is.
                Dim fNomeProfessor As Boolean = ((Not query.NomeProfessor.NullOrEmpty AndAlso Not oProfessor.Nome.NullOrEmpty() AndAlso oProfessor.Nome.NormComp2().Contains(query.NomeProfessor.NormComp2)) OrElse query.NomeProfessor.NullOrEmpty)
                Dim fDisciplina As Boolean = ((Not query.Disciplina.NullOrEmpty AndAlso Not oDisciplina.NomeExtenso.NullOrEmpty() AndAlso oDisciplina.NomeExtenso.NormComp2().Contains(query.Disciplina.NormComp2)) OrElse query.Disciplina.NullOrEmpty)
                Dim fTurma As Boolean = ((Not query.Turma.NullOrEmpty AndAlso Not oTurma.Designacao.NullOrEmpty() AndAlso oTurma.Designacao.NormComp2().Contains(query.Turma.NormComp2)) OrElse query.Turma.NullOrEmpty)
                Dim fAno As Boolean = ((Not query.AnoTurma.NullOrEmpty AndAlso Not oAno.NomeAbreviadoParaTurma.NullOrEmpty() AndAlso oAno.NomeAbreviadoParaTurma.NormComp2().Contains(query.AnoTurma.NormComp2)) OrElse query.AnoTurma.NullOrEmpty)
                ' The date range applies only when both DataDe and DataAte have a year after 1900.
                ' If either bound is 1900 or earlier, the filter passes for every row. A missing
                ' Dia falls back to 01/01/1900, which then fails any real range.
                Dim fData As Boolean = ((query.DataDe.Year > 1900 AndAlso query.DataAte.Year > 1900 AndAlso Dates.IsBetween(row.Try(Of DateTime)(DALIDENT.Horario.Columns.Dia, #01/01/1900#).Date, query.DataDe.Date, query.DataAte.Date)) OrElse query.DataDe.Year <= 1900 OrElse query.DataAte.Year <= 1900)

                ' An entry is kept only when all five filters hold.
                If Not fNomeProfessor OrElse fDisciplina = False OrElse fTurma = False OrElse fAno = False OrElse Not fData Then
                    Continue For
                End If

                resultado.Add(_Item)
            Next
        Next

        Return resultado
    End Function

    Friend Class DTO
        ''' <summary>
        ''' Each part starts as a new instance, but GetLog replaces all four with fully built
        ''' objects.
        ''' </summary>
        Property OProfessor As New DTO.Professor
        Property AAtividade As New DTO.Atividade
        Property ATurma As New DTO.Turma
        Property ADisciplina As New DTO.Disciplina

        Public Class Professor
            Property IdProfessor As Integer
            Property NomeProfessor As String
        End Class
        Public Class Atividade
            Inherits BaseDTO
            Property Dia As Date
            Property HoraInicio As String
            Property HoraTermo As String
            Property IdSala As Integer
        End Class
        Public Class Turma
            Property IdTurma As Integer
            Property IdAno As Integer
            Property DesignacaoTurma As String
            Property Ano As String
            Property AnoLectivo As Integer
        End Class
        Public Class Disciplina
            Property IdDisciplina As Integer
            Property NomeDisciplina As String
            Property IdTipoDisciplina As Integer
            Property IdGrupoOpcaoDisciplinar As Integer
            Property IdActividadeNaoLectiva As Integer
            Property GrupoApoio As String
            Property NumeroTurno As Integer
        End Class
    End Class
    Public Class DTOLog
        Implements I

        Sub New()

        End Sub
        ''' <summary>
        ''' Data is read-only and created with the object, so GetLog can set its parts straight
        ''' after the With block.
        ''' </summary>
        Friend ReadOnly Property Data As New DTO

        Public Property CreatedBy As String Implements I.CreatedBy
        Public Property CreatedOn As Date Implements I.CreatedOn
        ''' <summary>
        ''' Output has the form "Professor: name, Ano - Designacao, subject name, day". The Date is
        ''' turned into text by String.Join, using the current culture.
        ''' </summary>
        Public Function FriendlyID() As String Implements I.FriendlyID
            Return String.Join(", ",
                    New Object() {
                        "Professor: " & _Data.OProfessor.NomeProfessor,
                        _Data.ATurma.Ano & " - " & _Data.ATurma.DesignacaoTurma,
                        _Data.ADisciplina.NomeDisciplina,
                        _Data.AAtividade.Dia
                    })
        End Function

        Public Function PrettyPrint() As String Implements I.PrettyPrint
            ' ServiceStack's TypeSerializer.Dump writes the whole Data graph (teacher, activity,
            ' class, subject) as readable text.
            Return TypeSerializer.Dump(_Data)
        End Function
        ''' <summary>
        ''' Copied from the log entry in GetLog, not from the detail row.
        ''' </summary>
        Public Property IP As String Implements I.IP
    End Class
End Class
End Namespace
