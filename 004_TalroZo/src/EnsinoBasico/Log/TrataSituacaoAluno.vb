' Builds audit-log entries for changes to an enrolment's averbamento values and writes new ones.
' SaveLog stores a text holding the enrolment id and the initial and final values, each in single
' quotes. GetLog reads those entries back for every type listed for LogType, pulls out the quoted
' values and loads the enrolment, class, student and school year. It keeps only entries that pass
' the query filters. When query.TemProfissional is set, it also reads 'GRAVOU AVERBAMENTO' rows
' from D_Log for BriteRix enrolments picked by student and class. Every result is a DTOLog whose
' DTO carries the student, the class and the before and after values.
Imports InovarDal
Imports MilaLia.Core
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports ServiceStack.Text
Imports PROF_DAL = BriteRix.DAL

Namespace EnsinoBasico.Log
Public Class TrataSituacaoAluno
    Implements ILogType

#Region " Properties "

    ''' <summary>
    ''' Passed to API.ListarTipos in both GetLog overloads to choose which log types are read back.
    ''' </summary>
    Public ReadOnly Property LogType() As API.Tipo
        Get
            Return API.Tipo.TrataSituacaoMatriculaAluno
        End Get
    End Property

    ''' <summary>
    ''' Lists the four query fields that the filtered GetLog checks.
    ''' </summary>
    Public ReadOnly Property Filters() As API.Filtro()
        Get
            Return {API.Filtro.NomeAluno, API.Filtro.NumeroProcesso, API.Filtro.AnoTurma, API.Filtro.Turma}
        End Get
    End Property

    ''' <summary>
    ''' Combines two sources into one list: basic-education entries first, then, only when
    ''' query.TemProfissional is true, vocational entries from D_Log.
    ''' </summary>
    Public Function GetLog([query] As API.Data) As IEnumerable(Of I) Implements ILogType.GetLog
        Dim retList As New List(Of I)
        Dim logSvc As New LogService("", "")

        For Each tipo As String In API.ListarTipos(LogType)
            For Each item In logSvc.GetLogWithDetails(tipo)

                Dim p As String = item.Obj.ToString()
                ' SaveLog formats "PKMatricula '12', transita extenso inicial 'A', transita
                ' extenso final 'B'". Splitting on the apostrophe puts 12, A and B at indexes 1, 3
                ' and 5.
                Dim objs As String() = p.Split("'"c)

                ' An entry with fewer than six parts cannot reach index 5, so it is skipped rather
                ' than read out of range.
                If objs.Count < 6 Then : Continue For : End If

                Dim idMatricula As Integer = UtilService.CInteger(objs(1).Trim())
                Dim transitaExtensoInicial As String = objs(3).Trim()
                Dim transitaExtensoFinal As String = objs(5).Trim()

                Dim matriculaDAL As New DALENSINOBASICO.Matricula(idMatricula)
                Dim turmaDAL As New DALENSINOBASICO.Turma(matriculaDAL.Fk_Turma)
                Dim identAlunoDAL As New DALIDENT.IdentAluno(matriculaDAL.Fk_Aluno)
                Dim nomeAnoEscolar As New DALIDENT.NomeAnoEscolar(turmaDAL.Fk_Ano)

                ' NumeroProcesso 0 (Nothing for an Integer) disables this filter, and a positive
                ' value must match exactly. A negative value passes neither branch, so it rejects
                ' every entry.
                Dim filtroProcesso As Boolean = (query.NumeroProcesso > 0 AndAlso identAlunoDAL.NumeroProcesso = query.NumeroProcesso) OrElse query.NumeroProcesso = Nothing
                ' The name, year and class filters pass when the query field is empty. Otherwise
                ' both sides go through NormComp2 and the query text only needs to be contained,
                ' so "7" matches any year name containing 7.
                Dim filtroNome As Boolean = (Not query.NomeAluno.NullOrEmpty() AndAlso Not identAlunoDAL.Nome.NullOrEmpty() AndAlso identAlunoDAL.Nome.NormComp2.Contains(query.NomeAluno.NormComp2)) OrElse query.NomeAluno.NullOrEmpty()
                Dim filtroAnoTurma As Boolean = (Not query.AnoTurma.NullOrEmpty() AndAlso Not nomeAnoEscolar.NomeAbreviadoParaTurma.NullOrEmpty() AndAlso nomeAnoEscolar.NomeAbreviadoParaTurma.NormComp2.Contains(query.AnoTurma.NormComp2)) OrElse query.AnoTurma.NullOrEmpty()
                Dim filtroTurma As Boolean = (Not query.Turma.NullOrEmpty() AndAlso Not turmaDAL.Designacao.NullOrEmpty() AndAlso turmaDAL.Designacao.NormComp2.Contains(query.Turma.NormComp2)) OrElse query.Turma.NullOrEmpty()

                ' An entry is kept only when all four filters pass.
                If Not filtroProcesso OrElse filtroNome = False OrElse filtroAnoTurma = False OrElse Not filtroTurma Then : Continue For : End If

                Dim foo As New DTOLog() With {
                                                .CreatedBy = item.CreatedBy,
                                                .CreatedOn = item.CreatedOn,
                                                .IP = item.IP
                                             }
                ' For example, year designation 7 and class designation A give the name "7º A".
                foo.Data.ATurma = New DTO.Turma() With {.IdTurma = matriculaDAL.Fk_Turma, .Nome = "{0}º {1}".FormatWith(nomeAnoEscolar.Designacao, turmaDAL.Designacao)}
                foo.Data.OAluno = New DTO.Aluno() With {.IdAluno = matriculaDAL.Fk_Aluno, .NomeAluno = identAlunoDAL.Nome, .NumeroProcesso = identAlunoDAL.NumeroProcesso}
                foo.Data.OAverbamento = New DTO.Averbamento() With {.Inicial = transitaExtensoInicial, .Final = transitaExtensoFinal}
                retList.Add(foo)
            Next
        Next

        ' The vocational search builds a list of enrolment ids from two optional queries. It then
        ' reads log rows for each id in that list.
        If query.TemProfissional Then
            Dim strCmdSQL As String
            Dim strExpr As String = ""
            Dim strExprMatricula As String = ""

            Dim imp As New GLOBAL_.UtilService()

            ' When no student has this process number, no clause is added. The class filter alone
            ' then decides which enrolments are used.
            If query.NumeroProcesso > 0 Then
                Dim identAlunoDAL As New DALIDENT.IdentAluno(DALIDENT.IdentAluno.Columns.NumeroProcesso, query.NumeroProcesso)
                If Not identAlunoDAL.IsNew Then
                    strExprMatricula += " AND (M_Matricula.FK_Aluno = " & identAlunoDAL.Pk_IdentAluno & ") "
                End If
            End If

            ' Unlike the substring match above, this lookup needs at least three non-blank
            ' characters. It also needs an exact match once spaces are removed and both sides are
            ' uppercased. Only the first matching student is used.
            If Not query.NomeAluno.NullOrEmpty() AndAlso Trim(query.NomeAluno).Length > 2 Then
                strCmdSQL = "SELECT PK_IdentAluno "
                strCmdSQL += "FROM I_IdentAluno "
                strCmdSQL += "WHERE (UPPER(REPLACE(Nome,' ', '')) = @NomeAluno) "
                Dim iDT As DataTable = SQL.Q(BdItem.Ident, strCmdSQL, SQL.Parameter("NomeAluno", query.NomeAluno.Replace(" ", "").ToUpper()))
                If iDT.Rows.Count > 0 Then
                    strExprMatricula &= " AND (M_Matricula.FK_Aluno = " & iDT.Rows(0).Try("PK_IdentAluno", 0) & ") "
                End If
            End If

            ' This holds the enrolments from the student query and the class query. When both are
            ' given, only enrolments returned by both are kept. When no filter is given, the list stays
            ' empty and no vocational entries are returned.
            Dim strFiltroMatriculas As New List(Of Integer)
            If Not strExprMatricula = "" Then
                ' If both the number and the name are given, both FK_Aluno clauses are ANDed, so
                ' two different students yield no enrolments.
                strCmdSQL = "SELECT DISTINCT M_LinhaMatricula.FK_Matricula "
                strCmdSQL += "FROM M_LinhaMatricula INNER JOIN "
                strCmdSQL += "M_Matricula ON M_LinhaMatricula.fk_Matricula = M_Matricula.pk_Matricula "
                strCmdSQL += "WHERE (1 = 1) " & strExprMatricula

                Dim foo As DataTable = SQL.Q(BdItem.Enlace, strCmdSQL, SQL.EmptyParam)
                If foo.Rows.Count > 0 Then : strFiltroMatriculas.AddRange(foo.ColumnAsList("FK_Matricula")) : End If
            End If

            Dim strExprTurma As String = ""

            ' The year filter applies only to a two-character numeric value such as "10". Any
            ' other value is ignored here.
            If Not query.AnoTurma.NullOrEmpty() AndAlso Trim(query.AnoTurma).Length = 2 AndAlso IsNumeric(query.AnoTurma) Then
                strExprTurma += " AND (D_NomeAnoEscolar.Designacao LIKE @AnoTurma) "
            End If
            If Not query.Turma.NullOrEmpty() AndAlso Not Trim(query.Turma).Length < 1 Then
                strExprTurma += " AND (UPPER(M_Turma.Designacao) LIKE @Turma) "
            End If
            If Not strExprTurma = "" Then
                strCmdSQL = "SELECT DISTINCT M_LinhaMatricula.FK_Matricula "
                strCmdSQL += "FROM M_LinhaMatricula INNER JOIN "
                strCmdSQL += "M_OfertaTurno ON M_LinhaMatricula.fk_OfertaTurno = M_OfertaTurno.pk_ofertaturno INNER JOIN "
                strCmdSQL += "M_OfertaCurricular ON M_OfertaTurno.FK_OfertaCurricular = M_OfertaCurricular.PK_OfertaCurricular INNER JOIN "
                strCmdSQL += "M_Turma ON M_OfertaCurricular.FK_Turma = M_Turma.PK_Turma INNER JOIN "
                strCmdSQL += "D_NomeAnoEscolar ON M_Turma.FK_Ano = D_NomeAnoEscolar.PK_NomeAnoEscolar "
                strCmdSQL += "WHERE (1 = 1) " & strExprTurma

                ' Both parameters are always passed, even when their clause is absent.
                ' Concatenating with "" turns a Nothing class into "" before ToUpper.
                Dim foo As DataTable = SQL.Q(BdItem.Enlace, strCmdSQL, SQL.Parameter("AnoTurma", "%" & query.AnoTurma & "%"), SQL.Parameter("Turma", "%" & (query.Turma & "").ToUpper() & "%"))
                ' When a student filter was built, the class results narrow it to the enrolments
                ' found by both. An empty class result therefore empties the list.
                If Not strExprMatricula = "" Then
                    Dim porTurma As New List(Of Integer)
                    If foo.Rows.Count > 0 Then : porTurma.AddRange(foo.ColumnAsList("FK_Matricula")) : End If
                    strFiltroMatriculas.RemoveAll(Function(m) Not porTurma.Contains(m))
                ElseIf foo.Rows.Count > 0 Then
                    strFiltroMatriculas.AddRange(foo.ColumnAsList("FK_Matricula"))
                End If
            End If

            ' Runs one D_Log query per enrolment id, and the DAL objects below are reloaded for
            ' every log row.
            For Each row As Integer In strFiltroMatriculas
                strCmdSQL = "SELECT Descricao, IP, CreatedON, CreatedBy "
                strCmdSQL += "FROM D_Log "
                ' The comma after the id keeps enrolment 12 from also matching rows for 123.
                strCmdSQL += "WHERE (Tipo = 'GRAVOU AVERBAMENTO') AND (Descricao LIKE 'Gravou PKMatricula:" & row & ",%')"
                Dim foo As DataTable = SQL.Q(BdItem.Enlace, strCmdSQL, SQL.EmptyParam)
                For Each bar As DataRow In foo.Rows
                    ' A missing column falls back to an empty string or to 1 January 1900.
                    Dim a As New DTOLog() With {
                        .CreatedBy = bar.Try("CreatedBy", ""),
                        .CreatedOn = bar.Try("CreatedOn", New Date(1900, 1, 1)),
                        .IP = bar.Try("IP", "")
                    }

                    Dim matriculaDAL As New PROF_DAL.Matricula(row)
                    Dim identAlunoDAL As New DALIDENT.IdentAluno(matriculaDAL.Fk_Aluno)

                    Dim svc As New PROF_DAL.TurmaService()
                    Dim idTurma As Integer = svc.DaIDTurmaPelaMatricula(row)
                    Dim foo2 As New PROF_DAL.Turma(idTurma)

                    ' The class name uses Fk_Ano minus 4, so Fk_Ano 14 with designation A gives
                    ' "10 A".
                    a.Data.ATurma = New DTO.Turma() With {.IdTurma = idTurma, .Nome = "{0} {1}".FormatWith(foo2.Fk_Ano - 4, foo2.Designacao)}
                    a.Data.OAluno = New DTO.Aluno() With {.IdAluno = matriculaDAL.Fk_Aluno, .NomeAluno = identAlunoDAL.Nome, .NumeroProcesso = identAlunoDAL.NumeroProcesso}

                    ' For a description "Gravou PKMatricula:12,X:3,Y:5", the second and third
                    ' comma parts give averb1 = 3 and averb2 = 5. CInt throws if either value is
                    ' not numeric.
                    Dim txt As String() = Split(bar.Try("Descricao", ""), ","), part1 As String() = Split(txt(1), ":"), part2 As String() = Split(txt(2), ":")
                    Dim averb1 As Integer = CInt(part1(1)), averb2 As Integer = CInt(part2(1))

                    ' Rows where the value did not change are dropped. This check comes after the
                    ' student and class lookups.
                    If averb1 = averb2 Then : Continue For : End If

                    Dim averbamento1 As String = ""
                    Dim averbamento2 As String = ""
                    ' An id of 0 or less, or one with no stored Averbamento, leaves that side as
                    ' an empty string.
                    If averb1 > 0 Then
                        Dim x As New PROF_DAL.Averbamento(averb1)
                        If Not x.IsNew Then : averbamento1 = x.AverbamentoX : End If
                    End If
                    If averb2 > 0 Then
                        Dim x As New PROF_DAL.Averbamento(averb2)
                        If Not x.IsNew Then : averbamento2 = x.AverbamentoX : End If
                    End If

                    a.Data.OAverbamento = New DTO.Averbamento() With {.Inicial = averbamento1, .Final = averbamento2}
                    retList.Add(a)
                Next
            Next
        End If

        Return retList
    End Function

    ''' <summary>
    ''' Reads the same basic-education entries as the filtered overload, but applies no filters and
    ''' adds no vocational entries.
    ''' </summary>
    Public Function GetLog() As List(Of DTOLog)
        Dim retList As New List(Of DTOLog)
        Dim logSvc As New LogService("", "")

        For Each tipo As String In API.ListarTipos(LogType)
            For Each item In logSvc.GetLogWithDetails(tipo)

                Dim p As String = item.Obj.ToString()
                Dim objs As String() = p.Split("'"c)

                If objs.Count < 6 Then : Continue For : End If

                Dim idMatricula As Integer = UtilService.CInteger(objs(1).Trim())
                Dim transitaExtensoInicial As String = objs(3).Trim()
                Dim transitaExtensoFinal As String = objs(5).Trim()

                Dim matriculaDAL As New DALENSINOBASICO.Matricula(idMatricula)
                Dim turmaDAL As New DALENSINOBASICO.Turma(matriculaDAL.Fk_Turma)
                Dim identAlunoDAL As New DALIDENT.IdentAluno(matriculaDAL.Fk_Aluno)
                Dim nomeAnoEscolar As New DALIDENT.NomeAnoEscolar(turmaDAL.Fk_Ano)

                Dim foo As New DTOLog() With {
                                                .CreatedBy = item.CreatedBy,
                                                .CreatedOn = item.CreatedOn,
                                                .IP = item.IP
                                             }
                foo.Data.ATurma = New DTO.Turma() With {.IdTurma = matriculaDAL.Fk_Turma, .Nome = "{0}º {1}".FormatWith(nomeAnoEscolar.Designacao, turmaDAL.Designacao)}
                foo.Data.OAluno = New DTO.Aluno() With {.IdAluno = matriculaDAL.Fk_Aluno, .NomeAluno = identAlunoDAL.Nome, .NumeroProcesso = identAlunoDAL.NumeroProcesso}
                foo.Data.OAverbamento = New DTO.Averbamento() With {.Inicial = transitaExtensoInicial, .Final = transitaExtensoFinal}
                retList.Add(foo)
            Next
        Next

        Return retList
    End Function

    ''' <summary>
    ''' Holds the log metadata (user, time, IP) next to a DTO. The DTO is created with each instance
    ''' and cannot be replaced, only filled.
    ''' </summary>
    Public Class DTOLog
        Implements I

        Private _CreatedBy As String

        Private _CreatedOn As Date

        Private _Data As New DTO()
        Private _IP As String

        Public ReadOnly Property Data() As DTO
            Get
                Return _Data
            End Get
        End Property

        Public Property CreatedBy() As String Implements I.CreatedBy
            Get
                Return _CreatedBy
            End Get
            Set
                _CreatedBy = Value
            End Set
        End Property

        Public Property CreatedOn() As Date Implements I.CreatedOn
            Get
                Return _CreatedOn
            End Get
            Set
                _CreatedOn = Value
            End Set
        End Property

        Public Function FriendlyID() As String Implements I.FriendlyID
            ' Reads student name, process number, class name and both values from Data. This
            ' relies on DTO creating its nested objects, so none is Nothing unless a caller
            ' replaces it.
            Return "{0} ({1}) da turma {2} de '{3}' para '{4}'".FormatWith(_Data.OAluno.NomeAluno, _Data.OAluno.NumeroProcesso, _Data.ATurma.Nome, _Data.OAverbamento.Inicial, _Data.OAverbamento.Final)
        End Function

        Public Function PrettyPrint() As String Implements I.PrettyPrint
            ' Uses ServiceStack.Text to write the whole DTO as a readable text dump.
            Return TypeSerializer.Dump(_Data)
        End Function

        Public Property IP() As String Implements I.IP
            Get
                Return _IP
            End Get
            Set
                _IP = Value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Each nested object is created with New, so a fresh DTO can be filled property by property
    ''' without null checks.
    ''' </summary>
    Public Class DTO
        Public Property OAluno As New Aluno
        Public Property ATurma As New Turma
        Public Property OAverbamento As New Averbamento

        Public Class Aluno
            Public Property IdAluno As Integer
            Public Property NomeAluno As String
            Public Property NumeroProcesso As Integer
        End Class

        Public Class Turma
            Public Property IdTurma As Integer
            Public Property Nome As String
        End Class

        Public Class Averbamento
            Public Property Inicial As String
            Public Property Final As String
        End Class
    End Class
#End Region

#Region " Static Methods "

    ''' <summary>
    ''' The text saved here must keep the enrolment id and both values in single quotes. GetLog
    ''' finds them by splitting on the apostrophe.
    ''' </summary>
    Public Shared Sub SaveLog([tipoLog] As String, idMatricula As Integer, transitaExtensoInicial As String, transitaExtensoFinal As String, [user] As String, [ip] As String)
        ' The user name is cut to its first 44 characters, then " r" and the application's
        ' revision number are appended.
        Dim preencherPK As String = String.Format("{0}{1}", Left([user], 44), " r" & My.Application.Info.Version.Revision)
        Dim builderPK As String = UtilService.BuildBySubSonic(preencherPK, String.Format("#{0}", [ip]), 250)
        Try
            ' The formatted text is stored after ToJson serialization, under the type given by
            ' tipoLog.
            Dim saveObj = "PKMatricula '{0}', transita extenso inicial '{1}', transita extenso final '{2}'".FormatWith(idMatricula, transitaExtensoInicial, transitaExtensoFinal)
            DataAcessFactorys.LogPermanenteFactory.Save(builderPK, ServiceStack.StringExtensions.ToJson(saveObj), [tipoLog])
        Catch ex As Exception
            ' If saving fails, the exception text is saved under the same key and type instead, so
            ' the failed call still leaves a record.
            DataAcessFactorys.LogPermanenteFactory.Save(builderPK, ex.ToString(), [tipoLog])
        End Try
    End Sub

#End Region

End Class
End Namespace
