' Builds lists of DTOListaPessoal staff entries from the Pessoal table: for one id, for a list of
' ids, and for staff with pending absence records, with or without a date range. Each method reads
' rows either through the SubSonic fluent query or through SQL text run by SQL.Q. Each row is then
' mapped to a DTO through DataRows.Try, so a missing or null column falls back to 0, an empty
' string or False. The two DaListaPessoalParaExecutivoFaltas overloads run three queries in a
' fixed order and share a listaPK list. Ids found by the first two queries go into that list and
' are excluded from the later queries through NOT IN, so a later query skips anyone already
' listed.
Imports galnevex.DataContracts
Imports Ionic.Zip
Imports InovarDal
Imports InovarDal.DALPESSOAL
Imports MilaLia.Auxilio.DB
Imports MilaLia.Contratacao.DB
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports SubSonic

Namespace Pessoal

    Partial Public Class PessoalService


#Region "LISTA DE PESSOAL"

        ''' <summary>
        ''' Returns the Pessoal rows whose Pk_Pessoal equals IDFuncionario, mapped the same way as
        ''' the other lists in this region. If no row matches, the result is an empty list rather
        ''' than Nothing.
        ''' </summary>
        Public Function DaListaPessoalSoUmFuncionario(ByVal IDFuncionario As Integer) As List(Of TalroZo.DALDTOs.DTOListaPessoal)

            Dim oLista As New List(Of TalroZo.DALDTOs.DTOListaPessoal)
            Dim DSLista As DataSet
            Dim CF As String
            Dim Email As String


            ' Reads the same eight columns as DaListaPessoalPorListaPK, with the id passed through
            ' the query builder's IsEqualTo instead of being written into the SQL text. The
            ' ordering by Nome only matters if more than one row shares the id.
            DSLista = DALPESSOAL.DB.Select(
               DALPESSOAL.Pessoal.Columns.Pk_Pessoal,
               DALPESSOAL.Pessoal.Columns.Numproc,
               DALPESSOAL.Pessoal.Columns.Nome,
               DALPESSOAL.Pessoal.Columns.Docente,
               DALPESSOAL.Pessoal.Columns.Cf,
               DALPESSOAL.Pessoal.Columns.Email,
               DALPESSOAL.Pessoal.Columns.Activo,
               DALPESSOAL.Pessoal.EmailInstitucionalColumn.QualifiedName).From(DALPESSOAL.Pessoal.Schema).Where(DALPESSOAL.Pessoal.Columns.Pk_Pessoal).IsEqualTo(IDFuncionario).OrderAsc(DALPESSOAL.Pessoal.Columns.Nome).ExecuteDataSet()

            ' Only the first table of the DataSet is read, because ExecuteDataSet of a single
            ' select yields one result table.
            For Each dRow As DataRow In DSLista.Tables(0).Rows

                ' CF and Email go through DataRows.Try with an empty-string default, so a null
                ' value in the database becomes "" in the DTO rather than an exception.
                CF = DataRows.Try(Of String)(dRow, "CF", "")
                Email = DataRows.Try(Of String)(dRow, "Email", "")

                ' Docente is trimmed before it reaches the DTO. The seventh constructor argument
                ' is always "" and the last one is always False in every mapping in this region.
                ' EmailInstitucional is read by the column's own name because this query uses no
                ' alias.
                oLista.Add(New DALDTOs.DTOListaPessoal(DataRows.Try(Of Integer)(dRow, "Pk_Pessoal", 0),
                                                                DataRows.Try(Of Integer)(dRow, "NumProc", 0),
                                                                DataRows.Try(Of String)(dRow, "Nome", ""),
                                                                Trim(DataRows.Try(Of String)(dRow, "Docente", "")),
                                                                CF,
                                                                Email,
                                                                "",
                                                                DataRows.Try(Of Boolean)(dRow, "Activo", False), DataRows.Try(Of String)(dRow, "EmailInstitucional", ""), False))
            Next

            Return oLista

        End Function


        ' Sé 0 não é definido o que sigifica que é ambos os tipos docente ou não docente
        Public Function DaListaPessoalPorListaPK(ByVal Lpk As List(Of Integer), ByVal TipoDocente As Integer) As List(Of TalroZo.DALDTOs.DTOListaPessoal)

            ' Builds the SELECT text first and appends the WHERE and ORDER BY clauses as raw
            ' strings, since the IN list and the optional Docente filter are composed by hand.
            Dim oLista As New List(Of TalroZo.DALDTOs.DTOListaPessoal)
            Dim DT As DataTable
            Dim CF As String
            Dim Email As String


            ' BuildSqlStatement returns only the SELECT ... FROM part. The text appended below
            ' must therefore supply every filter and the ordering.
            Dim strSql As String = DALPESSOAL.DB.Select(
                                 DALPESSOAL.Pessoal.Columns.Pk_Pessoal,
                                 DALPESSOAL.Pessoal.Columns.Numproc,
                                 DALPESSOAL.Pessoal.Columns.Nome,
                                 DALPESSOAL.Pessoal.Columns.Docente,
                                 DALPESSOAL.Pessoal.Columns.Cf,
                                 DALPESSOAL.Pessoal.Columns.Email,
                                 DALPESSOAL.Pessoal.Columns.Activo,
                                 DALPESSOAL.Pessoal.EmailInstitucionalColumn.QualifiedName).From(DALPESSOAL.Pessoal.Schema).BuildSqlStatement()

            ' GLOBAL_.UtilService.BuildIN turns Lpk into the parenthesised value list for the IN
            ' clause. The ids go into the SQL text itself, not into parameters.
            strSql &= "WHERE (" & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " IN " & GLOBAL_.UtilService.BuildIN(Lpk, "") & ") "

            ' TipoDocente 1 keeps only rows whose Docente is 'S', and 2 keeps only 'N'. Any other
            ' value, not just 0, adds no Docente filter and returns both kinds.
            If TipoDocente = 1 Then
                strSql &= "AND (" & DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & " = 'S') "
            ElseIf TipoDocente = 2 Then
                strSql &= "AND (" & DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & " = 'N') "
            End If

            ' Sorting by Nome is applied to the whole result, because all ids come back from this
            ' one query.
            strSql &= "Order BY " & DALPESSOAL.Pessoal.NomeColumn.QualifiedName & " "

            ' Runs the text on the Pessoal provider with SQL.EmptyParam, because every value, ids
            ' included, is already inlined in strSql.
            DT = SQL.Q(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, strSql, SQL.EmptyParam)


            ' Same row-to-DTO mapping as in DaListaPessoalSoUmFuncionario.
            For Each dRow As DataRow In DT.Rows

                CF = DataRows.Try(Of String)(dRow, "CF", "")
                Email = DataRows.Try(Of String)(dRow, "Email", "")

                oLista.Add(New DALDTOs.DTOListaPessoal(DataRows.Try(Of Integer)(dRow, "Pk_Pessoal", 0),
                                                                DataRows.Try(Of Integer)(dRow, "NumProc", 0),
                                                                DataRows.Try(Of String)(dRow, "Nome", ""),
                                                                Trim(DataRows.Try(Of String)(dRow, "Docente", "")),
                                                                CF,
                                                                Email,
                                                                "",
                                                                DataRows.Try(Of Boolean)(dRow, "Activo", False), DataRows.Try(Of String)(dRow, "EmailInstitucional", ""), False))
            Next

            Return oLista

        End Function


        ''' <summary>
        ''' Lists active, non-deleted staff with pending absence work, built in three stages. First
        ''' come people with a ComunicacaoFalta lacking DataAutorizacao. Next come people with a
        ''' FaltasFuncionario lacking DataDeferido. Last come people with a FaltasFuncionario
        ''' flagged RectificarRegistoFalta. Each stage is sorted by Nome on its own, so the returned
        ''' list is three name-ordered blocks appended one after another, not one sorted list.
        ''' </summary>
        Public Function DaListaPessoalParaExecutivoFaltas() As List(Of TalroZo.DALDTOs.DTOListaPessoal)

            Dim oLista As New List(Of TalroZo.DALDTOs.DTOListaPessoal)
            ' Collects the ids already placed in oLista so the second and third queries can
            ' exclude them with NotIn. It is seeded with -1 just below, so the NOT IN list always
            ' has at least one value even when the first query returns nothing.
            Dim listaPK As New List(Of Integer)
            Dim DSLista As DataSet
            Dim CF As String
            Dim Email As String

            'ADICONAR UM ELEMENTO A LISTA XD
            listaPK.Add(-1)

            ' Stage one. Every selected column is wrapped in a GroupBy aggregate, and
            ' DataAutorizacao is always null under the filter. So several unauthorised
            ' communications for the same person collapse into one row. For example, a person with
            ' three such communications yields a single entry.
            DSLista = DALPESSOAL.DB.Select(
                                New Aggregate(DALPESSOAL.Pessoal.Pk_PessoalColumn, "PK_Pessoal", AggregateFunction.GroupBy),
                                New Aggregate(DALPESSOAL.Pessoal.NumprocColumn, "NumProc", AggregateFunction.GroupBy),
                                New Aggregate(DALPESSOAL.Pessoal.NomeColumn, "Nome", AggregateFunction.GroupBy),
                                New Aggregate(DALPESSOAL.Pessoal.DocenteColumn, "Docente", AggregateFunction.GroupBy),
                                New Aggregate(DALPESSOAL.Pessoal.CfColumn, "CF", AggregateFunction.GroupBy),
                                New Aggregate(DALPESSOAL.Pessoal.EmailColumn, "Email", AggregateFunction.GroupBy),
                                New Aggregate(DALPESSOAL.Pessoal.EmailInstitucionalColumn, "EmailInstitut", AggregateFunction.GroupBy),
                                New Aggregate(DALPESSOAL.Pessoal.ActivoColumn, "Activo", AggregateFunction.GroupBy),
                                New Aggregate(DALPESSOAL.Pessoal.DeletedColumn, AggregateFunction.GroupBy),
                                New Aggregate(DALPESSOAL.ComunicacaoFalta.DataAutorizacaoColumn, AggregateFunction.GroupBy)
                                ).From(DALPESSOAL.Pessoal.Schema).
                                InnerJoin(DALPESSOAL.ComunicacaoFalta.Fk_FuncionarioColumn, DALPESSOAL.Pessoal.Pk_PessoalColumn).
                                Where(DALPESSOAL.Pessoal.Columns.Activo).IsEqualTo(1).
                                And(DALPESSOAL.Pessoal.Columns.Deleted).IsEqualTo(0).
                                And(DALPESSOAL.ComunicacaoFalta.Columns.DataAutorizacao).IsNull().
                                OrderAsc(DALPESSOAL.Pessoal.Columns.Nome).ExecuteDataSet()

            ' Each person from stage one is recorded in listaPK before being mapped, so the later
            ' stages can skip them.
            For Each dRow As DataRow In DSLista.Tables(0).Rows

                ' The id is read directly by its alias rather than through DataRows.Try.
                listaPK.Add(dRow("PK_Pessoal"))


                CF = DataRows.Try(Of String)(dRow, "CF", "")
                Email = DataRows.Try(Of String)(dRow, "Email", "")

                ' The institutional email is read under the alias "EmailInstitut" given in the
                ' aggregate above. The key here must match that alias, or DataRows.Try returns "".
                oLista.Add(New DALDTOs.DTOListaPessoal(DataRows.Try(Of Integer)(dRow, "Pk_Pessoal", 0),
                                                                DataRows.Try(Of Integer)(dRow, "NumProc", 0),
                                                                DataRows.Try(Of String)(dRow, "Nome", ""),
                                                                Trim(DataRows.Try(Of String)(dRow, "Docente", "")),
                                                                CF,
                                                                Email,
                                                                "",
                                                                DataRows.Try(Of Boolean)(dRow, "Activo", False), DataRows.Try(Of String)(dRow, "EmailInstitut", ""), False))
            Next


            ' Stage two joins FaltasFuncionario instead, keeping absence records with no
            ' DataDeferido. NotIn(listaPK) drops anyone already listed by stage one. So a person
            ' with both a pending communication and an undeferred absence appears once, from stage
            ' one.
            DSLista = DALPESSOAL.DB.Select(
                                New Aggregate(DALPESSOAL.Pessoal.Pk_PessoalColumn, "PK_Pessoal", AggregateFunction.GroupBy),
                                New Aggregate(DALPESSOAL.Pessoal.NumprocColumn, "NumProc", AggregateFunction.GroupBy),
                                New Aggregate(DALPESSOAL.Pessoal.NomeColumn, "Nome", AggregateFunction.GroupBy),
                                New Aggregate(DALPESSOAL.Pessoal.DocenteColumn, "Docente", AggregateFunction.GroupBy),
                                New Aggregate(DALPESSOAL.Pessoal.CfColumn, "CF", AggregateFunction.GroupBy),
                                New Aggregate(DALPESSOAL.Pessoal.EmailColumn, "Email", AggregateFunction.GroupBy),
                                New Aggregate(DALPESSOAL.Pessoal.EmailInstitucionalColumn, "EmailInstitut", AggregateFunction.GroupBy),
                                New Aggregate(DALPESSOAL.Pessoal.ActivoColumn, "Activo", AggregateFunction.GroupBy),
                                New Aggregate(DALPESSOAL.Pessoal.DeletedColumn, AggregateFunction.GroupBy),
                                New Aggregate(DALPESSOAL.FaltasFuncionario.DataDeferidoColumn, AggregateFunction.GroupBy)
                                ).From(DALPESSOAL.Pessoal.Schema).
                                InnerJoin(DALPESSOAL.FaltasFuncionario.Id_FuncionarioColumn, DALPESSOAL.Pessoal.Pk_PessoalColumn).
                                Where(DALPESSOAL.Pessoal.Columns.Activo).IsEqualTo(1).
                                And(DALPESSOAL.Pessoal.Columns.Deleted).IsEqualTo(0).
                                And(DALPESSOAL.FaltasFuncionario.Columns.DataDeferido).IsNull().
                                And(DALPESSOAL.FaltasFuncionario.Columns.Id_Funcionario).NotIn(listaPK).
                                OrderAsc(DALPESSOAL.Pessoal.Columns.Nome).ExecuteDataSet()

            ' Stage-two ids are also added to listaPK, so the third query excludes people from
            ' both earlier stages.
            For Each dRow As DataRow In DSLista.Tables(0).Rows

                ' After this loop, listaPK holds -1 plus every id from stages one and two.
                listaPK.Add(dRow("PK_Pessoal"))

                CF = DataRows.Try(Of String)(dRow, "CF", "")
                Email = DataRows.Try(Of String)(dRow, "Email", "")

                oLista.Add(New DALDTOs.DTOListaPessoal(DataRows.Try(Of Integer)(dRow, "Pk_Pessoal", 0),
                                                                DataRows.Try(Of Integer)(dRow, "NumProc", 0),
                                                                DataRows.Try(Of String)(dRow, "Nome", ""),
                                                                Trim(DataRows.Try(Of String)(dRow, "Docente", "")),
                                                                CF,
                                                                Email,
                                                                "",
                                                                DataRows.Try(Of Boolean)(dRow, "Activo", False), DataRows.Try(Of String)(dRow, "EmailInstitut", ""), False))
            Next


            ' Stage three keeps people with any FaltasFuncionario row where RectificarRegistoFalta
            ' is non-zero and not already listed. DataDeferido is taken with Max instead of
            ' GroupBy, so several flagged records for one person still produce a single row per
            ' person.
            DSLista = DALPESSOAL.DB.Select(
                                New Aggregate(DALPESSOAL.Pessoal.Pk_PessoalColumn, "PK_Pessoal", AggregateFunction.GroupBy),
                                New Aggregate(DALPESSOAL.Pessoal.NumprocColumn, "NumProc", AggregateFunction.GroupBy),
                                New Aggregate(DALPESSOAL.Pessoal.NomeColumn, "Nome", AggregateFunction.GroupBy),
                                New Aggregate(DALPESSOAL.Pessoal.DocenteColumn, "Docente", AggregateFunction.GroupBy),
                                New Aggregate(DALPESSOAL.Pessoal.CfColumn, "CF", AggregateFunction.GroupBy),
                                New Aggregate(DALPESSOAL.Pessoal.EmailColumn, "Email", AggregateFunction.GroupBy),
                                New Aggregate(DALPESSOAL.Pessoal.EmailInstitucionalColumn, "EmailInstitut", AggregateFunction.GroupBy),
                                New Aggregate(DALPESSOAL.Pessoal.ActivoColumn, "Activo", AggregateFunction.GroupBy),
                                New Aggregate(DALPESSOAL.Pessoal.DeletedColumn, AggregateFunction.GroupBy),
                                New Aggregate(DALPESSOAL.FaltasFuncionario.DataDeferidoColumn, AggregateFunction.Max)
                                ).From(DALPESSOAL.Pessoal.Schema).
                                InnerJoin(DALPESSOAL.FaltasFuncionario.Id_FuncionarioColumn, DALPESSOAL.Pessoal.Pk_PessoalColumn).
                                Where(DALPESSOAL.Pessoal.Columns.Activo).IsEqualTo(1).
                                And(DALPESSOAL.Pessoal.Columns.Deleted).IsEqualTo(0).
                                And(DALPESSOAL.FaltasFuncionario.Columns.RectificarRegistoFalta).IsNotEqualTo(0).
                                And(DALPESSOAL.FaltasFuncionario.Columns.Id_Funcionario).NotIn(listaPK).
                                OrderAsc(DALPESSOAL.Pessoal.Columns.Nome).ExecuteDataSet()

            ' Stage three is last, so its ids are not added to listaPK. Nothing later needs to
            ' exclude them.
            For Each dRow As DataRow In DSLista.Tables(0).Rows

                CF = DataRows.Try(Of String)(dRow, "CF", "")
                Email = DataRows.Try(Of String)(dRow, "Email", "")

                oLista.Add(New DALDTOs.DTOListaPessoal(DataRows.Try(Of Integer)(dRow, "Pk_Pessoal", 0),
                                                                DataRows.Try(Of Integer)(dRow, "NumProc", 0),
                                                                DataRows.Try(Of String)(dRow, "Nome", ""),
                                                                Trim(DataRows.Try(Of String)(dRow, "Docente", "")),
                                                                CF,
                                                                Email,
                                                                "",
                                                                DataRows.Try(Of Boolean)(dRow, "Activo", False), DataRows.Try(Of String)(dRow, "EmailInstitut", ""), False))
            Next

            ' The result holds the stage-one block, then stage two, then stage three, each ordered
            ' by Nome. If no person qualifies in any stage, it is an empty list.
            Return oLista

        End Function


        ''' <summary>
        ''' Same three-stage selection as the parameterless overload, written as SQL text with a
        ''' date window. Each stage counts only absence records whose day lies between DataInicio
        ''' and DataFim, as tested by SQLIsBetweenParam. Active staff are matched with Activo
        ''' &lt;&gt; 0 here, rather than Activo = 1.
        ''' </summary>
        Public Function DaListaPessoalParaExecutivoFaltas(ByVal DataInicio As Date, ByVal DataFim As Date) As List(Of TalroZo.DALDTOs.DTOListaPessoal)

            Dim oLista As New List(Of TalroZo.DALDTOs.DTOListaPessoal)
            Dim listaPK As New List(Of Integer)
            Dim DT As DataTable
            Dim CF As String
            Dim Email As String

            Dim strSql As String = ""
            ' An instance is needed for SQLIsBetweenParam, while BuildIN is called on the type
            ' itself.
            Dim utilService As New GLOBAL_.UtilService

            'ADICONAR UM ELEMENTO A LISTA XD
            listaPK.Add(-1)

            ' DISTINCT is prefixed to the first column and so covers the whole select list.
            ' Because only Pessoal columns are selected, a person with many matching
            ' communications still comes back once.
            strSql = DALPESSOAL.DB.Select(
                                "DISTINCT " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName,
                                DALPESSOAL.Pessoal.NumprocColumn.QualifiedName,
                                DALPESSOAL.Pessoal.NomeColumn.QualifiedName,
                                DALPESSOAL.Pessoal.DocenteColumn.QualifiedName,
                                DALPESSOAL.Pessoal.CfColumn.QualifiedName,
                                DALPESSOAL.Pessoal.EmailColumn.QualifiedName,
                                DALPESSOAL.Pessoal.Columns.Activo,
                                DALPESSOAL.Pessoal.EmailInstitucionalColumn.QualifiedName
                                ).From(DALPESSOAL.Pessoal.Schema).
                                InnerJoin(DALPESSOAL.ComunicacaoFalta.Fk_FuncionarioColumn, DALPESSOAL.Pessoal.Pk_PessoalColumn).
                                BuildSqlStatement()


            ' The date test on ComunicacaoFalta.DiaFalta uses the @DataInicio and @DataFim
            ' placeholders filled in by SQL.Q below. Stage one has no NOT IN, because listaPK
            ' holds only -1 at this point.
            strSql &= "WHERE (" & DALPESSOAL.Pessoal.ActivoColumn.QualifiedName & " <> 0) AND " &
                    "(" & DALPESSOAL.Pessoal.DeletedColumn.QualifiedName & " = 0) AND " &
                    "(" & DALPESSOAL.ComunicacaoFalta.DataAutorizacaoColumn.QualifiedName & " IS NULL) AND " & utilService.SQLIsBetweenParam(DALPESSOAL.ComunicacaoFalta.DiaFaltaColumn.QualifiedName, "@DataInicio", "@DataFim") & " "

            strSql &= "Order BY " & DALPESSOAL.Pessoal.NomeColumn.QualifiedName & " "

            ' Both dates are cut to their Date part before being bound, so any time of day on the
            ' arguments is discarded.
            DT = SQL.Q(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, strSql, SQL.Parameter(Of Date)("DataInicio,", DataInicio.Date), SQL.Parameter(Of Date)("DataFim,", DataFim.Date))

            For Each dRow As DataRow In DT.Rows

                ' Stage-one ids are stored for the NOT IN clauses of stages two and three.
                listaPK.Add(dRow("PK_Pessoal"))

                CF = DataRows.Try(Of String)(dRow, "CF", "")
                Email = DataRows.Try(Of String)(dRow, "Email", "")

                ' Unlike the parameterless overload, the email column carries no alias here, so it
                ' is read under its own name EmailInstitucional.
                oLista.Add(New DALDTOs.DTOListaPessoal(DataRows.Try(Of Integer)(dRow, "Pk_Pessoal", 0),
                                                                DataRows.Try(Of Integer)(dRow, "NumProc", 0),
                                                                DataRows.Try(Of String)(dRow, "Nome", ""),
                                                                Trim(DataRows.Try(Of String)(dRow, "Docente", "")),
                                                                CF,
                                                                Email,
                                                                "",
                                                                DataRows.Try(Of Boolean)(dRow, "Activo", False), DataRows.Try(Of String)(dRow, "EmailInstitucional", ""), False))
            Next

            ' Stage two: same select list, joined to FaltasFuncionario through Id_Funcionario.
            strSql = DALPESSOAL.DB.Select(
                                "DISTINCT " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName,
                                DALPESSOAL.Pessoal.NumprocColumn.QualifiedName,
                                DALPESSOAL.Pessoal.NomeColumn.QualifiedName,
                                DALPESSOAL.Pessoal.DocenteColumn.QualifiedName,
                                DALPESSOAL.Pessoal.CfColumn.QualifiedName,
                                DALPESSOAL.Pessoal.EmailColumn.QualifiedName,
                                DALPESSOAL.Pessoal.Columns.Activo,
                                DALPESSOAL.Pessoal.EmailInstitucionalColumn.QualifiedName
                                ).From(DALPESSOAL.Pessoal.Schema).
                                InnerJoin(DALPESSOAL.FaltasFuncionario.Id_FuncionarioColumn, DALPESSOAL.Pessoal.Pk_PessoalColumn).
                                BuildSqlStatement()


            ' NOT IN is written from listaPK through BuildIN. Because of the -1 seed, the list is
            ' never empty even when stage one found nobody. The window here applies to Data_Falta
            ' rather than DiaFalta.
            strSql &= "WHERE (" & DALPESSOAL.Pessoal.ActivoColumn.QualifiedName & " <> 0) AND " &
                    "(" & DALPESSOAL.Pessoal.DeletedColumn.QualifiedName & " = 0) AND " &
                    "(" & DALPESSOAL.FaltasFuncionario.DataDeferidoColumn.QualifiedName & " IS NULL) AND " &
                    "(" & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " NOT IN " & GLOBAL_.UtilService.BuildIN(listaPK, "") & ") AND " & utilService.SQLIsBetweenParam(DALPESSOAL.FaltasFuncionario.Data_FaltaColumn.QualifiedName, "@DataInicio", "@DataFim") & " "

            strSql &= "Order BY " & DALPESSOAL.Pessoal.NomeColumn.QualifiedName & " "

            ' Binds the same two date parameters again for this separate query.
            DT = SQL.Q(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, strSql, SQL.Parameter(Of Date)("DataInicio,", DataInicio.Date), SQL.Parameter(Of Date)("DataFim,", DataFim.Date))

            For Each dRow As DataRow In DT.Rows

                ' Stage-two ids join listaPK, so stage three can exclude people found in either
                ' earlier stage.
                listaPK.Add(dRow("PK_Pessoal"))

                CF = DataRows.Try(Of String)(dRow, "CF", "")
                Email = DataRows.Try(Of String)(dRow, "Email", "")

                oLista.Add(New DALDTOs.DTOListaPessoal(DataRows.Try(Of Integer)(dRow, "Pk_Pessoal", 0),
                                                                DataRows.Try(Of Integer)(dRow, "NumProc", 0),
                                                                DataRows.Try(Of String)(dRow, "Nome", ""),
                                                                Trim(DataRows.Try(Of String)(dRow, "Docente", "")),
                                                                CF,
                                                                Email,
                                                                "",
                                                                DataRows.Try(Of Boolean)(dRow, "Activo", False), DataRows.Try(Of String)(dRow, "EmailInstitucional", ""), False))
            Next

            ' Stage three: FaltasFuncionario rows flagged for rectification, restricted to the
            ' same date window.
            strSql = DALPESSOAL.DB.Select(
                                "DISTINCT " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName,
                                DALPESSOAL.Pessoal.NumprocColumn.QualifiedName,
                                DALPESSOAL.Pessoal.NomeColumn.QualifiedName,
                                DALPESSOAL.Pessoal.DocenteColumn.QualifiedName,
                                DALPESSOAL.Pessoal.CfColumn.QualifiedName,
                                DALPESSOAL.Pessoal.EmailColumn.QualifiedName,
                                DALPESSOAL.Pessoal.Columns.Activo,
                                DALPESSOAL.Pessoal.EmailInstitucionalColumn.QualifiedName
                                ).From(DALPESSOAL.Pessoal.Schema).
                                InnerJoin(DALPESSOAL.FaltasFuncionario.Id_FuncionarioColumn, DALPESSOAL.Pessoal.Pk_PessoalColumn).
                                BuildSqlStatement()



            ' The RectificarRegistoFalta <> 0 test replaces the DataDeferido IS NULL test of stage
            ' two. NOT IN now covers -1 and every id from stages one and two.
            strSql &= "WHERE (" & DALPESSOAL.Pessoal.ActivoColumn.QualifiedName & " <> 0) AND " &
                    "(" & DALPESSOAL.Pessoal.DeletedColumn.QualifiedName & " = 0) AND " &
                    "(" & DALPESSOAL.FaltasFuncionario.RectificarRegistoFaltaColumn.QualifiedName & " <> 0) AND " &
                    "(" & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " NOT IN " & GLOBAL_.UtilService.BuildIN(listaPK, "") & ") AND " & utilService.SQLIsBetweenParam(DALPESSOAL.FaltasFuncionario.Data_FaltaColumn.QualifiedName, "@DataInicio", "@DataFim") & " "

            strSql &= "Order BY " & DALPESSOAL.Pessoal.NomeColumn.QualifiedName & " "

            ' Runs the stage-three query with the same truncated dates.
            DT = SQL.Q(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, strSql, SQL.Parameter(Of Date)("DataInicio,", DataInicio.Date), SQL.Parameter(Of Date)("DataFim,", DataFim.Date))

            ' Stage-three ids are not added to listaPK, because no later query reads it.
            For Each dRow As DataRow In DT.Rows

                CF = DataRows.Try(Of String)(dRow, "CF", "")
                Email = DataRows.Try(Of String)(dRow, "Email", "")

                oLista.Add(New DALDTOs.DTOListaPessoal(DataRows.Try(Of Integer)(dRow, "Pk_Pessoal", 0),
                                                                DataRows.Try(Of Integer)(dRow, "NumProc", 0),
                                                                DataRows.Try(Of String)(dRow, "Nome", ""),
                                                                Trim(DataRows.Try(Of String)(dRow, "Docente", "")),
                                                                CF,
                                                                Email,
                                                                "",
                                                                DataRows.Try(Of Boolean)(dRow, "Activo", False), DataRows.Try(Of String)(dRow, "EmailInstitucional", ""), False))
            Next

            ' As in the parameterless overload, the list is three name-ordered blocks in stage
            ' order. If the window holds no matching records, it is an empty list.
            Return oLista

        End Function


#End Region


    End Class

End Namespace
