' Finds guardians (encarregados de educação) whose name, email, institutional email, identity
' document or NIF matches a search text, and gathers them into the shared table
' _DTDadosEEParaPesquisa. The regular database is queried first, and each guardian there is then
' linked to a student through its enrolments. Rows from the professional and recurrent databases
' are merged in when requested. Each row is tagged with its source in the Programa column. Callers
' read _DTDadosEEParaPesquisa after FillDadosEE_ParaPesquisa returns, because every call replaces
' that table. DaIDsAluno separately finds student ids by a partial match on another identity
' document.
Imports InovarDal
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports DALPROFISSIONAL = BriteRix.DAL
Imports DALRECORRENTES = InovarRecorrenteDAL.DAL

Namespace GLOBAL_
Partial Public Class AlunoService


#Region "Pesquisa Aluno com Filtros"

#Region "SINCRONO"
    ''' <summary>
    ''' Anoletivo greater than zero limits student links and the professional and recurrent rows to
    ''' that school year; zero or less searches all years.
    ''' </summary>
    Friend Sub FillDadosEE_ParaPesquisa(Procura As String, UsaProfissional As Boolean, UsaRecorrente As Boolean, Anoletivo As Integer)
        _DTDadosEEParaPesquisa = New DataTable
        Dim strSql As String = ""
        Dim textoProcura As String()
        ' Splits on single spaces, so consecutive spaces produce empty words that only add extra %
        ' wildcards.
        textoProcura = Procura.Split(" ")
        'Prepara a pesquisa diferente
        Dim param As String = String.Join(strSql,
    textoProcura.Select(Function(x)
                            ' strSql is still empty here, so the words are joined with no
                            ' separator: "ana silva" gives "%ana%%silva%", which matches values
                            ' containing "ana" followed later by "silva", in the typed order.
                            Return String.Format("%{0}%", x.Trim)
                        End Function))
        If param.NullOrEmpty Then
            param = ("%" & Procura & "%")
        End If

        Dim serv As New UtilService
        ' The constant Programa column labels the source, and FK_Aluno starts as 0 so the regular
        ' rows have the same columns the later merges bring. Only guardians with Tipo above 2 are
        ' kept, and any one of the text conditions is enough to match.
        strSql = "Select " & DALIDENT.EncarregadoEducacao.Pk_EncarregadoEducacaoColumn.QualifiedName & ", " & DALIDENT.EncarregadoEducacao.NomeColumn.QualifiedName & ", " & DALIDENT.EncarregadoEducacao.EmailColumn.QualifiedName & ", " & DALIDENT.EncarregadoEducacao.EmailInstitucionalColumn.QualifiedName & ", " & DALIDENT.EncarregadoEducacao.DocIdentColumn.QualifiedName & ", " & DALIDENT.EncarregadoEducacao.NifColumn.QualifiedName & ", Cast('REGULAR' AS VARCHAR(25)) AS Programa, CAST(0 AS INT) AS FK_Aluno  FROM [dbo]." & DALIDENT.Tables.EncarregadoEducacao & " WHERE (" & DALIDENT.EncarregadoEducacao.TipoColumn.QualifiedName & " > 2) AND (" & serv.BuildLikeParam(DALIDENT.EncarregadoEducacao.NomeColumn.QualifiedName, "@filter")
        strSql &= " OR " & serv.BuildLikeParam(DALIDENT.EncarregadoEducacao.EmailColumn.QualifiedName, "@filter") & " "

        strSql &= " OR " & serv.BuildLikeParam(DALIDENT.EncarregadoEducacao.EmailInstitucionalColumn.QualifiedName, "@filter") & " "
        ' NIF is matched exactly against the raw text, and only when the whole search is numeric,
        ' so a partial number never matches NIF.
        If IsNumeric(Procura) Then
            strSql &= " OR " & DALIDENT.EncarregadoEducacao.NifColumn.QualifiedName & " = @textoProcura "
        End If
        strSql &= " OR " & serv.BuildLikeParam(DALIDENT.EncarregadoEducacao.DocIdentColumn.QualifiedName, "@filter") & ") "

        ' Both parameters are always passed; @textoProcura is simply unused when the NIF condition
        ' was left out.
        _DTDadosEEParaPesquisa = SQL.Q([Shared].BdItem.Regular, strSql, SQL.Parameter(Of String)("textoProcura", Procura), SQL.Parameter(Of String)("filter", param))

        'Adiciona aluno a que esta associado
        If _DTDadosEEParaPesquisa.Rows.Count > 0 Then
            ' FK_Aluno is filled in place below, and assigning to a read-only column would throw.
            _DTDadosEEParaPesquisa.Columns.Item("FK_Aluno").ReadOnly = False
            Dim listaEEs As List(Of Integer) = _DTDadosEEParaPesquisa.ColumnAsList("Pk_EncarregadoEducacao")
            strSql = "SELECT DISTINCT " & DALENSINOBASICO.Matricula.Fk_AlunoColumn.QualifiedName & ", " & DALENSINOBASICO.Matricula.Fk_EncarregadoEducacaoColumn.QualifiedName & " "
            strSql &= "FROM " & DALENSINOBASICO.Tables.Matricula & " INNER JOIN " & DALENSINOBASICO.Tables.Turma & " ON " & DALENSINOBASICO.Turma.Pk_TurmaColumn.QualifiedName & " = " & DALENSINOBASICO.Matricula.Fk_TurmaColumn.QualifiedName & " "
            ' The IN list is built from the ids just found, so this query only runs when at least
            ' one guardian matched.
            strSql &= "WHERE (" & DALENSINOBASICO.Matricula.Fk_EncarregadoEducacaoColumn.QualifiedName & " IN " & UtilService.BuildIN(listaEEs, "") & ")"
            If Anoletivo > 0 Then
                strSql &= " AND (" & DALENSINOBASICO.Turma.AnoLectivoColumn.QualifiedName & " = @anoLetivo) "
            End If

            ' @anoLetivo is passed even when the year condition was omitted.
            Dim dtAlunosEE As DataTable = SQL.Q([Shared].BdItem.EnsinoBasico, strSql, SQL.Parameter(Of Integer)("anoLetivo", Anoletivo))
            For Each r As DataRow In dtAlunosEE.Rows
                Dim idEE As Integer = r.Try("Fk_EncarregadoEducacao", 0)
                Dim idAluno As Integer = r.Try("FK_Aluno", 0)
                ' Every regular row of that guardian gets the student id; when a guardian has
                ' several students, the last row returned here wins, and guardians without
                ' enrolments keep 0.
                For Each linhaEE In _DTDadosEEParaPesquisa.Select("PK_EncarregadoEducacao = " & idEE & "")
                    linhaEE("FK_Aluno") = idAluno
                Next
            Next
        End If



        'Profissional
        If UsaProfissional Then
            ' The chain of joins from enrolment lines to Turma exists to reach the school year;
            ' DISTINCT collapses the repeats those joins create. Here FK_Aluno comes straight from
            ' the enrolment, so a guardian can appear once per student.
            strSql = "SELECT DISTINCT " & DALPROFISSIONAL.EncarregadoEducacao.Pk_EncarregadoEducacaoColumn.QualifiedName & ", " & DALPROFISSIONAL.EncarregadoEducacao.NomeColumn.QualifiedName & ", " & DALPROFISSIONAL.EncarregadoEducacao.EmailColumn.QualifiedName & ", " & DALPROFISSIONAL.EncarregadoEducacao.EmailInstitucionalColumn.QualifiedName & ", " & DALPROFISSIONAL.EncarregadoEducacao.DocIdentColumn.QualifiedName & ", " & DALPROFISSIONAL.EncarregadoEducacao.NifColumn.QualifiedName & ", CAST('PROFISSIONAL' AS VARCHAR(25)) AS Programa, " & DALPROFISSIONAL.Matricula.Fk_AlunoColumn.QualifiedName & " FROM [dbo]." & DALPROFISSIONAL.Tables.EncarregadoEducacao & " INNER JOIN " & DALPROFISSIONAL.Tables.Matricula & " ON " & DALPROFISSIONAL.EncarregadoEducacao.Pk_EncarregadoEducacaoColumn.QualifiedName & " = " & DALPROFISSIONAL.Matricula.EncarregadoEducacaoColumn.QualifiedName & " INNER JOIN M_LinhaMatricula ON M_Matricula.PK_Matricula = M_LinhaMatricula.FK_Matricula INNER JOIN  M_OfertaTurno ON M_LinhaMatricula.FK_OfertaTurno = M_OfertaTurno.PK_OfertaTurno INNER JOIN M_OfertaCurricular ON M_OfertaTurno.FK_OfertaCurricular = M_OfertaCurricular.PK_OfertaCurricular INNER JOIN M_Turma ON M_OfertaCurricular.FK_Turma = M_Turma.PK_Turma  WHERE (" & DALPROFISSIONAL.EncarregadoEducacao.TipoColumn.QualifiedName & " > 2) "

            If Anoletivo > 0 Then
                strSql &= " AND (" & DALPROFISSIONAL.Turma.AnoLectivoColumn.QualifiedName & " = @anoLetivo) "
            End If
            ' The year condition, when present, is added before the opening parenthesis, so it
            ' applies to all of the OR'd text matches.
            strSql &= "AND (" & serv.BuildLikeParam(DALPROFISSIONAL.EncarregadoEducacao.NomeColumn.QualifiedName, "@filter")

            strSql &= " OR " & serv.BuildLikeParam(DALPROFISSIONAL.EncarregadoEducacao.EmailColumn.QualifiedName, "@filter") & " "
            strSql &= " OR " & serv.BuildLikeParam(DALPROFISSIONAL.EncarregadoEducacao.EmailInstitucionalColumn.QualifiedName, "@filter") & " "
            If IsNumeric(Procura) Then
                strSql &= " OR " & DALPROFISSIONAL.EncarregadoEducacao.NifColumn.QualifiedName & " = @textoProcura "
            End If
            strSql &= " OR " & serv.BuildLikeParam(DALPROFISSIONAL.EncarregadoEducacao.DocIdentColumn.QualifiedName, "@filter") & ") "

            ' Merge adds these rows to the regular results by column name, which is why the select
            ' reproduces the same column names and Programa labels the source.
            _DTDadosEEParaPesquisa.Merge(SQL.Q([Shared].BdItem.Profissional, strSql, SQL.Parameter(Of Integer)("anoLetivo", Anoletivo), SQL.Parameter(Of String)("textoProcura", Procura), SQL.Parameter(Of String)("filter", param)))
        End If

        'Recorrente
        If UsaRecorrente Then
            Try
                ' This source has no institutional email column, so an empty string stands in to
                ' keep the column set aligned for Merge, and no condition on institutional email
                ' is added below.
                strSql = "SELECT DISTINCT " & DALRECORRENTES.EncarregadoEducacao.Pk_EncarregadoEducacaoColumn.QualifiedName & ", " & DALRECORRENTES.EncarregadoEducacao.NomeColumn.QualifiedName & ", " & DALRECORRENTES.EncarregadoEducacao.EmailColumn.QualifiedName & ", '' AS EmailInstitucional , " & DALRECORRENTES.EncarregadoEducacao.DocIdentColumn.QualifiedName & ", " & DALRECORRENTES.EncarregadoEducacao.NifColumn.QualifiedName & ", CAST('RECORRENTE' AS VARCHAR(25)) AS Programa, " & DALRECORRENTES.Matricula.Fk_AlunoColumn.QualifiedName & " FROM [dbo]." & DALRECORRENTES.Tables.EncarregadoEducacao & " INNER JOIN " & DALRECORRENTES.Tables.Matricula & " ON " & DALRECORRENTES.EncarregadoEducacao.Pk_EncarregadoEducacaoColumn.QualifiedName & " = " & DALRECORRENTES.Matricula.EncarregadoEducacaoColumn.QualifiedName & " INNER JOIN M_LinhaMatricula ON M_Matricula.PK_Matricula = M_LinhaMatricula.FK_Matricula INNER JOIN  M_OfertaTurno ON M_LinhaMatricula.FK_OfertaTurno = M_OfertaTurno.PK_OfertaTurno INNER JOIN M_OfertaCurricular ON M_OfertaTurno.FK_OfertaCurricular = M_OfertaCurricular.PK_OfertaCurricular INNER JOIN M_Turma ON M_OfertaCurricular.FK_Turma = M_Turma.PK_Turma  WHERE (" & DALRECORRENTES.EncarregadoEducacao.TipoColumn.QualifiedName & " > 2) "
                If Anoletivo > 0 Then
                    strSql &= " AND (" & DALRECORRENTES.Turma.AnoLectivoColumn.QualifiedName & " = @anoLetivo) "
                End If
                strSql &= "AND (" & serv.BuildLikeParam(DALRECORRENTES.EncarregadoEducacao.NomeColumn.QualifiedName, "@filter")

                strSql &= " OR " & serv.BuildLikeParam(DALRECORRENTES.EncarregadoEducacao.EmailColumn.QualifiedName, "@filter") & " "
                If IsNumeric(Procura) Then
                    strSql &= " OR " & DALRECORRENTES.EncarregadoEducacao.NifColumn.QualifiedName & " = @textoProcura "
                End If
                strSql &= " OR " & serv.BuildLikeParam(DALRECORRENTES.EncarregadoEducacao.DocIdentColumn.QualifiedName, "@filter") & ") "
                ' Any exception from building, querying or merging this source is swallowed. The
                ' regular and professional rows already gathered stay as they are, and the method
                ' returns normally.
                _DTDadosEEParaPesquisa.Merge(SQL.Q([Shared].BdItem.Recorrente, strSql, SQL.Parameter(Of Integer)("anoLetivo", Anoletivo), SQL.Parameter(Of String)("textoProcura", Procura), SQL.Parameter(Of String)("filter", param)))
            Catch ex As Exception

            End Try

        End If

    End Sub


    ''' <summary>
    ''' Searches the regular database for students whose other identity document contains the given
    ''' text anywhere, and returns their distinct ids.
    ''' </summary>
    Private Function DaIDsAluno(ByVal documentoIdentificacao As String) As List(Of Integer)

        Dim ccCol As String = DALIDENT.IdentAluno.Columns.OutroDocIdent
        ' The base SELECT comes from SubSonic for the IdentAluno table, and the LIKE filter is
        ' appended as raw text with a parameter.
        Dim strSql As String = CType(DALIDENT.DB.Select(), SubSonic.SqlQuery).From(DALIDENT.IdentAluno.Schema).BuildSqlStatement() &
                            " where " & DALIDENT.IdentAluno.Columns.OutroDocIdent & " like @docIdent "

        ' The wildcards are added to the value rather than to the SQL, so the text is sent only as
        ' a parameter; an empty text becomes "%%".
        Dim dtAlunos As DataTable = SQL.Q([Shared].BdItem.Regular, strSql, SQL.Parameter(Of String)("docIdent", "%" & documentoIdentificacao & "%"))

        ' Distinct reduces the rows to unique Pk_IdentAluno values.
        Dim idsAlunos As List(Of Integer) = dtAlunos.Distinct(DALIDENT.IdentAluno.Columns.Pk_IdentAluno)


        Return idsAlunos.ToList()
    End Function


#End Region

#End Region

End Class
End Namespace
