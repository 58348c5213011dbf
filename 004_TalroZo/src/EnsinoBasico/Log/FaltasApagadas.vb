' Gathers log entries for student absences that were deleted and turns each one into a DTOLog that
' can be filtered and displayed. GetLog reads two sources. The first is the entries kept by
' LogService for each type name listed under Tipo.FaltaApagada, each enriched with lookups of
' enrolment, discipline, student identity, absence type and class. The second, used only when
' TemProfissional is set and both date bounds fall after 1900, is the ApagouFaltaAluno table, read
' by one raw SQL query. Both paths apply the same filters and append to one list, and the nested
' DTO classes carry the details shown by FriendlyID and PrettyPrint.
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.[Shared]
Imports BriteRix
Imports TalroZo.EnsinoBasico.Log.API

Namespace EnsinoBasico.Log
    ''' <summary>
    ''' Declares the kind of entry and the filter fields it supports; GetLog does the reading and
    ''' filtering.
    ''' </summary>
    Friend Class FaltasApagadas
        Implements ILogType
        ''' <summary>
        ''' Identifies these entries as deleted absences; GetLog also passes it to ListarTipos to
        ''' choose which stored log type names to read.
        ''' </summary>
        Public ReadOnly Property LogType As Tipo
            Get
                Return Tipo.FaltaApagada
            End Get
        End Property

        Public ReadOnly Property Filters As Filtro()
            Get
                ' Six filters are offered, matching the six checks f1, f2, f3, f5, f6 and f7 in
                ' GetLog; a filter added here needs a matching check in both loops of GetLog.
                Return {Filtro.NumeroProcesso, Filtro.NomeAluno, Filtro.Disciplina, Filtro.IntervaloDatas, Filtro.Turma, Filtro.AnoTurma}
            End Get
        End Property

        ''' <summary>
        ''' Builds the result in two passes. The first walks LogService entries and reads current
        ''' data for each one, so an entry whose enrolment line no longer resolves is dropped. The
        ''' second pass covers professional courses with a full date range and reads the
        ''' ApagouFaltaAluno table directly. An entry is kept only when every active filter passes.
        ''' An empty text filter, a zero process number or a date bound in or before 1900 switches
        ''' that filter off.
        ''' </summary>
        Public Function GetLog(query As Global.TalroZo.EnsinoBasico.Log.API.Data) As IEnumerable(Of I) Implements ILogType.GetLog
            Dim result As New List(Of I)
            Dim service = New LogService("", "")
            ' Each type name registered for this LogType is read in turn, so entries for all of
            ' them end up in one list.
            For Each nomeTipo In ListarTipos(LogType)
                For Each item In service.GetLogAsSubSonicWithDetails(Of InovarDal.DALENSINOBASICO.MatriculaFaltum)(nomeTipo)
                    ' Entries whose stored object is not a MatriculaFaltum are skipped instead of
                    ' failing the cast.
                    Dim item2 = TryCast(item.Obj, InovarDal.DALENSINOBASICO.MatriculaFaltum)
                    If item2 Is Nothing Then Continue For
                    ' Author, time and IP come from the log entry itself, not from the absence
                    ' record.
                    Dim dto As New DTOLog With {.CreatedBy = item.CreatedBy, .CreatedOn = item.CreatedOn, .IP = item.IP}

                    ' Follows the deleted absence's enrolment line through enrolment, shift offer,
                    ' curricular offer and curricular matrix to its discipline, returning student,
                    ' enrolment, class and discipline for that single line.
                    Dim dt = InovarDal.DALENSINOBASICO.DB.Select(InovarDal.DALENSINOBASICO.Matricula.Columns.Fk_Aluno, InovarDal.DALENSINOBASICO.Matricula.Columns.Pk_Matricula, InovarDal.DALENSINOBASICO.Matricula.Fk_TurmaColumn.QualifiedName, InovarDal.DALENSINOBASICO.Disciplina.Columns.NomeExtenso, InovarDal.DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina) _
                        .From(InovarDal.DALENSINOBASICO.LinhaMatricula.Schema) _
                        .InnerJoin(InovarDal.DALENSINOBASICO.Matricula.Pk_MatriculaColumn, InovarDal.DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn) _
                        .InnerJoin(InovarDal.DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, InovarDal.DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn) _
                        .InnerJoin(InovarDal.DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, InovarDal.DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn) _
                        .InnerJoin(InovarDal.DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, InovarDal.DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn) _
                        .InnerJoin(InovarDal.DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, InovarDal.DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn) _
                        .Where(InovarDal.DALENSINOBASICO.LinhaMatricula.Columns.Pk_LinhaMatricula).IsEqualTo(item2.Fk_LinhaMatricula).ExecuteDataSet.Tables(0)

                    ' When the line no longer exists or a join finds no match, the entry is
                    ' dropped before any filter runs.
                    If dt.Rows.Count = 0 Then Continue For

                    Dim row = dt.Rows(0)
                    ' Defaults used when the student is missing from the identity table; the entry
                    ' is kept, but an active name or process-number filter then rejects it.
                    Dim nomeAluno = ""
                    Dim nProcesso = 0

                    ' Numeric columns fall back to 0 when they cannot be read.
                    Dim idAluno = DataRows.Try(row, InovarDal.DALENSINOBASICO.Matricula.Columns.Fk_Aluno, 0)
                    Dim nomeDisciplina = DataRows.Try(row, InovarDal.DALENSINOBASICO.Disciplina.Columns.NomeExtenso)
                    Dim idDisciplina = DataRows.Try(row, InovarDal.DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina, 0)
                    Dim idMatricula = DataRows.Try(row, InovarDal.DALENSINOBASICO.Matricula.Columns.Pk_Matricula, 0)
                    Dim idTurma = DataRows.Try(row, InovarDal.DALENSINOBASICO.Matricula.Columns.Fk_Turma, 0)

                    ' Student name and process number live in the separate identity database, so a
                    ' second query keyed by the student id reads them.
                    Dim dt2 = InovarDal.DALIDENT.DB.Select(InovarDal.DALIDENT.IdentAluno.Columns.NumeroProcesso, InovarDal.DALIDENT.IdentAluno.Columns.Nome).From(InovarDal.DALIDENT.IdentAluno.Schema).Where(InovarDal.DALIDENT.IdentAluno.Columns.Pk_IdentAluno).IsEqualTo(idAluno).ExecuteDataSet.Tables(0)
                    If dt2.Rows.Count > 0 Then
                        nomeAluno = DataRows.Try(dt2.Rows(0), InovarDal.DALIDENT.IdentAluno.Columns.Nome)
                        ' CInt gives the integer that f1 compares with query.NumeroProcesso.
                        nProcesso = CInt(DataRows.Try(dt2.Rows(0), InovarDal.DALIDENT.IdentAluno.Columns.NumeroProcesso))
                    End If

                    dto.Data.OAluno = New DTO.Aluno With {.IdAluno = idAluno, .NomeAluno = nomeAluno, .NumeroProcesso = nProcesso, .IdMatricula = idMatricula}
                    ' The vocational module comes from the absence record; the professional pass
                    ' below always sets it to 0.
                    dto.Data.ADisciplina = New DTO.Disciplina With {.IdDIsciplina = idDisciplina, .NomeDisciplina = nomeDisciplina, .IdModuloVocacional = item2.Fk_MatrizModuloVocacional}
                    ' The absence type description is fetched by key; ExecuteScalar yields the
                    ' first column of the first row.
                    Dim tipoFalta = InovarDal.DALMISI.DB.Select(InovarDal.DALMISI.TipoFaltum.Columns.Descricao).From(InovarDal.DALMISI.TipoFaltum.Schema).Where(InovarDal.DALMISI.TipoFaltum.Columns.Pk_TipoFalta).IsEqualTo(item2.Fk_TipoFalta).ExecuteScalar(Of String)()
                    dto.Data.AFalta = New DTO.Falta With {.IdTipoFalta = item2.Fk_TipoFalta, .DataFalta = item2.DataFalta, .HoraInicio = item2.HoraInicio, .HoraTermo = item2.HoraTermo, .TipoFalta = tipoFalta}
                    ' Loading the class by id supplies its designation, year and school year; the
                    ' abbreviated year name is what f7 matches against.
                    Dim turma = New InovarDal.DALENSINOBASICO.Turma(idTurma)
                    Dim ano = NomeAnoEscolarService.GetNomeAnoAbreviadoTurma(turma.Fk_Ano)
                    dto.Data.ATurma = New DTO.Turma With {.IdTurma = idTurma, .DesignacaoTurma = turma.Designacao, .Ano = ano, .IdAno = turma.Fk_Ano, .AnoLectivo = turma.AnoLectivo}

                    ' Each flag is True when its filter is off or matches. Text filters compare
                    ' the NormComp2 forms of both strings by substring, so part of a name matches
                    ' the whole name; an empty record value fails an active filter.
                    Dim f1 = (query.NumeroProcesso > 0 AndAlso nProcesso = query.NumeroProcesso) OrElse query.NumeroProcesso = 0
                    Dim f2 = (Not query.NomeAluno.NullOrEmpty AndAlso Not nomeAluno.NullOrEmpty AndAlso nomeAluno.NormComp2.Contains(query.NomeAluno.NormComp2)) OrElse query.NomeAluno.NullOrEmpty
                    Dim f3 = (Not query.Disciplina.NullOrEmpty AndAlso Not nomeDisciplina.NullOrEmpty AndAlso nomeDisciplina.NormComp2.Contains(query.Disciplina.NormComp2)) OrElse query.Disciplina.NullOrEmpty
                    ' If either bound has a year of 1900 or earlier, the range counts as unset and
                    ' every absence date passes; otherwise the absence date must lie between the
                    ' two bounds, all compared without time.
                    Dim f5 = (query.DataDe.Year <= 1900 OrElse query.DataAte.Year <= 1900 OrElse item2.DataFalta.Date.IsBetween(query.DataDe.Date, query.DataAte.Date)) OrElse query.DataDe.Year <= 1900 OrElse query.DataAte.Year <= 1900
                    Dim f6 = (Not query.Turma.NullOrEmpty AndAlso Not turma.Designacao.NullOrEmpty AndAlso turma.Designacao.NormComp2.Contains(query.Turma.NormComp2)) OrElse query.Turma.NullOrEmpty
                    Dim f7 = (Not query.AnoTurma.NullOrEmpty AndAlso Not ano.NullOrEmpty AndAlso ano.NormComp2.Contains(query.AnoTurma.NormComp2)) OrElse query.AnoTurma.NullOrEmpty

                    ' The condition amounts to rejecting the entry unless all six flags are True.
                    If Not (f1 AndAlso f2 AndAlso f3 AndAlso f5 AndAlso f6) OrElse Not f7 Then Continue For
                    result.Add(dto)
                Next
            Next

            ' The second pass runs only for professional courses and only with both date bounds
            ' set, so without a range no table-based entries are added.
            If (query.TemProfissional AndAlso query.DataDe.Year > 1900 AndAlso query.DataAte.Year > 1900) Then
                Dim u1 = New GLOBAL_.UtilService
                ' The year is selected as Fk_Ano minus 4, and columns are aliased so the loop
                ' below can read them by name; aliases such as Data_Falta, Data_Apagou and
                ' Utilizador_Apagou must stay in step with the DataRows.Try calls.
                Dim query_ As String = "SELECT " & DAL.Turma.Fk_AnoColumn.QualifiedName & " - 4 AS Ano, " & DAL.Turma.DesignacaoColumn.QualifiedName & " AS Turma, I.NumeroProcesso AS Processo, I.NOME AS Aluno, I.PK_IdentAluno as FKAluno, M_Turma.PK_Turma, M_Turma.AnoLectivo, " & DAL.ApagouFaltaAluno.DataFaltaColumn.QualifiedName & " AS Data_Falta, M_LinhaMatricula.FK_Matricula, C_Disciplina.PK_Disciplina, D_TipoFalta.PK_TipoFalta, "
                query_ += DAL.ApagouFaltaAluno.TempoColumn.QualifiedName & ", " & DAL.ApagouFaltaAluno.CreatedOnColumn.QualifiedName & " AS Data_Apagou, " & DAL.ApagouFaltaAluno.CreatedByColumn.QualifiedName & " AS Utilizador_Apagou, "
                query_ += DAL.ApagouFaltaAluno.Fk_LinhaMatriculaColumn.QualifiedName & ", " & DAL.ApagouFaltaAluno.Fk_MotivoJustificacaoFaltaColumn.QualifiedName & " AS Fk_MotivoJustificacaoFalta, " & DAL.TipoFaltum.LetraColumn.QualifiedName & " AS Falta, " & DAL.Disciplina.NomeExtensoColumn.QualifiedName & " AS Disciplina, " & DAL.ApagouFaltaAluno.HoraInicioColumn.QualifiedName & " AS HoraInicio, " & DAL.ApagouFaltaAluno.HoraTermoColumn.QualifiedName & " AS HoraTermo, " & DAL.ApagouFaltaAluno.Fk_ProfessorSumarioColumn.QualifiedName & " "
                query_ += "FROM " & DAL.Tables.Matricula & " INNER JOIN "
                query_ += DAL.Tables.LinhaMatricula & " ON " & DAL.Matricula.Pk_MatriculaColumn.QualifiedName & " = " & DAL.LinhaMatricula.Fk_MatriculaColumn.QualifiedName & " INNER JOIN "
                query_ += DAL.Tables.OfertaTurno & " ON " & DAL.LinhaMatricula.Fk_OfertaTurnoColumn.QualifiedName & " = " & DAL.OfertaTurno.Pk_OfertaTurnoColumn.QualifiedName & " INNER JOIN "
                query_ += DAL.Tables.OfertaCurricular & " ON " & DAL.OfertaTurno.Fk_OfertaCurricularColumn.QualifiedName & " = " & DAL.OfertaCurricular.Pk_OfertaCurricularColumn.QualifiedName & " INNER JOIN "
                query_ += DAL.Tables.Turma & " ON " & DAL.OfertaCurricular.Fk_TurmaColumn.QualifiedName & " = " & DAL.Turma.Pk_TurmaColumn.QualifiedName & " INNER JOIN "
                ' ApagouFaltaAluno joins TipoFaltum in a nested join whose outer ON clause,
                ' completed on the next line, links it to the enrolment line.
                query_ += DAL.Tables.ApagouFaltaAluno & " INNER JOIN "
                query_ += DAL.Tables.TipoFaltum & " ON " & DAL.ApagouFaltaAluno.Fk_TipoFaltaColumn.QualifiedName & " = " & DAL.TipoFaltum.Pk_TipoFaltaColumn.QualifiedName & " ON "
                query_ += DAL.LinhaMatricula.Pk_LinhaMatriculaColumn.QualifiedName & " = " & DAL.ApagouFaltaAluno.Fk_LinhaMatriculaColumn.QualifiedName & " INNER JOIN "
                ' Student identity is read across databases under a fixed database name, which the
                ' lines below rewrite when the configured identity database differs.
                query_ += "MiretecIdent.dbo.I_IdentAluno AS I ON I.PK_IdentAluno = " & DAL.Matricula.Fk_AlunoColumn.QualifiedName & " INNER JOIN "
                ' The discipline is reached here through the curricular distribution, unlike the
                ' first pass, which goes through the curricular offer's matrix.
                query_ += DAL.Tables.DistribuicaoCurricular & " ON " & DAL.OfertaCurricular.Fk_DistribuicaoCurricularColumn.QualifiedName & " = " & InovarDal.DALENSINOBASICO.DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn.QualifiedName & " INNER JOIN "
                query_ += DAL.Tables.MatrizCurricular & " ON " & DAL.DistribuicaoCurricular.Fk_MatrizCurricularColumn.QualifiedName & " = " & InovarDal.DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn.QualifiedName & " INNER JOIN "
                query_ += DAL.Tables.Disciplina & " ON " & DAL.MatrizCurricular.Fk_DisciplinaColumn.QualifiedName & " = " & DAL.Disciplina.Pk_DisciplinaColumn.QualifiedName & " "
                ' The date bounds go in as the named parameters DataDe and DataAte, not as literal
                ' text.
                If (query.DataDe.Year > 1900 AndAlso query.DataAte.Year > 1900) Then query_ += "WHERE " & u1.SQLIsBetweenParam(DAL.ApagouFaltaAluno.DataFaltaColumn.QualifiedName, "DataDe", "DataAte") & " "
                ' The newest absence dates come first.
                query_ += "ORDER BY " & DAL.ApagouFaltaAluno.DataFaltaColumn.QualifiedName & " DESC "
                Dim tbName As String = InovarDal.SubSonicHelper.DataBaseName.SubsonicProviderHelpers.Ident
                ' UCase makes the name check case-insensitive; Replace then swaps every occurrence
                ' of the fixed name in the text for the configured one.
                If UCase(tbName) <> "MIRETECIDENT" Then query_ = Replace(query_, "MiretecIdent", tbName)

                ' Both date parameters carry the date part only.
                Dim dt1 = SQL.Q(CType(1, BdItem), query_, SQL.Parameter("DataDe", query.DataDe.Date), SQL.Parameter("DataAte", query.DataAte.Date))
                Dim idLinhas = dt1.Distinct("Fk_LinhaMatricula").ToList()
                If idLinhas.Count = 0 Then idLinhas.Add(0)
                For Each row As DataRow In dt1.Rows
                    ' Every column is read with a default, so a null or missing value yields a
                    ' fixed 1900 date, 0, "0" or an empty string instead of an error.
                    Dim dataFalta = DataRows.Try(Of Date)(row, "Data_Falta", New Date(1900, 1, 1)).Date
                    Dim fk_LinhaMatricula As Integer = DataRows.Try(row, "FK_LinhaMatricula", 0)
                    Dim tempo As Integer = DataRows.Try(row, "Tempo", 0)
                    Dim idAluno = DataRows.Try(row, "FKAluno", 0)
                    Dim idMatricula = DataRows.Try(row, "FK_Matricula", 0)
                    Dim idDisciplina = DataRows.Try(row, "PK_Disciplina", 0)
                    Dim fk_TipoFalta As Integer = DataRows.Try(row, "PK_TipoFalta", 0)
                    ' Year and process number are read as text with a "0" default because they are
                    ' later converted with CInt.
                    Dim ano As String = DataRows.Try(Of String)(row, "Ano", "0")
                    Dim turma As String = DataRows.Try(Of String)(row, "Turma", "")
                    Dim disciplina As String = DataRows.Try(Of String)(row, "Disciplina", "")
                    Dim processo As String = DataRows.Try(Of String)(row, "Processo", "0")
                    Dim Aluno As String = DataRows.Try(Of String)(row, "Aluno", "")
                    Dim data_Apagou = DataRows.Try(Of Date)(row, "Data_Apagou", New Date(1900, 1, 1))
                    Dim util_Apagou = DataRows.Try(Of String)(row, "Utilizador_Apagou", "")
                    Dim ip = ""
                    Dim createdby = util_Apagou
                    ' The deleting-user column may hold user and IP joined by '#': a value
                    ' "user#ip" becomes CreatedBy "user" and IP "ip". Without '#', the whole text
                    ' is the user and IP stays empty; parts after a second '#' are ignored.
                    If util_Apagou.Contains("#") Then
                        Dim pps = Split(util_Apagou, "#")
                        createdby = pps(0)
                        If pps.Length > 1 Then
                            ip = pps(1)
                        End If
                    End If
                    Dim falta = DataRows.Try(Of String)(row, "Falta", "")
                    Dim cacheKey = ano & "##" & turma & "##" & disciplina & "##" & Aluno
                    Dim fkMotivoJustifiacao As Integer? = DataRows.Try(Of Integer?)(row, "Fk_MotivoJustificacaoFalta", Nothing)
                    Dim horaInicio As String = DataRows.Try(Of String)(row, "HoraInicio", "00:00")
                    Dim horaTermo As String = DataRows.Try(Of String)(row, "HoraTermo", "00:00")

                    ' Same filters as the first pass; processo is text here, so comparing it with
                    ' the numeric query.NumeroProcesso relies on Visual Basic's implicit
                    ' conversion.
                    Dim f1 = (query.NumeroProcesso > 0 AndAlso processo = query.NumeroProcesso) OrElse query.NumeroProcesso = 0
                    Dim f2 = (Not query.NomeAluno.NullOrEmpty AndAlso Not Aluno.NullOrEmpty AndAlso Aluno.NormComp2.Contains(query.NomeAluno.NormComp2)) OrElse query.NomeAluno.NullOrEmpty
                    Dim f3 = (Not query.Disciplina.NullOrEmpty AndAlso Not disciplina.NullOrEmpty AndAlso disciplina.NormComp2.Contains(query.Disciplina.NormComp2)) OrElse query.Disciplina.NullOrEmpty
                    Dim f5 = (query.DataDe.Year <= 1900 OrElse query.DataAte.Year <= 1900 OrElse dataFalta.Date.IsBetween(query.DataDe.Date, query.DataAte.Date)) OrElse query.DataDe.Year <= 1900 OrElse query.DataAte.Year <= 1900
                    Dim f6 = (Not query.Turma.NullOrEmpty AndAlso Not turma.NullOrEmpty AndAlso turma.NormComp2.Contains(query.Turma.NormComp2)) OrElse query.Turma.NullOrEmpty
                    Dim f7 = (Not query.AnoTurma.NullOrEmpty AndAlso Not ano.NullOrEmpty AndAlso ano.NormComp2.Contains(query.AnoTurma.NormComp2)) OrElse query.AnoTurma.NullOrEmpty

                    ' All six flags must hold for the row to be kept.
                    If Not (f1 AndAlso f2 AndAlso f3 AndAlso f5 AndAlso f6) OrElse Not f7 Then Continue For

                    ' The deletion time is formatted as day-month-year text with hours, minutes
                    ' and seconds, then parsed back by CDate.
                    Dim dto As New DTOLog With {.CreatedBy = createdby, .CreatedOn = CDate(Dates.To_ddmmyyyyhhmmss(data_Apagou)), .IP = ip}
                    dto.Data.OAluno = New DTO.Aluno With {.IdAluno = idAluno, .NomeAluno = Aluno, .NumeroProcesso = CInt(processo), .IdMatricula = idMatricula}
                    ' The year arrives as Fk_Ano minus 4, so adding 4 restores the stored year id
                    ' while the display name gets a "(Prof) " prefix; a stored year of 14 shows as
                    ' "(Prof) 10" with IdAno 14.
                    dto.Data.ATurma = New DTO.Turma With {.IdTurma = DataRows.Try(row, "PK_Turma", 0), .DesignacaoTurma = turma, .Ano = "(Prof) " & ano, .IdAno = CInt(ano) + 4, .AnoLectivo = DataRows.Try(row, "AnoLectivo", 0)}
                    ' Table-based entries carry no vocational module, so it is fixed at 0.
                    dto.Data.ADisciplina = New DTO.Disciplina With {.IdDIsciplina = idDisciplina, .NomeDisciplina = disciplina, .IdModuloVocacional = 0}
                    dto.Data.AFalta = New DTO.Falta With {.IdTipoFalta = fk_TipoFalta, .DataFalta = dataFalta, .HoraInicio = horaInicio, .HoraTermo = horaTermo, .TipoFalta = falta}
                    result.Add(dto)
                Next
            End If

            ' First-pass entries come before second-pass ones, and second-pass rows keep the
            ' query's descending date order.
            Return result

        End Function

        ''' <summary>
        ''' Details of one deleted absence, grouped by student, discipline, absence and class; each
        ''' group starts as a new instance, so FriendlyID can read it even when GetLog never
        ''' assigned it.
        ''' </summary>
        Friend Class DTO
            Public Property OAluno As New Aluno
            Public Property ADisciplina As New Disciplina
            Public Property AFalta As New Falta
            Public Property ATurma As New Turma

            ''' <summary>
            ''' Holds the enrolment the absence belonged to, alongside the student's own id and
            ''' process number.
            ''' </summary>
            Public Class Aluno
                Public Property IdAluno As Integer
                Public Property NomeAluno As String
                Public Property NumeroProcesso As Integer
                Public Property IdMatricula As Integer
            End Class

            Public Class Disciplina
                Public Property IdDIsciplina As Integer
                Public Property NomeDisciplina As String
                Public Property IdModuloVocacional As Integer
            End Class

            ''' <summary>
            ''' HoraInicio and HoraTermo are text; the professional pass defaults both to "00:00"
            ''' when missing.
            ''' </summary>
            Public Class Falta
                Public Property IdTipoFalta As Integer
                Public Property TipoFalta As String
                Public Property DataFalta As Date
                Public Property HoraInicio As String
                Public Property HoraTermo As String
            End Class

            ''' <summary>
            ''' Ano is the display name, and IdAno is the stored year id it was derived from.
            ''' </summary>
            Public Class Turma
                Public Property IdTurma As Integer
                Public Property IdAno As Integer
                Public Property DesignacaoTurma As String
                Public Property Ano As String 'nome
                Public Property AnoLectivo As Integer
            End Class
        End Class


        ''' <summary>
        ''' Log entry returned by GetLog: author, time and IP from the source, plus the DTO details
        ''' used by FriendlyID and PrettyPrint.
        ''' </summary>
        Public Class DTOLog
            Implements I

            Private _CreatedBy As String
            Private _CreatedOn As Date
            Private _IP As String
            ''' <summary>
            ''' Created with the entry and never replaced, since Data has no setter; GetLog fills
            ''' its groups in place.
            ''' </summary>
            Private _Data As New DTO
            Friend ReadOnly Property Data As DTO
                Get
                    Return _Data
                End Get
            End Property

            Public Property CreatedBy As String Implements I.CreatedBy
                Get
                    Return _CreatedBy
                End Get
                Set(value As String)
                    _CreatedBy = value
                End Set
            End Property

            Public Property CreatedOn As Date Implements I.CreatedOn
                Get
                    Return _CreatedOn
                End Get
                Set(value As Date)
                    _CreatedOn = value
                End Set
            End Property

            ''' <summary>
            ''' Joins six labelled parts with ", ": for process 123 the text starts "Processo: 123,
            ''' Aluno ", followed by the name, the class year and designation, discipline, absence
            ''' type and the absence date in its default string form.
            ''' </summary>
            Public Function FriendlyID() As String Implements I.FriendlyID
                Return String.Join(", ",
                                   "Processo: " & _Data.OAluno.NumeroProcesso,
                                   "Aluno " & _Data.OAluno.NomeAluno,
                                   _Data.ATurma.Ano & " " & _Data.ATurma.DesignacaoTurma,
                                   _Data.ADisciplina.NomeDisciplina,
                                   "Tipo falta: " & _Data.AFalta.TipoFalta,
                                   "Data falta: " & _Data.AFalta.DataFalta)
            End Function

            ''' <summary>
            ''' Dumps the whole DTO, with all four groups, as text through ServiceStack's
            ''' TypeSerializer.
            ''' </summary>
            Public Function PrettyPrint() As String Implements I.PrettyPrint
                Return ServiceStack.Text.TypeSerializer.Dump(_Data)
            End Function

            ''' <summary>
            ''' Holds the IP from the log entry, or the part after '#' in the deleting-user column;
            ''' it may be empty.
            ''' </summary>
            Public Property IP As String Implements I.IP
                Get
                    Return _IP
                End Get
                Set(value As String)
                    _IP = value
                End Set
            End Property
        End Class
    End Class
End Namespace
