Imports System.ComponentModel.DataAnnotations
Imports InovarDal
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Shared
Imports ServiceStack.Text

Namespace EnsinoBasico.Log

    ''' <summary>
    ''' Lists logged imports of proposals for a class and discipline, filtering by the text written
    ''' in each entry's description.
    ''' </summary>
    Friend Class PropostasImportadasDaDisciplinaDaTurma
        Implements ILogType


        ''' <summary>
        ''' Wraps one log entry whose only payload is the description text; FriendlyID and
        ''' PrettyPrint both return that same text unchanged.
        ''' </summary>
        Public Class DTOLog
            Implements I

#Region " I "

            ''' <summary>
            ''' LOG
            ''' </summary>
            ''' <remarks></remarks>
            Friend Property Data As String


            Public Property CreatedBy As String Implements I.CreatedBy
            Public Property CreatedOn As Date Implements I.CreatedOn

            Public Function FriendlyID() As String Implements I.FriendlyID
                Return _Data
            End Function

            Public Function PrettyPrint() As String Implements I.PrettyPrint
                Return _Data
            End Function

            Public Property IP As String Implements I.IP

#End Region 'I

        End Class

        ''' <summary>
        ''' Passed to API.ListarTipos in GetLog, which yields the stored log types whose entries are
        ''' read.
        ''' </summary>
        Public ReadOnly Property LogType As API.Tipo
            Get
                Return API.Tipo.ImportacaoPropostasDaDisciplinaDaTurma
            End Get
        End Property


        ''' <summary>
        ''' Declares the query fields GetLog checks: Turma and Disciplina.
        ''' </summary>
        Public ReadOnly Property Filters As API.Filtro()
            Get
                Return New API.Filtro() {API.Filtro.Turma, API.Filtro.Disciplina}
            End Get
        End Property


        ''' <summary>
        ''' Builds one DTOLog per stored entry of each type listed for LogType and keeps it when
        ''' both the class and discipline filters pass. Results follow the order of the types, then
        ''' the service's order of entries.
        ''' </summary>
        Public Function GetLog(query As API.Data) As System.Collections.Generic.IEnumerable(Of I) Implements ILogType.GetLog
            Dim resultado As New List(Of I)
            Dim servicoLog As New LogService("", "")

            For Each tipo In API.ListarTipos(LogType)
                For Each item In servicoLog.GetLogWithDetails(tipo)
                    ' The description text is both the DTO payload and the text the filters
                    ' search.
                    Dim strDescricao As String = item.Obj.ToString
                    Dim A As New DTOLog
                    A.CreatedBy = item.CreatedBy
                    A.CreatedOn = item.CreatedOn
                    A.IP = item.IP
                    A.Data = strDescricao
                    ' An empty Turma disables this filter. Otherwise the normalized description
                    ' must contain "Nome: '" followed by the query, so the query matches the start
                    ' of the quoted class name: 5A matches Nome: '5A' and Nome: '5AB'. An empty
                    ' description then fails.
                    Dim flagBusca As Boolean = (Not (query.Turma.NullOrEmpty OrElse strDescricao.NullOrEmpty) AndAlso strDescricao.NormComp2.Contains(("Nome: '" + query.Turma).NormComp2)) OrElse query.Turma.NullOrEmpty
                    ' Same rule for the discipline, matched after "NomeDisciplina: '"; both flags
                    ' must hold for the entry to be kept.
                    Dim flagBusca2 As Boolean = (Not (query.Disciplina.NullOrEmpty OrElse strDescricao.NullOrEmpty) AndAlso strDescricao.NormComp2.Contains(("NomeDisciplina: '" + query.Disciplina).NormComp2)) OrElse query.Disciplina.NullOrEmpty
                    If Not flagBusca OrElse Not flagBusca2 Then
                        Continue For
                    Else
                        resultado.Add(A)
                    End If
                Next
            Next


            Return resultado
        End Function


    End Class

    ''' <summary>
    ''' Lists logged imports of proposals for a student, filtered by student name and process number
    ''' found in the description.
    ''' </summary>
    Friend Class PropostasImportadasDoAluno
        Implements ILogType


        ''' <summary>
        ''' Same text-only wrapper as in the class/discipline view.
        ''' </summary>
        Public Class DTOLog
            Implements I

#Region " I "

            ''' <summary>
            ''' LOG
            ''' </summary>
            ''' <remarks></remarks>
            Friend Property Data As String


            Public Property CreatedBy As String Implements I.CreatedBy
            Public Property CreatedOn As Date Implements I.CreatedOn

            Public Function FriendlyID() As String Implements I.FriendlyID
                Return _Data
            End Function

            Public Function PrettyPrint() As String Implements I.PrettyPrint
                Return _Data
            End Function

            Public Property IP As String Implements I.IP

#End Region 'I

        End Class

        Public ReadOnly Property LogType As API.Tipo
            Get
                Return API.Tipo.ImportacaoPropostasDoAluno
            End Get
        End Property


        ''' <summary>
        ''' Declares NomeAluno and NumeroProcesso as the query fields GetLog checks.
        ''' </summary>
        Public ReadOnly Property Filters As API.Filtro()
            Get
                Return New API.Filtro() {API.Filtro.NomeAluno, API.Filtro.NumeroProcesso}
            End Get
        End Property


        ''' <summary>
        ''' Same loop as the class/discipline view, with the student name and process number as the
        ''' two filters.
        ''' </summary>
        Public Function GetLog(query As API.Data) As System.Collections.Generic.IEnumerable(Of I) Implements ILogType.GetLog
            Dim resultado As New List(Of I)
            Dim servicoLog As New LogService("", "")

            For Each tipo In API.ListarTipos(LogType)
                For Each item In servicoLog.GetLogWithDetails(tipo)
                    Dim strDescricao As String = item.Obj.ToString
                    Dim A As New DTOLog
                    A.CreatedBy = item.CreatedBy
                    A.CreatedOn = item.CreatedOn
                    A.IP = item.IP
                    A.Data = strDescricao

                    ' An empty name disables this filter; otherwise the name is matched as a
                    ' prefix of the quoted value after "Nome: '", so ABC matches Nome: 'ABCD'.
                    Dim flagBusca As Boolean = (Not (query.NomeAluno.NullOrEmpty OrElse strDescricao.NullOrEmpty) AndAlso strDescricao.NormComp2.Contains(("Nome: '" + query.NomeAluno).NormComp2)) OrElse query.NomeAluno.NullOrEmpty
                    ' Zero means no process-number filter. The number is matched as the whole
                    ' quoted value, so 12 does not match an entry whose process is 123.
                    Dim flagBusca2 As Boolean = (Not (query.NumeroProcesso = 0 OrElse strDescricao.NullOrEmpty) AndAlso strDescricao.NormComp2.Contains(("Processo: '" + CStr(query.NumeroProcesso) + "'").NormComp2)) OrElse query.NumeroProcesso = 0
                    If Not flagBusca OrElse Not flagBusca2 Then
                        Continue For
                    Else
                        resultado.Add(A)
                    End If
                Next
            Next


            Return resultado
        End Function


    End Class


    ''' <summary>
    ''' Lists saved enrollment situations and levels, built from Matricula records in the log plus,
    ''' on request, situation changes read from the Profissional database.
    ''' </summary>
    Friend Class SituacaoENivelDaMatriculaGravados
        Implements ILogType


        ''' <summary>
        ''' Payload shown for each entry: the student and the enrollment's situation, level and
        ''' dates. Both parts are created with the DTO, so GetLog fills them in place without
        ''' creating them.
        ''' </summary>
        Friend Class DTO
            ''' <summary>
            ''' Aluno associado
            ''' </summary>
            Public Property OAluno As DTO.Aluno = New DTO.Aluno

            ''' <summary>
            ''' Situação da matrícula e Nível associado
            ''' </summary>
            Public Property ASituacaoENivel As DTO.SituacaoENivel = New DTO.SituacaoENivel

            Public Class Aluno
                Public Property IdAluno As Int32
                Public Property Nome As String
                Public Property NumeroProcesso As Int32
            End Class

            ''' <summary>
            ''' Audit fields come from BaseDTO; GetLog fills them from the enrollment or enrollment
            ''' line, not from the log entry.
            ''' </summary>
            Public Class SituacaoENivel
                Inherits BaseDTO

                Public Property IdSituacaoDaMatricula As Int32
                Public Property AbreviaturaSituacao As String
                Public Property SituacaoDaMatricula As String
                Public Property DataSituacaoDaMatricula As Date
                Public Property DataMatricula As Date
                Public Property DataInicioContrato As Date
                Public Property DataConclusaoPIEF As Date
                Public Property IdAnoNaTurma As Int32
                Public Property IdNivel As Int32

            End Class

        End Class

        ''' <summary>
        ''' Wraps a DTO payload; Data is read-only but its nested objects are filled in place by
        ''' GetLog.
        ''' </summary>
        Public Class DTOLog
            Implements I

#Region " I "

            ''' <summary>
            ''' LOG
            ''' </summary>
            ''' <remarks></remarks>
            Friend ReadOnly Property Data As DTO = New DTO

            Public Property CreatedBy As String Implements I.CreatedBy
            Public Property CreatedOn As Date Implements I.CreatedOn

            ''' <summary>
            ''' Joins process number, name, enrollment date and situation date into one line
            ''' separated by commas.
            ''' </summary>
            Public Function FriendlyID() As String Implements I.FriendlyID
                Return String.Join(", ",
                                   "Nº processo: " & _Data.OAluno.NumeroProcesso,
                                   "Aluno: " & _Data.OAluno.Nome,
                                   "Data matrícula: " & _Data.ASituacaoENivel.DataMatricula,
                                   "Data situação da matrícula: " & _Data.ASituacaoENivel.DataSituacaoDaMatricula
                )
            End Function

            ''' <summary>
            ''' Serializes the whole DTO with ServiceStack's TypeSerializer.Dump for a detailed
            ''' view.
            ''' </summary>
            Public Function PrettyPrint() As String Implements I.PrettyPrint
                Return TypeSerializer.Dump(Of DTO)(_Data)
            End Function

            Public Property IP As String Implements I.IP

#End Region 'I

        End Class

        Public ReadOnly Property LogType As API.Tipo
            Get
                Return API.Tipo.GravaSituacaoEniveisDaMatricula
            End Get
        End Property


        Public ReadOnly Property Filters As API.Filtro()
            Get
                ' IntervaloDatas corresponds to the DataDe and DataAte query fields used by
                ' GetLog.
                Return New API.Filtro() {API.Filtro.NomeAluno, API.Filtro.NumeroProcesso, API.Filtro.IntervaloDatas}
            End Get
        End Property


        ''' <summary>
        ''' First reads enrollments from the log and filters them in memory, then, when
        ''' TemProfissional is set, appends Profissional rows already filtered in SQL; those rows do
        ''' not pass through the in-memory flags.
        ''' </summary>
        Public Function GetLog(query As API.Data) As System.Collections.Generic.IEnumerable(Of I) Implements ILogType.GetLog
            Dim resultado As New List(Of I)
            Dim servicoLog As New LogService("", "")

            For Each tipo In API.ListarTipos(LogType)

                ' Each entry's Obj is read as a Matricula, which the cast below relies on.
                For Each item In servicoLog.GetLogAsSubSonicWithDetails(Of DALENSINOBASICO.Matricula)(tipo)

                    Dim matricula = CType(item.Obj, DALENSINOBASICO.Matricula)

                    Dim A As New DTOLog
                    A.CreatedBy = item.CreatedBy
                    A.CreatedOn = item.CreatedOn
                    A.IP = item.IP


                    ' Student and situation lookups are made per entry before filtering, so
                    ' entries that are later dropped still cost both loads.
                    Dim identAluno As New DALIDENT.IdentAluno(matricula.Fk_Aluno)

                    A.Data.OAluno.IdAluno = matricula.Fk_Aluno
                    A.Data.OAluno.Nome = identAluno.Nome
                    A.Data.OAluno.NumeroProcesso = identAluno.NumeroProcesso


                    Dim ASituacao As New DALMISI.SituacaoMatricula(matricula.Fk_SituacaoDaMatricula)

                    A.Data.ASituacaoENivel.IdSituacaoDaMatricula = matricula.Fk_SituacaoDaMatricula
                    A.Data.ASituacaoENivel.AbreviaturaSituacao = ASituacao.Abreviatura
                    A.Data.ASituacaoENivel.SituacaoDaMatricula = ASituacao.Descricao
                    A.Data.ASituacaoENivel.DataSituacaoDaMatricula = matricula.DataSituacaoDaMatricula
                    A.Data.ASituacaoENivel.DataMatricula = matricula.DataMatricula
                    A.Data.ASituacaoENivel.DataInicioContrato = matricula.DataInicioContrato
                    A.Data.ASituacaoENivel.DataConclusaoPIEF = matricula.DataConclusaoPIEF
                    A.Data.ASituacaoENivel.IdAnoNaTurma = matricula.Fk_AnoNaTurma
                    A.Data.ASituacaoENivel.IdNivel = matricula.Fk_Nivel
                    ' These audit fields come from the Matricula record, separate from the log
                    ' entry's own CreatedBy and CreatedOn above.
                    A.Data.ASituacaoENivel.CreatedBy = matricula.CreatedBy
                    A.Data.ASituacaoENivel.CreatedOn = matricula.CreatedOn
                    A.Data.ASituacaoENivel.ModifiedBy = matricula.ModifiedBy
                    A.Data.ASituacaoENivel.ModifiedOn = matricula.ModifiedOn


                    ' Zero disables the process filter; a positive value must equal the student's
                    ' process number exactly.
                    Dim flagB As Boolean = Not (query.NumeroProcesso <= 0 OrElse identAluno.NumeroProcesso <> query.NumeroProcesso) OrElse query.NumeroProcesso = 0
                    ' An empty query name disables this filter; otherwise the normalized student
                    ' name must contain the normalized query anywhere, and a student with no name
                    ' fails.
                    Dim flagB2 As Boolean = Not (query.NomeAluno.NullOrEmpty OrElse identAluno.Nome.NullOrEmpty OrElse Not identAluno.Nome.NormComp2.Contains(query.NomeAluno.NormComp2)) OrElse query.NomeAluno.NullOrEmpty
                    ' The date filter is active only when both DataDe and DataAte have a year
                    ' after 1900; then the enrollment date, without time, must fall between the
                    ' two dates as IsBetween decides. If either bound is unset, every entry
                    ' passes.
                    Dim flagB3 As Boolean = Not (query.DataDe.Year <= 1900 OrElse query.DataAte.Year <= 1900 OrElse Not matricula.DataMatricula.Date.IsBetween(query.DataDe.Date, query.DataAte.Date)) OrElse query.DataDe.Year <= 1900 OrElse query.DataAte.Year <= 1900

                    If Not flagB OrElse Not flagB2 OrElse Not flagB3 Then
                        Continue For
                    Else
                        resultado.Add(A)
                    End If
                Next
            Next

            '<---  Profissional
            If query.TemProfissional Then
                ' Builds a query over enrollment-line situation changes logged in the Profissional
                ' database; each filter adds an AND clause only when set.
                Dim qryStr As String = ""
                Dim whereStr As String = ""


                Dim u As New TalroZo.GLOBAL_.UtilService

                If Not query.NomeAluno.NullOrEmpty Then
                    ' The name is compared with a case- and accent-insensitive collation using
                    ' LIKE against %name%, so it is a contains match.
                    whereStr += " AND (UPPER(CONVERT(varchar(200), Nome) COLLATE Cyrillic_General_CI_AI) LIKE @NomeAluno) "
                End If

                If query.NumeroProcesso <> 0 Then
                    whereStr += " AND (NumeroProcesso = @NumeroProcesso) "
                End If


                ' Here the range applies to the log's CreatedOn, unlike the in-memory branch,
                ' which tests the enrollment date.
                If query.DataDe.Year > 1900 AndAlso query.DataAte.Year > 1900 Then
                    whereStr += " AND (" & u.SQLIsBetweenParam("D_Log.CreatedOn", "DataDe", "DataFim") & ") "
                End If

                ' With no filters the result is capped at 100 rows; with any filter no cap is
                ' applied. The column lists are otherwise identical.
                If whereStr = "" Then
                    qryStr = "SELECT TOP(100) D_Log.IP, D_Log.Tipo, D_Log.Descricao, D_Log.CreatedOn, D_Log.CreatedBy, M_Matricula.FK_Aluno, C_Disciplina.NomeExtenso, M_Matricula.DataMatricula, I.NOME, I.NumeroProcesso, "
                    qryStr += "M_LinhaMatricula.CreatedOn AS LM_CO, M_LinhaMatricula.CreatedBy AS LM_CB, M_LinhaMatricula.ModifiedOn AS LM_MO, M_LinhaMatricula.ModifiedBy AS LM_MB "
                Else
                    qryStr = "SELECT D_Log.IP, D_Log.Tipo, D_Log.Descricao, D_Log.CreatedOn, D_Log.CreatedBy, M_Matricula.FK_Aluno, C_Disciplina.NomeExtenso, M_Matricula.DataMatricula, I.NOME, I.NumeroProcesso, "
                    qryStr += "M_LinhaMatricula.CreatedOn AS LM_CO, M_LinhaMatricula.CreatedBy AS LM_CB, M_LinhaMatricula.ModifiedOn AS LM_MO, M_LinhaMatricula.ModifiedBy AS LM_MB "
                End If

                qryStr += "FROM M_Matricula INNER JOIN "
                qryStr += "M_LinhaMatricula ON M_Matricula.PK_Matricula = M_LinhaMatricula.FK_Matricula INNER JOIN "
                qryStr += "D_Log ON M_LinhaMatricula.PK_LinhaMatricula = D_Log.FK_RegistoTabelaOrigem INNER JOIN "
                qryStr += "M_OfertaTurno ON M_LinhaMatricula.FK_OfertaTurno = M_OfertaTurno.PK_OfertaTurno INNER JOIN "
                qryStr += "M_OfertaCurricular ON M_OfertaTurno.FK_OfertaCurricular = M_OfertaCurricular.PK_OfertaCurricular INNER JOIN "
                qryStr += "C_DistribuicaoCurricular ON M_OfertaCurricular.FK_DistribuicaoCurricular = C_DistribuicaoCurricular.PK_DistribuicaoCurricular INNER JOIN "
                qryStr += "C_MatrizCurricular ON C_DistribuicaoCurricular.FK_MatrizCurricular = C_MatrizCurricular.PK_MatrizCurricular INNER JOIN "
                qryStr += "C_Disciplina ON C_MatrizCurricular.FK_Disciplina = C_Disciplina.PK_Disciplina INNER JOIN "
                ' The student table sits in another database, named through the SubSonic provider
                ' helpers, and is joined to get name and process number.
                qryStr += GalmelioDal.SubSonicHelper.DataBaseName.SubsonicProviderHelpers.Ident & ".dbo.I_IdentAluno AS I ON I.PK_IdentAluno = M_Matricula.FK_Aluno "
                ' Only log rows whose type starts with this text are read; the optional filters
                ' follow as AND clauses.
                qryStr += "WHERE (D_Log.Tipo LIKE 'ALTEROU REGISTO SITUACAO LINHAMATRICULA%') "

                If Not whereStr = "" Then
                    qryStr += whereStr
                End If

                ' All four parameters are passed every time, even those the WHERE text does not
                ' use. DataFim moves DataAte to 23:59:00 so entries logged later on that last day
                ' fall inside the range.
                Dim dtRes As DataTable = SQL.Q(BdItem.Profissional, qryStr,
                                               SQL.Parameter("NomeAluno", "%" & query.NomeAluno & "%"),
                                               SQL.Parameter("NumeroProcesso", query.NumeroProcesso),
                                               SQL.Parameter("DataDe", query.DataDe),
                                               SQL.Parameter("DataFim", New Date(query.DataAte.Year, query.DataAte.Month, query.DataAte.Day, 23, 59, 0))
                                               )


                ' Caches situation abbreviations by id for this call, so each distinct situation
                ' is loaded once however many rows share it.
                Dim situacoesMemory As New Dictionary(Of Int32, String)
                For Each row As DataRow In dtRes.Rows

                    Dim A As New DTOLog

                    ' Each row.Try names a column and supplies a default as its second argument;
                    ' year 1900 serves as the no-date default throughout.
                    A.CreatedBy = row.Try(Of String)("CreatedBy", "")
                    A.CreatedOn = row.Try(Of Date)("CreatedOn", New Date(1900, 1, 1, 0, 0, 0))
                    A.IP = row.Try(Of String)("IP", "")

                    Dim sitInfo As String = row.Try(Of String)("Descricao", "")
                    ' Descricao is split on "; "; tokens 1 to 4 carry labelled values whose labels
                    ' are stripped, and token 0 is skipped. For example "X; FKSituacaoAnterior:5;
                    ' DataSituacaoAnterior:D; FKSituacaoAtual:7; DataSituacaoAtual:E" gives a
                    ' previous id of 5 and previous date text D.
                    Dim tokens = Split(sitInfo, "; ")
                    Dim IdSituacaoAnterior As Int32 = CInt(Replace(tokens(1), "FKSituacaoAnterior:", ""))
                    Dim DataSituacaoAnterior As String = Replace(tokens(2), "DataSituacaoAnterior:", "")
                    Dim IdSituacaoAtual As Int32 = CInt(Replace(tokens(3), "FKSituacaoAtual:", ""))
                    Dim DataSituacaoAtual As String = Replace(tokens(4), "DataSituacaoAtual:", "")

                    ' Student fields come from the joined identification table columns.
                    A.Data.OAluno.IdAluno = row.Try("FK_Aluno", 0)
                    A.Data.OAluno.Nome = row.Try(Of String)("Nome", "")
                    A.Data.OAluno.NumeroProcesso = row.Try("NumeroProcesso", 0)


                    'abreviatura da situação
                    Dim AbreviaturaSituacao As String
                    ' The entry reports the situation before the change, so the previous id drives
                    ' the abbreviation and the stored situation fields.
                    If Not situacoesMemory.ContainsKey(IdSituacaoAnterior) Then
                        Dim S As New BriteRix.DAL.SituacaoMatricula(IdSituacaoAnterior)
                        situacoesMemory.Add(IdSituacaoAnterior, S.Abreviatura)
                    End If
                    AbreviaturaSituacao = situacoesMemory(IdSituacaoAnterior)


                    ' Combines the discipline's full name with the situation abbreviation in
                    ' parentheses: a discipline Fisica with abbreviation AB gives "Fisica (AB)".
                    Dim SituacaoDaMatricula As String = row.Try(Of String)("NomeExtenso", "") & " (" & AbreviaturaSituacao & ")"


                    A.Data.ASituacaoENivel.IdSituacaoDaMatricula = IdSituacaoAnterior
                    A.Data.ASituacaoENivel.AbreviaturaSituacao = AbreviaturaSituacao
                    A.Data.ASituacaoENivel.SituacaoDaMatricula = SituacaoDaMatricula

                    ' An empty previous-date text gives the year-1900 default; otherwise the text
                    ' is parsed with CDateMinha.
                    A.Data.ASituacaoENivel.DataSituacaoDaMatricula = If(DataSituacaoAnterior = "", (New Date(1900, 1, 1)).Date, TalroZo.GLOBAL_.UtilService.CDateMinha(DataSituacaoAnterior))
                    ' Only the date part is kept; the time is dropped.
                    A.Data.ASituacaoENivel.DataMatricula = row.Try(Of Date)("DataMatricula", New Date(1900, 1, 1)).Date

                    ' The Profissional query returns no contract, PIEF, class-year or level data,
                    ' so these stay at defaults.
                    A.Data.ASituacaoENivel.DataInicioContrato = (New Date(1900, 1, 1)).Date
                    A.Data.ASituacaoENivel.DataConclusaoPIEF = (New Date(1900, 1, 1)).Date
                    A.Data.ASituacaoENivel.IdAnoNaTurma = 0
                    A.Data.ASituacaoENivel.IdNivel = 0

                    ' Audit fields come from the enrollment line's own columns, aliased LM_* in
                    ' the SELECT.
                    A.Data.ASituacaoENivel.CreatedBy = row.Try(Of String)("LM_CB", "")
                    A.Data.ASituacaoENivel.CreatedOn = row.Try(Of Date)("LM_CO", New Date(1900, 1, 1, 0, 0, 0))
                    A.Data.ASituacaoENivel.ModifiedBy = row.Try(Of String)("LM_MB", "")
                    A.Data.ASituacaoENivel.ModifiedOn = row.Try(Of Date)("LM_MO", New Date(1900, 1, 1, 0, 0, 0))

                    resultado.Add(A)

                Next

            End If

            ' Log-based entries come first, followed by any Profissional rows.
            Return resultado
        End Function

    End Class

End Namespace
