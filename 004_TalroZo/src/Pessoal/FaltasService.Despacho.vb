' Serves the dispatch of staff absences, reading and writing the Pessoal database through SubSonic
' query builders, the DAL record classes and the Q helper. GetFaltasFuncionarioPorAutorizar lists
' absence communications that are still unauthorised and have not yet become absence records.
' DaRegistosFaltasFuncionarioMesmoGrupo lists the undecided records that share a record's group.
' DespachaListaFaltas stores a decision or a rectification on chosen records and stamps
' DataDeferido, which removes them from that group listing. DaGrupoRegsitoFaltasPelaComunicacao
' chooses the group number for records created from a communication, so records from grouped
' communications end up in one group.
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions
Imports System.Data.SqlClient
Imports MilaLia.Core
Imports MilaLia.Core.SQL
Imports TalroZo.DALDTOs
Imports InovarDal.SubSonicHelper
Imports InovarDal
Imports i9
Imports TalroZo.DALDTOs.Pessoal

Namespace Pessoal
    Partial Public Class FaltasService

        ''' <summary>
        ''' Returns absence communications that still await authorisation and have no linked absence
        ''' record. Teachers' communications are chosen by a day of absence between dataInicio and
        ''' DataFim, and staff communications by the calendar year AnoCivil. Both sets are read in
        ''' one UNION query and mapped to DTOs.
        ''' </summary>
        Public Function GetFaltasFuncionarioPorAutorizar(ByVal dataInicio As Date, ByVal DataFim As Date, ByVal AnoCivil As Integer) As List(Of DTORegistoFaltasFuncionario)

            Dim lista As New List(Of DTORegistoFaltasFuncionario)

            Dim IDFuncionario As String = "-1"
            ' SQLIsBetweenParam is given the parameter names "dataInicio" and "DataFim", which
            ' must match the names of the parameters passed to Q further down.
            Dim SVC = New GLOBAL_.UtilService()

            ' Faltas a prestar entre duas datas (Professores)
            Dim [select] As String = DALPESSOAL.DB.Select(DALPESSOAL.ComunicacaoFalta.Columns.Pk_ComunicacaoFaltas _
                                                , DALPESSOAL.Tables.ComunicacaoFalta + "." + DALPESSOAL.ComunicacaoFalta.Columns.DiaFalta + " AS Data_Falta" _
                                                , DALPESSOAL.ComunicacaoFalta.Columns.Tempos _
                                                , DALPESSOAL.ComunicacaoFalta.Columns.SegFaltaDia _
                                                , DALPESSOAL.ComunicacaoFalta.Columns.Horas _
                                                , DALPESSOAL.ComunicacaoFalta.Columns.MeioDia _
                                                , DALPESSOAL.Falta.Columns.Pk_Falta _
                                                , DALPESSOAL.Falta.Columns.Letra _
                                                , DALPESSOAL.Falta.Columns.Descr _
                                                , DALPESSOAL.ComunicacaoFalta.Columns.MotivoFalta _
                                                , DALPESSOAL.ComunicacaoFalta.Columns.CreatedOn _
                                                , DALPESSOAL.ComunicacaoFalta.Columns.DataAutorizacao _
                                                , DALPESSOAL.ComunicacaoFalta.Columns.Autorizacao _
                                                , DALPESSOAL.ComunicacaoFalta.Columns.ObservacoesAutorizacao _
                                                , DALPESSOAL.D_ClassificacaoFaltum.AbreviaturaColumn.QualifiedName _
                                                , DALPESSOAL.D_ClassificacaoFaltum.DescricaoColumn.QualifiedName _
                                                , DALPESSOAL.Pessoal.NumprocColumn.QualifiedName _
                                                , DALPESSOAL.Pessoal.NomeColumn.QualifiedName _
                                                , DALPESSOAL.Pessoal.DocenteColumn.QualifiedName _
                                                , DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName _
                                                , DALPESSOAL.ComunicacaoFalta.EntregouPlanoColumn.QualifiedName) _
                                        .From(DALPESSOAL.ComunicacaoFalta.Schema) _
                                        .LeftOuterJoin(DALPESSOAL.Falta.Pk_FaltaColumn, DALPESSOAL.ComunicacaoFalta.IDFaltaColumn) _
                                        .LeftOuterJoin(DALPESSOAL.D_ClassificacaoFaltum.Pk_ClassificacaoFaltaColumn, DALPESSOAL.ComunicacaoFalta.Fk_ClassificacaoFaltaColumn) _
                                        .InnerJoin(DALPESSOAL.Pessoal.Pk_PessoalColumn, DALPESSOAL.ComunicacaoFalta.Fk_FuncionarioColumn).BuildSqlStatement()

            ' Teacher branch: rows with no authorisation date, Docente = 'S' and a day of absence
            ' inside the range. The NOT IN subquery drops communications already linked, with a
            ' non-zero key, from an absence record whose own date lies in the same range. A link
            ' from a record dated outside the range does not exclude the communication.
            Dim selectProfessores As String = [select] _
                                            & "WHERE (" + DALPESSOAL.ComunicacaoFalta.DataAutorizacaoColumn.QualifiedName + " IS NULL) AND (" + DALPESSOAL.Pessoal.DocenteColumn.QualifiedName + " = 'S') AND (" + SVC.SQLIsBetweenParam(DALPESSOAL.ComunicacaoFalta.DiaFaltaColumn.QualifiedName, "dataInicio", "DataFim") + ") " _
                                            & "AND (" + DALPESSOAL.ComunicacaoFalta.Pk_ComunicacaoFaltasColumn.QualifiedName + " NOT IN (SELECT " + DALPESSOAL.FaltasFuncionario.Fk_ComunicacaoFaltaColumn.QualifiedName + " FROM " + DALPESSOAL.Tables.FaltasFuncionario + " WHERE (" + SVC.SQLIsBetweenParam(DALPESSOAL.FaltasFuncionario.Data_FaltaColumn.QualifiedName, "dataInicio", "DataFim") + ") AND (" + DALPESSOAL.FaltasFuncionario.Fk_ComunicacaoFaltaColumn.QualifiedName + " <> 0))) "

            'Faltas a prestar entre duas datas (Funcionários)
            Dim selectFuncionarios As String = DALPESSOAL.DB.Select(DALPESSOAL.ComunicacaoFalta.Columns.Pk_ComunicacaoFaltas _
                                                , DALPESSOAL.Tables.ComunicacaoFalta + "." + DALPESSOAL.ComunicacaoFalta.Columns.DiaFalta + " AS Data_Falta" _
                                                , DALPESSOAL.ComunicacaoFalta.Columns.Tempos _
                                                , DALPESSOAL.ComunicacaoFalta.Columns.SegFaltaDia _
                                                , DALPESSOAL.ComunicacaoFalta.Columns.Horas _
                                                , DALPESSOAL.ComunicacaoFalta.Columns.MeioDia _
                                                , DALPESSOAL.Falta.Columns.Pk_Falta _
                                                , DALPESSOAL.Falta.Columns.Letra _
                                                , DALPESSOAL.Falta.Columns.Descr _
                                                , DALPESSOAL.ComunicacaoFalta.Columns.MotivoFalta _
                                                , DALPESSOAL.ComunicacaoFalta.Columns.CreatedOn _
                                                , DALPESSOAL.ComunicacaoFalta.Columns.DataAutorizacao _
                                                , DALPESSOAL.ComunicacaoFalta.Columns.Autorizacao _
                                                , DALPESSOAL.ComunicacaoFalta.Columns.ObservacoesAutorizacao _
                                                , DALPESSOAL.D_ClassificacaoFaltum.AbreviaturaColumn.QualifiedName _
                                                , DALPESSOAL.D_ClassificacaoFaltum.DescricaoColumn.QualifiedName _
                                                , DALPESSOAL.Pessoal.NumprocColumn.QualifiedName _
                                                , DALPESSOAL.Pessoal.NomeColumn.QualifiedName _
                                                , DALPESSOAL.Pessoal.DocenteColumn.QualifiedName _
                                                , DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName _
                                                , DALPESSOAL.ComunicacaoFalta.EntregouPlanoColumn.QualifiedName) _
                                        .From(DALPESSOAL.ComunicacaoFalta.Schema) _
                                        .LeftOuterJoin(DALPESSOAL.Falta.Pk_FaltaColumn, DALPESSOAL.ComunicacaoFalta.IDFaltaColumn) _
                                        .LeftOuterJoin(DALPESSOAL.D_ClassificacaoFaltum.Pk_ClassificacaoFaltaColumn, DALPESSOAL.ComunicacaoFalta.Fk_ClassificacaoFaltaColumn) _
                                        .InnerJoin(DALPESSOAL.Pessoal.Pk_PessoalColumn, DALPESSOAL.ComunicacaoFalta.Fk_FuncionarioColumn).BuildSqlStatement()

            ' Staff branch: same columns and joins as the teacher branch, but with Docente = 'N'.
            ' Both the communication and the linked-record subquery are filtered by YEAR() =
            ' @AnoCivil, so the date range plays no part here. An unauthorised communication from
            ' any month of that year is kept.
            selectFuncionarios = selectFuncionarios _
                                               & "WHERE (" + DALPESSOAL.ComunicacaoFalta.DataAutorizacaoColumn.QualifiedName + " IS NULL) AND (" + DALPESSOAL.Pessoal.DocenteColumn.QualifiedName + " = 'N') AND (YEAR(" + DALPESSOAL.ComunicacaoFalta.DiaFaltaColumn.QualifiedName + ") = @AnoCivil) " _
                                               & "AND (" + DALPESSOAL.ComunicacaoFalta.Pk_ComunicacaoFaltasColumn.QualifiedName + " NOT IN (SELECT " + DALPESSOAL.FaltasFuncionario.Fk_ComunicacaoFaltaColumn.QualifiedName + " FROM " + DALPESSOAL.Tables.FaltasFuncionario + " WHERE (YEAR(" + DALPESSOAL.FaltasFuncionario.Data_FaltaColumn.QualifiedName + ") = @AnoCivil) AND (" + DALPESSOAL.FaltasFuncionario.Fk_ComunicacaoFaltaColumn.QualifiedName + " <> 0))) "

            ' Written after the second SELECT, this ORDER BY applies to the whole UNION result:
            ' latest day first, then name ascending. The list is sorted again in .NET afterwards.
            selectFuncionarios = selectFuncionarios _
                                               & "ORDER BY " + DALPESSOAL.ComunicacaoFalta.Columns.DiaFalta + " DESC, " + DALPESSOAL.Pessoal.NomeColumn.QualifiedName + " ASC "

            'SELECT Completo
            Dim selectFinal As String = selectProfessores & " UNION " & selectFuncionarios

            ' Both branches run in one call that carries all three parameters, and each branch
            ' reads only its own: the date pair or the year. .Date drops any time part of the
            ' arguments. UNION also removes exact duplicate rows, though the Docente filters
            ' already keep the two branches apart.
            Dim tblRegistos As DataTable = Q(ConnString.SubsonicProviderHelpers.Pessoal, selectFinal, Parameter(Of DateTime)("dataInicio", dataInicio.Date), Parameter(Of DateTime)("DataFim", DataFim.Date), Parameter(Of Integer)("AnoCivil", AnoCivil))


            ' Each row becomes one DTO. Nullable columns are read either with DataRows.Try and a
            ' default or with an explicit DBNull check.
            For Each rowR As DataRow In tblRegistos.Rows

                ' A null day falls back to the date given in the call before formatting, so
                ' DiaFalta is never empty. Data_Falta below, built from the same column, stays
                ' empty on null.
                Dim DiaFalta As String = Dates.To_ddmmyyyy_ZeroPadded(DataRows.Try(rowR, "Data_Falta", New Date(1900, 1, 1)))

                ' These start empty and remain empty when their source column is null.
                Dim Data_Falta As String = ""
                Dim CreatedOn As String = ""
                Dim Pedido_Em As String = ""
                Dim Autorizacao As String = ""
                Dim Observacao As String = ""

                If rowR.Item("Data_Falta") IsNot DBNull.Value Then Data_Falta = Dates.To_ddmmyyyy_ZeroPadded(CType(rowR.Item("Data_Falta"), Date))
                ' The request date shown as Pedido_Em is the communication's CreatedOn.
                If rowR.Item("CreatedOn") IsNot DBNull.Value Then Pedido_Em = Dates.To_ddmmyyyy_ZeroPadded(CType(rowR.Item("CreatedOn"), Date))

                If rowR.Item("Autorizacao") IsNot DBNull.Value Then Autorizacao = CType(rowR.Item("Autorizacao"), String)

                If rowR.Item("ObservacoesAutorizacao") IsNot DBNull.Value Then Observacao = CType(rowR.Item("ObservacoesAutorizacao"), String)

                ' Both pkPessoal and the last constructor argument read PK_Pessoal with a default
                ' of 0.
                Dim pkPessoal = DataRows.Try(rowR, "PK_Pessoal", 0)
                Dim EntregouPlano = DataRows.Try(Of Boolean)(rowR, "EntregouPlano", False)
                ' The first argument is 0 because these rows come only from communications, which
                ' the NOT IN filters ensure have no linked absence record. Several other arguments
                ' are fixed values (False, empty strings, "--") because the query supplies no
                ' columns for them.
                lista.Add(New DTORegistoFaltasFuncionario(0,
                                                          DataRows.Try(rowR, "NumProc", 0),
                                                          DataRows.Try(Of String)(rowR, "Docente", ""),
                                                          DataRows.Try(Of String)(rowR, "Nome", ""),
                                                          DiaFalta,
                                                          DataRows.Try(rowR, "Tempos", 0),
                                                          False, EntregouPlano,
                                                          DataRows.Try(Of Boolean)(rowR, "SegFaltaDia", False),
                                                          False,
                                                          "", "", "",
                                                          False,
                                                          DataRows.Try(Of Boolean)(rowR, "MeioDia", False),
                                                          DataRows.Try(rowR, "Horas", 0),
                                                          pkPessoal, "", "", "", "",
                                                          DataRows.Try(Of String)(rowR, "MotivoFalta", ""),
                                                          DataRows.Try(rowR, "PK_ComunicacaoFaltas", 0),
                                                          Pedido_Em, Data_Falta, CreatedOn,
                                                          Autorizacao, Observacao, False,
                                                          "--",
                                                          False,
                                                          DataRows.Try(Of String)(rowR, "Abreviatura", "--"),
                                                          DataRows.Try(Of String)(rowR, "Descricao", "--"),
                                                          False,
                                                          DataRows.Try(rowR, "PK_Pessoal", 0)))
            Next

            ' ComparadorDTORegistoFaltasFuncionario sets the final order and replaces the SQL
            ' ordering. List.Sort is not stable, so rows that the comparer treats as equal may
            ' change their relative order.
            lista.Sort(New ComparadorDTORegistoFaltasFuncionario())

            Return lista

        End Function

        ''' <summary>
        ''' Dá registos Faltas de Funcionarios que fazem parte do mesmo grupo
        ''' </summary>
        ''' <param name="IDFaltaFuncionario">ID Registo falta funcionário</param>
        ''' <returns></returns>
        Public Function DaRegistosFaltasFuncionarioMesmoGrupo(ByVal IDFaltaFuncionario As Integer) As List(Of DTORegistoFaltasFuncionario)

            ' Reads every record in the same group as IDFaltaFuncionario that has no DataDeferido
            ' yet. This includes the given record itself while it is still undecided.
            Dim GlobalSVC = New GLOBAL_.UtilService()

            Dim listaRegistoFaltasFuncionarioMesmoGrupo As New List(Of DTORegistoFaltasFuncionario)

            ' The record is loaded only to get its GrupoRegistoFalta, which becomes the
            ' @GrupoRegistoFalta parameter.
            Dim objFFunc As New DALPESSOAL.FaltasFuncionario(IDFaltaFuncionario)
            ' All joins are left outer, so a record with no web justification, convention,
            ' communication or salary month still appears, with DBNull in those columns.
            ' Id_Funcionario is aliased PK_Pessoal so the DTO can read it by that name.
            Dim [select] As String = DALPESSOAL.DB.Select(DALPESSOAL.FaltasFuncionario.Columns.Pk_FaltaFuncionario _
                                            , DALPESSOAL.Tables.FaltasFuncionario + "." + DALPESSOAL.FaltasFuncionario.Columns.Data_Falta + " AS Data_Falta" _
                                            , DALPESSOAL.Tables.FaltasFuncionario + "." + DALPESSOAL.FaltasFuncionario.Columns.Tempo _
                                            , DALPESSOAL.Tables.FaltasFuncionario + "." + DALPESSOAL.FaltasFuncionario.Columns.FaltaSegDia _
                                            , DALPESSOAL.Tables.FaltasFuncionario + "." + DALPESSOAL.FaltasFuncionario.Columns.Horas _
                                            , DALPESSOAL.Tables.FaltasFuncionario + "." + DALPESSOAL.FaltasFuncionario.Columns.MeioDia _
                                            , DALPESSOAL.Falta.Columns.Pk_Falta _
                                            , DALPESSOAL.Falta.Columns.Letra _
                                            , DALPESSOAL.Falta.Columns.Descr _
                                            , DALPESSOAL.ConvencaoMedico.Columns.Pk_Convencao _
                                            , DALPESSOAL.ConvencaoMedico.Columns.Tipo _
                                            , DALPESSOAL.Tables.ConvencaoMedico + "." + DALPESSOAL.ConvencaoMedico.Columns.Convencao + " AS Convencao " _
                                            , DALPESSOAL.Tables.JustificacoesWeb + "." + DALPESSOAL.JustificacoesWeb.Columns.NumConvencao _
                                            , DALPESSOAL.Tables.JustificacoesWeb + "." + DALPESSOAL.JustificacoesWeb.Columns.CedulaMedico _
                                            , DALPESSOAL.Tables.FaltasFuncionario + "." + DALPESSOAL.FaltasFuncionario.Columns.MotivoFalta _
                                            , DALPESSOAL.FaltasFuncionario.Columns.Fk_ComunicacaoFalta _
                                            , DALPESSOAL.Tables.ComunicacaoFalta + "." + DALPESSOAL.ComunicacaoFalta.Columns.CreatedOn _
                                            , DALPESSOAL.Tables.ComunicacaoFalta + "." + DALPESSOAL.ComunicacaoFalta.Columns.DiaFalta _
                                            , DALPESSOAL.ComunicacaoFalta.Columns.DataAutorizacao _
                                            , DALPESSOAL.ComunicacaoFalta.Columns.Autorizacao _
                                            , DALPESSOAL.ComunicacaoFalta.Columns.ObservacoesAutorizacao _
                                            , DALPESSOAL.FaltasFuncionario.Columns.Deferido _
                                            , DALPESSOAL.FaltasFuncionario.Columns.RectificarRegistoFalta _
                                            , DALPESSOAL.FaltasFuncionario.Columns.Fk_Vencimento _
                                            , DALPESSOAL.Vencimento.Columns.Mes _
                                            , DALPESSOAL.FaltasFuncionario.Columns.FaltaComponenteLetiva _
                                            , DALPESSOAL.FaltasFuncionario.Id_FuncionarioColumn.QualifiedName + " AS PK_Pessoal ") _
                                    .From(DALPESSOAL.FaltasFuncionario.Schema) _
                                    .LeftOuterJoin(DALPESSOAL.JustificacoesWeb.Id_FaltaFuncionarioColumn, DALPESSOAL.FaltasFuncionario.Pk_FaltaFuncionarioColumn) _
                                    .LeftOuterJoin(DALPESSOAL.Falta.Pk_FaltaColumn, DALPESSOAL.FaltasFuncionario.Id_FaltaColumn) _
                                    .LeftOuterJoin(DALPESSOAL.ConvencaoMedico.Pk_ConvencaoColumn, DALPESSOAL.JustificacoesWeb.ConvencaoColumn) _
                                    .LeftOuterJoin(DALPESSOAL.ComunicacaoFalta.Pk_ComunicacaoFaltasColumn, DALPESSOAL.FaltasFuncionario.Fk_ComunicacaoFaltaColumn) _
                                    .LeftOuterJoin(DALPESSOAL.Vencimento.Pk_VencimentoColumn, DALPESSOAL.FaltasFuncionario.Fk_VencimentoColumn).BuildSqlStatement()

            ' Records already decided by DespachaListaFaltas carry a DataDeferido, so this filter
            ' leaves them out.
            [select] = [select] _
                        & "WHERE (" + DALPESSOAL.Tables.FaltasFuncionario + "." + DALPESSOAL.FaltasFuncionario.Columns.GrupoRegistoFalta + " = @GrupoRegistoFalta) AND (" + DALPESSOAL.Tables.FaltasFuncionario + "." + DALPESSOAL.FaltasFuncionario.Columns.DataDeferido + " IS NULL) "

            [select] = [select] _
                       & "ORDER BY " + DALPESSOAL.FaltasFuncionario.Columns.Data_Falta + " "

            Dim rows As DataTable = Q(ConnString.SubsonicProviderHelpers.Pessoal, [select], Parameter(Of Integer)("GrupoRegistoFalta", objFFunc.GrupoRegistoFalta))

            For Each row As DataRow In rows.Rows

                ' The time part is cut off and the Date is converted implicitly to String, so this
                ' text follows the current culture. The other dates in the loop go through
                ' To_ddmmyyyy_ZeroPadded instead.
                Dim Data_Falta As String = CType(row.Item("Data_Falta"), Date).Date

                Dim IDConvencao As Integer = 0
                Dim TipoConvencao As String = ""
                Dim Convencao As String = ""
                Dim NumConvencao As String = ""
                Dim CedulaMedico As String = ""

                ' A null FaltaComponenteLetiva is read as False.
                Dim FaltaComponenteLetiva = GlobalSVC.TryGetValue(Of Boolean)(row.Item("FaltaComponenteLetiva"), False)

                ' deferido is False both for a null and for a stored false; only a stored true
                ' sets it.
                Dim deferido As Boolean
                If row.Item("Deferido") IsNot DBNull.Value Then
                    If CType(row.Item("Deferido"), Boolean) Then deferido = True
                End If

                ' The convention and justification texts are read only when the convention join
                ' found a row. Otherwise the ID stays 0 and the texts stay empty.
                If row.Item("PK_Convencao") IsNot DBNull.Value Then
                    IDConvencao = CType(row.Item("PK_Convencao"), Integer)
                    TipoConvencao = CType(row.Item("Tipo"), String)
                    Convencao = CType(row.Item("Convencao"), String)
                    NumConvencao = CType(row.Item("NumConvencao"), String)
                    CedulaMedico = CType(row.Item("CedulaMedico"), String)
                End If


                Dim DiaFalta As String = ""
                Dim CreatedOn As String = ""
                Dim DataAutorizacao As String = ""
                Dim Autorizacao As String = ""
                Dim Observacoes As String = ""

                Dim rectificar As Boolean = False
                ' nome_mes keeps "--" unless the salary link below says otherwise.
                Dim nome_mes As String = "--"

                If row.Item("DiaFalta") IsNot DBNull.Value Then DiaFalta = Dates.To_ddmmyyyy_ZeroPadded(CType(row.Item("DiaFalta"), Date))
                If row.Item("CreatedOn") IsNot DBNull.Value Then CreatedOn = Dates.To_ddmmyyyy_ZeroPadded(CType(row.Item("CreatedOn"), Date))

                If row.Item("DataAutorizacao") IsNot DBNull.Value Then DataAutorizacao = Dates.To_ddmmyyyy_ZeroPadded(CType(row.Item("DataAutorizacao"), Date))

                If row.Item("Autorizacao") IsNot DBNull.Value Then Autorizacao = CType(row.Item("Autorizacao"), String)

                If row.Item("ObservacoesAutorizacao") IsNot DBNull.Value Then Observacoes = CType(row.Item("ObservacoesAutorizacao"), String)

                If row.Item("RectificarRegistoFalta") IsNot DBNull.Value Then rectificar = CType(row.Item("RectificarRegistoFalta"), Boolean)

                ' Month label rules: a null or 0 FK_Vencimento keeps "--", and a negative value
                ' gives "N/A". A positive value with a non-null Mes gives DaNomeMes(Mes, True);
                ' for example, FK_Vencimento 15 with Mes 3 gives the name for month 3. A positive
                ' value whose joined Mes is null keeps "--".
                If row.Item("FK_Vencimento") IsNot DBNull.Value Then
                    If CType(row.Item("FK_Vencimento"), Integer) <> 0 Then
                        ' In this single-line form the Else holds a nested If, so Mes is only
                        ' checked when FK_Vencimento is positive.
                        If CType(row.Item("FK_Vencimento"), Integer) < 0 Then nome_mes = "N/A" Else If row.Item("Mes") IsNot DBNull.Value Then nome_mes = GlobalSVC.DaNomeMes(CType(row.Item("Mes"), Integer), True)
                    End If
                End If

                ' These default to 0 or empty when the Falta join found no absence type.
                Dim PkFalta As Integer = 0
                Dim Tempo As Integer = 0
                Dim Horas As Integer = 0
                Dim Letra As String = ""
                Dim Descr As String = ""

                If row.Item("PK_Falta") IsNot DBNull.Value Then PkFalta = CType(row.Item("PK_Falta"), Integer)
                If row.Item("Tempo") IsNot DBNull.Value Then Tempo = CType(row.Item("Tempo"), Integer)
                If row.Item("Horas") IsNot DBNull.Value Then Horas = CType(row.Item("Horas"), Integer)
                If row.Item("Letra") IsNot DBNull.Value Then Letra = CType(row.Item("Letra"), String)
                If row.Item("Descr") IsNot DBNull.Value Then Descr = CType(row.Item("Descr"), String)

                ' FaltaSegDia, MeioDia, MotivoFalta and FK_ComunicacaoFalta are cast without a
                ' DBNull check. A null in any of them raises InvalidCastException and ends the
                ' whole call.
                listaRegistoFaltasFuncionarioMesmoGrupo.Add(New DTORegistoFaltasFuncionario(CType(row.Item("PK_FaltaFuncionario"), Integer),
                                                         PkFalta, Letra, Descr, Data_Falta, Tempo, False, False,
                                                         CType(row.Item("FaltaSegDia"), Boolean),
                                                         deferido, "", "", "", False,
                                                         CType(row.Item("MeioDia"), Boolean),
                                                         Horas, IDConvencao, TipoConvencao, Convencao, NumConvencao,
                                                         CedulaMedico, CType(row.Item("MotivoFalta"), String),
                                                         CType(row.Item("FK_ComunicacaoFalta"), Integer),
                                                         CreatedOn, DiaFalta, DataAutorizacao,
                                                         Autorizacao, Observacoes, rectificar,
                                                         nome_mes, FaltaComponenteLetiva, "", "", False,
                                                         DataRows.Try(row, "PK_Pessoal", 0)))
            Next

            ' Sorted with the same comparer as the pending list, so the SQL ORDER BY on Data_Falta
            ' only sets the order in which rows are read.
            listaRegistoFaltasFuncionarioMesmoGrupo.Sort(New ComparadorDTORegistoFaltasFuncionario())
            Return listaRegistoFaltasFuncionarioMesmoGrupo
        End Function

        ''' <summary>
        ''' Despacha uma lista de Faltas
        ''' </summary>
        ''' <param name="ListaIDFaltaFunc">Lista de ID de Faltas</param>
        ''' <param name="Deferido">Deferir ou Indeferir</param>
        ''' <param name="Observacoes">Observações</param>
        ''' <remarks></remarks>
        Public Sub DespachaListaFaltas(ByVal ListaIDFaltaFunc As List(Of Integer), ByVal Deferido As Boolean, ByVal Observacoes As String, ByVal RectificarFaltas As Boolean, LogUtilizadorIP As String)

            ' Each ID is loaded, changed and saved separately, in list order. An empty list does
            ' nothing, and a repeated ID is simply saved twice with the same values.
            For i As Integer = 0 To ListaIDFaltaFunc.Count - 1

                Dim objFFunc As New DALPESSOAL.FaltasFuncionario(ListaIDFaltaFunc(i))
                ' Rectification clears any decision: Deferido is marked as having no value and the
                ' Deferido argument is ignored. Otherwise the decision is stored and any earlier
                ' rectification flag is cleared.
                If RectificarFaltas Then
                    objFFunc.RectificarRegistoFalta = True
                    objFFunc.DeferidoHasValue = False
                Else
                    objFFunc.RectificarRegistoFalta = False
                    objFFunc.Deferido = Deferido
                End If
                ' Both paths stamp today's date. That stamp is what removes the record from
                ' DaRegistosFaltasFuncionarioMesmoGrupo, which lists only records with a null
                ' DataDeferido.
                objFFunc.DataDeferido = Date.Now.Date
                ' Observations are cut to their first 500 characters; a 620-character text keeps
                ' characters 1 to 500.
                objFFunc.InformServicos = Left(Observacoes, 500)

                ' LogUtilizadorIP goes to Save with each record.
                objFFunc.Save(LogUtilizadorIP)
            Next

        End Sub

        ''' <summary>
        ''' Dá um Grupo registo Faltas pela comunicação
        ''' </summary>
        ''' <param name="IDComunicacao">ID comunicação</param>
        ''' <returns></returns>
        Public Function DaGrupoRegsitoFaltasPelaComunicacao(ByVal IDComunicacao As Integer) As Integer

            ' The communication is loaded only to read its GrupoComunicacao.
            Dim Comunicacao As New DALPESSOAL.ComunicacaoFalta(IDComunicacao)

            ' 0 means the communication belongs to no group, so a new group number is made from
            ' DaUltimoGrupoRegistoFalta plus one.
            If Comunicacao.GrupoComunicacao = 0 Then

                Return DaUltimoGrupoRegistoFalta() + 1

            Else

                ' Finds absence records created from any communication that shares this
                ' GrupoComunicacao and reads their GrupoRegistoFalta. Example: communications 10
                ' and 11 both have GrupoComunicacao 7, and records from 10 already use group 42;
                ' called for 11, this returns 42.
                Dim Tbl As DataSet = DALPESSOAL.DB.Select(DALPESSOAL.FaltasFuncionario.Columns.GrupoRegistoFalta).From(DALPESSOAL.FaltasFuncionario.Schema).InnerJoin(DALPESSOAL.ComunicacaoFalta.Pk_ComunicacaoFaltasColumn, DALPESSOAL.FaltasFuncionario.Fk_ComunicacaoFaltaColumn).Where(DALPESSOAL.ComunicacaoFalta.Columns.GrupoComunicacao).IsEqualTo(Comunicacao.GrupoComunicacao).ExecuteDataSet()

                ' No communication in the group has produced a record yet, so a new group number
                ' is started.
                If Tbl.Tables(0).Rows.Count = 0 Then Return DaUltimoGrupoRegistoFalta() + 1

                ' A null group on the first row also leads to a new group number.
                If Tbl.Tables(0).Rows(0).Item(0) Is DBNull.Value Then Return DaUltimoGrupoRegistoFalta() + 1

                ' With no ORDER BY, the value comes from whichever matching row is returned first.
                ' If records of the group hold different numbers, that row decides.
                Return CType(Tbl.Tables(0).Rows(0).Item(0), Integer)

            End If

        End Function

        ''' <summary>
        ''' Verifica se já existe uma falta com a Descrição passada por parametro
        ''' </summary>
        ''' <param name="IDFalta">ID falta</param>
        ''' <param name="Falta">Descrição falta</param>
        ''' <returns></returns>
        Public Function VerificaJaExisteDescricaoFalta(ByVal IDFalta As Integer, ByVal Falta As String) As Boolean

            ' Pk_Falta <> IDFalta leaves out the absence type being edited, so it never clashes
            ' with its own description. The text is matched with LIKE, so % or _ inside it act as
            ' wildcards; without them the match is plain equality under the column's collation.
            Dim Tbl As DataSet = DALPESSOAL.DB.Select(DALPESSOAL.Falta.Columns.Pk_Falta).From(DALPESSOAL.Falta.Schema).Where(DALPESSOAL.Falta.Columns.Pk_Falta).IsNotEqualTo(IDFalta).And(DALPESSOAL.Falta.Columns.Descr).Like(Falta).ExecuteDataSet()
            ' Any row returned means another absence type already uses this description.
            If Tbl.Tables(0).Rows.Count = 0 Then
                Return False
            Else
                If Tbl.Tables(0).Rows(0).Item(0) Is DBNull.Value Then Return False
                Return True
            End If

        End Function

        ''' <summary>
        ''' Verifica se já existe uma falta com a Letra passada por parametro
        ''' </summary>
        ''' <param name="IDFalta">ID falta</param>
        ''' <param name="Letra">Letra falta</param>
        ''' <returns></returns>
        Public Function VerificaJaExisteLetraFalta(ByVal IDFalta As Integer, ByVal Letra As String) As Boolean

            ' Same check as for the description, applied to Letra: the type being edited is
            ' excluded and matching goes through LIKE.
            Dim Tbl As DataSet = DALPESSOAL.DB.Select(DALPESSOAL.Falta.Columns.Pk_Falta).From(DALPESSOAL.Falta.Schema).Where(DALPESSOAL.Falta.Columns.Pk_Falta).IsNotEqualTo(IDFalta).And(DALPESSOAL.Falta.Columns.Letra).Like(Letra).ExecuteDataSet()
            If Tbl.Tables(0).Rows.Count = 0 Then
                Return False
            Else
                If Tbl.Tables(0).Rows(0).Item(0) Is DBNull.Value Then Return False
                Return True
            End If

        End Function

        ''' <summary>
        ''' Dá o ultimo codigo falta
        ''' </summary>
        ''' <returns>ID ultimo codigo falta</returns>
        Public Function DaUltimoCodigoFalta() As Integer

            ' Stays 0 when no letter yields a number, including when the table is empty.
            Dim ultimonr As Integer = 0

            ' The NOT IN below uses this list to leave the records with keys 1, 3 and 63 out of
            ' the scan.
            Dim lista As New List(Of Integer)
            lista.Add(1)
            lista.Add(3)
            lista.Add(63)

            Dim Tbl As DataSet = DALPESSOAL.DB.Select(DALPESSOAL.Falta.Columns.Letra).From(DALPESSOAL.Falta.Schema).Where(DALPESSOAL.Falta.Columns.Pk_Falta).NotIn(lista).ExecuteDataSet()

            For Each row As DataRow In Tbl.Tables(0).Rows

                ' Drops the first character and keeps the rest: "F12" gives "12", while "FJ" gives
                ' "J", which is not numeric and is skipped. Passing the full length to Mid works
                ' because Mid stops at the end of the string.
                Dim nr As String = Mid(CType(row.Item("Letra"), String), 2, Len(row.Item("Letra")))
                ' The highest numeric suffix wins; for letters F3, F12 and F7 the result is 12.
                If IsNumeric(nr) Then
                    If CType(nr, Integer) > ultimonr Then ultimonr = CType(nr, Integer)
                End If

            Next

            Return ultimonr

        End Function

        ''' <summary>
        ''' Grava Faltas para descontar no tempo de serviço
        ''' </summary>
        ''' <param name="Lista">Objecto faltas a descontar tempo servico</param>
        ''' <param name="LogUtilizadorIP">Utilizador</param>
        Public Sub GravaFaltaDescontoTempoServico(ByVal Lista As DTOFaltaDescontoTempoServ, ByVal LogUtilizadorIP As String)

            ' The record is loaded by the DTO's PK_FaltaDescontoTempoServico. Each of its eight
            ' fields is then overwritten from the DTO before saving.
            Dim FDTS As New DALPESSOAL.FaltasDescontaTempoServico(Lista.PK_FaltaDescontoTempoServico)
            FDTS.Fk_Falta = Lista.FK_Falta
            FDTS.Antig30Mais = Lista.Antig_30Mais
            FDTS.AntigTotal = Lista.Antig_Total
            FDTS.Prog30Mais = Lista.Prog_30Mais
            FDTS.ProgTotal = Lista.Prog_Total
            FDTS.Conc30Mais = Lista.Conc_30Mais
            FDTS.ConcTotal = Lista.Conc_Total
            FDTS.AposentTotal = Lista.Apos_Total
            ' Save receives LogUtilizadorIP together with the changes.
            FDTS.Save(LogUtilizadorIP)

        End Sub

    End Class

End Namespace
