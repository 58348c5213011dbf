' Queries and maintains staff records. It lists a person's training actions and dependants,
' deletes those records and absence entries with audit logging, checks whether a person is a
' teacher and whether service periods overlap, and links or checks login users and profiles. Most
' methods build a query with the SubSonic fluent API, or as SQL text with named parameters, run it
' through DB.Select or SQL.Q, and copy row values into DTOs, with DataRows.Try supplying defaults.
' User and profile checks use a separate users connection. The methods share no instance state;
' each creates the helper services it needs.
Imports System.Data
Imports System.Data.SqlClient
Imports SubSonic
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs
Imports TalroZo.GLOBAL_
Imports TalroZo.Integracoes
Imports InovarDal
Imports InovarDal.DALPESSOAL
Imports InovarDal.SubSonicHelper.ConnString
Imports System.Drawing
Imports MilaLia.Core

Namespace Pessoal
    Partial Public Class PessoalService


#Region "RegBioAccaoFormacao"


        ''' <summary>
        ''' Returns every training action of one person, newest Ano first. For each row it makes two
        ''' more service calls, one for the attached documents and one for the hours per escalão.
        ''' The cost therefore grows with the number of rows.
        ''' </summary>
        Public Function DaListaPessoalAccaoFormacao(ByVal IDFuncionario As Integer) As List(Of DALDTOs.DTOPessoalAccaoFormacao)

            Dim Resultado As New List(Of DTOPessoalAccaoFormacao)
            Dim objServiceImagens As New ImagensService
            Dim objServiceNew As New PessoalServiceNew

            ' Filters only on the person's foreign key. A person with no training actions gets an
            ' empty list, not Nothing.
            Dim Ds As DataSet = DB.Select.From(RegBioAccaoFormacao.Schema).
                    Where(RegBioAccaoFormacao.Fk_PessoalColumn).IsEqualTo(IDFuncionario).
                OrderDesc(RegBioAccaoFormacao.Columns.Ano).ExecuteDataSet

            For Each R As DataRow In Ds.Tables(0).Rows
                ' The key defaults to 0 if the column is missing or null. The hours-by-escalão
                ' lookup further down then runs with 0.
                Dim IDPessoalAccaoFormacao As Integer = DataRows.Try(R, "PK_RegBioAccaoFormacao", 0)
                Dim LDocs As List(Of DTODocumentoPessoalAccaoFormacao) = objServiceImagens.GetDocumentosPessoalAccaoFormacao(R("PK_RegBioAccaoFormacao"))
                Dim StringInicioFormacao As String = ""
                Dim StringTermoFormacao As String = ""

                ' A null start date stays as an empty string, so the DTO never shows the 1900
                ' fallback. A stored date is formatted as zero-padded day, month and year.
                If R("InicioFormacao") IsNot DBNull.Value Then
                    StringInicioFormacao = Dates.To_ddmmyyyy_ZeroPadded(DataRows.Try(R, "InicioFormacao", #1/1/1900#))
                End If

                If R("TermoFormacao") IsNot DBNull.Value Then
                    StringTermoFormacao = Dates.To_ddmmyyyy_ZeroPadded(DataRows.Try(R, "TermoFormacao", #1/1/1900#))
                End If

                Dim LHorasEscalao As List(Of DTOPessoalAcaoFormHorasEscalao) = objServiceNew.GetPessoalAcaoFormacaoHorasEscalao(IDPessoalAccaoFormacao)

                ' Missing numeric values become 0.0, missing text becomes an empty string and
                ' missing flags become False. The DTO therefore never receives DBNull.
                Resultado.Add(New DTOPessoalAccaoFormacao(IDPessoalAccaoFormacao, _
                                                          DataRows.Try(R, "Ano", ""), _
                                                          DataRows.Try(R, "Formacao", ""), _
                                                          DataRows.Try(R, "Horas", 0.0), _
                                                          DataRows.Try(R, "Observacoes", ""), _
                                                          DataRows.Try(R, "Creditos", 0.0), _
                                                          LDocs, _
                                                          DataRows.Try(R, "InstituicaoFormacao", ""), _
                                                          StringInicioFormacao, _
                                                          StringTermoFormacao, _
                                                          DataRows.Try(R, "Classificacao", ""), _
                                                          DataRows.Try(R, "CumpreArtigo_8", False), _
                                                          DataRows.Try(R, "CumpreArtigo_9", False), _
                                                          DataRows.Try(R, "HorasPorUtilizar", 0.0), _
                                                          DataRows.Try(R, "OrigemRegistoIGEFE", False), _
                                                          LHorasEscalao))
            Next

            Return Resultado

        End Function

        ''' <summary>
        ''' Writes an audit entry describing the training action and then deletes it by key. The
        ''' entry is written only when the key is nonzero and a stored record was found.
        ''' </summary>
        Public Sub ApagaPessoalAccaoFormacao(PK_PessoalAccaoFormacao As Integer, FKPessoal As Integer, UtilizadorLOG As String)

            ' The Integer key is used as a condition, so any nonzero key counts as true and 0
            ' skips the logging block.
            If PK_PessoalAccaoFormacao Then
                Dim objServiceNew As New PessoalServiceNew

                Dim objRec As New RegBioAccaoFormacao(PK_PessoalAccaoFormacao)

                If Not objRec.IsNew Then
                    ' The log text joins Ano, Formacao and Horas and is cut to 255 characters by
                    ' Left. Long training names are therefore truncated in the log, not rejected.
                    Dim ValoresLOG As String = Left("Ano: " & objRec.Ano & "; " & _
                                                    "Formação: " & objRec.Formacao & "; " & _
                                                    "Horas: " & objRec.Horas & "", 255)

                    objServiceNew.SaveAlteracaoIdentificacao(FKPessoal, "AÇÃO FORMAÇÃO", ValoresLOG, "Apagou", UtilizadorLOG)
                End If
            End If

            ' The delete call comes after the logging block and runs whether or not that block
            ' ran.
            RegBioAccaoFormacao.Delete(PK_PessoalAccaoFormacao)
        End Sub

#End Region
#Region "Descendente"

        ''' <summary>
        ''' Lists a person's dependants ordered by name and computes each one's current age from the
        ''' birth date.
        ''' </summary>
        Public Function DaListaPessoalDescendentes(ByVal IDFuncionario As Integer) As List(Of DALDTOs.DTOPessoalDescendentes)

            Dim ServiceUtil As New UtilService
            Dim Resultado As New List(Of DTOPessoalDescendentes)


            Dim Ds As DataSet = DB.Select.From(PessoalDescendente.Schema).
                Where(PessoalDescendente.Columns.Fk_Pessoal).IsEqualTo(IDFuncionario).
                OrderAsc(PessoalDescendente.Columns.NomeDescendente).ExecuteDataSet

            For Each R As DataRow In Ds.Tables(0).Rows

                Dim DataNascimento As String = ""
                Dim AbonoFamilia As Boolean = False
                Dim Deficiente As Boolean = False
                Dim idade As Integer = 0

                ' The birth date is held as a string so that a null value can be an empty string.
                ' Non-null values go through the default date-to-string conversion of the current
                ' culture.
                If R("DataNascimento") IsNot DBNull.Value Then
                    DataNascimento = R("DataNascimento")
                End If

                If R("AbonoFamilia") IsNot DBNull.Value Then
                    AbonoFamilia = R("AbonoFamilia")
                End If

                If R("Deficiente") IsNot DBNull.Value Then
                    Deficiente = R("Deficiente")
                End If

                ' The age stays 0 when there is no birth date. Otherwise the string is turned back
                ' into a date with CDate, and the age is worked out against today. For example,
                ' born 10/05/2015 and checked on 09/05/2025 gives whatever
                ' UtilService.CalculaIdade returns for those two dates.
                If DataNascimento <> "" Then
                    idade = ServiceUtil.CalculaIdade(CDate(DataNascimento).Date, Date.Now.Date)
                End If

                Resultado.Add(New DTOPessoalDescendentes(DataRows.Try(R, "PK_PessoalDescendentes", 0), _
                                                  DataRows.Try(R, "FK_Pessoal", 0), _
                                                          DataRows.Try(R, "NomeDescendente", ""), _
                                                 DataRows.Try(R, "Sexo", ""), _
                                                        DataNascimento, _
                                                        idade, _
                                                  AbonoFamilia, _
                                                  Deficiente))
            Next

            Return Resultado

        End Function

        ''' <summary>
        ''' Deletes the dependant directly by key, with no audit log, unlike the other delete
        ''' methods here.
        ''' </summary>
        Public Sub ApagaPessoalDescendentes(PK_PessoalDescendente As Integer)

            PessoalDescendente.Delete(PK_PessoalDescendente)
        End Sub


#End Region


        ''' <summary>
        ''' Finds the staff record linked to a login user. If none is linked, it tries to match one
        ''' by identification number and links it. It returns Nothing for user 0, and otherwise a
        ''' DTO whose staff key is 0 when no match exists.
        ''' </summary>
        Public Function VerificaUtilizadorJaAssociado(ByVal IDUtilizador As Integer, ByVal Login As String, ByVal LogUtilizadorIP As String) As DALDTOs.DTOUtilizadorPrograma

            Dim Resultado As DTOUtilizadorPrograma = Nothing
            If IDUtilizador = 0 Then Return Resultado

            ' Considers only records not flagged as deleted, newest CreatedOn first. When several
            ' records point to the same user, the most recently created one wins.
            Dim Ds As DataSet = DB.Select(DALPESSOAL.Pessoal.Columns.Pk_Pessoal,
                           DALPESSOAL.Pessoal.Columns.Nome).From(DALPESSOAL.Pessoal.Schema).
                Where(DALPESSOAL.Pessoal.Columns.Fk_TabelaUtilizadores).IsEqualTo(IDUtilizador).
                    And(DALPESSOAL.Pessoal.Columns.Deleted).IsEqualTo(0).
                    OrderDesc(DALPESSOAL.Pessoal.Columns.CreatedOn).ExecuteDataSet

            ' The fallback compares NumeroIdentificacao with Login through LIKE. Login is passed
            ' as the pattern itself, so any wildcard characters in it act as wildcards.
            If Ds.Tables(0).Rows.Count = 0 Then
                'Verifica no caso do num fiscal foi atualizado no Galmelio

                Dim Ds1 As DataSet = DB.Select(DALPESSOAL.Pessoal.Columns.Pk_Pessoal,
                           DALPESSOAL.Pessoal.Columns.Nome).From(DALPESSOAL.Pessoal.Schema).
                                Where(DALPESSOAL.Pessoal.Columns.NumeroIdentificacao).Like(Login).
                                And(DALPESSOAL.Pessoal.Columns.Deleted).IsEqualTo(0).
                                ExecuteDataSet

                If Ds1.Tables(0).Rows.Count <> 0 Then
                    ' Links the first matching record by writing the user key into it and saving.
                    ' Later calls for this user therefore succeed on the first query.
                    Dim objRec As New DALPESSOAL.Pessoal(CInt(Ds1.Tables(0).Rows(0).Item("PK_Pessoal")))
                    objRec.Fk_TabelaUtilizadores = IDUtilizador
                    objRec.Save(LogUtilizadorIP)

                    Resultado = New DTOUtilizadorPrograma(IDUtilizador, Ds1.Tables(0).Rows(0).Item("Nome"), Login, Ds1.Tables(0).Rows(0).Item("PK_Pessoal"))
                Else
                    Resultado = New DTOUtilizadorPrograma(IDUtilizador, "", Login, 0)
                End If

            Else
                Resultado = New DTOUtilizadorPrograma(IDUtilizador, Ds.Tables(0).Rows(0).Item("Nome"), Login, Ds.Tables(0).Rows(0).Item("PK_Pessoal"))
            End If

            Return Resultado

        End Function

        ''' <summary>
        ''' A person counts as a teacher only when the trimmed Docente field is exactly "S". For a
        ''' key with no stored record, the result depends on what the unsaved record holds.
        ''' </summary>
        Public Function VerificaEDocente(IDFuncionario As Integer) As Boolean
            Dim objRec As New DALPESSOAL.Pessoal(IDFuncionario)

            If Trim(objRec.Docente) = "S" Then
                Return True
            End If

            Return False

        End Function

        Public Function VerificaEDocente(LPKSPessoal As List(Of Integer)) As List(Of Integer)
            ' Returns at once for an empty list. This avoids building an IN clause with no values,
            ' which SQL Server rejects.
            If LPKSPessoal.Count = 0 Then Return New List(Of Integer)

            ' Returns the keys from the input that belong to teachers, without duplicates. Keys
            ' with no matching record are simply left out.
            Dim Ds As DataSet = DB.Select(DALPESSOAL.Pessoal.Columns.Pk_Pessoal).From(DALPESSOAL.Pessoal.Schema) _
                .Where(DALPESSOAL.Pessoal.Columns.Pk_Pessoal).In(LPKSPessoal) _
                .And(DALPESSOAL.Pessoal.Columns.Docente).IsEqualTo("S").ExecuteDataSet

            Return DataTables.Distinct(Ds.Tables(0), "PK_Pessoal").ToList
        End Function

        'Verifica se as datas dos periodos de tempo de serviço  estão em sobreposição
        Public Function VerificaDatasTempoServicoValidas(IDPessoalTempoLectivo As Integer, IDFuncionario As Integer, DataInicio As Date, DataFim As Date) As Boolean

            Dim ServiceUtil As New UtilService
            Dim StSql As String = ""
            ' SubSonic supplies only the SELECT and FROM text. The filters are added as raw SQL so
            ' that named parameters and the UtilService date comparison helpers can be used.
            StSql = DB.Select(PessoalTempoServico.Columns.Escola).From(PessoalTempoServico.Schema).BuildSqlStatement

            StSql += "WHERE (" & PessoalTempoServico.Fk_PessoalColumn.QualifiedName & " = @IDFuncionario) "
            ' The period being edited is not compared with itself.
            StSql += "AND (" & PessoalTempoServico.Pk_PessoalTempoServicoColumn.QualifiedName & " <> @IDPessoalTempoLectivo) "
            ' A stored period overlaps when it starts by DataFim and ends on or after DataInicio
            ' (one with no end date counts as ending on its start date).
            StSql += "AND (" & ServiceUtil.SQLDateLessOrEqual(PessoalTempoServico.DataInicioColumn.QualifiedName, "DataFim") & ") "
            ' Example: a stored period from 10/01/2020 with no end date, checked against
            ' 05/01/2020 to 15/01/2020. Its start is on or before 15/01, and its end, taken as
            ' 10/01, is on or after 05/01. It overlaps, so the method returns False.
            StSql += "AND (" & ServiceUtil.SQLDateGreaterOrEqual("ISNULL(" & PessoalTempoServico.DataFimColumn.QualifiedName & ", " & PessoalTempoServico.DataInicioColumn.QualifiedName & ")", "DataInicio") & ") "
            ' Grouping by Escola combined with COUNT(Escola) leaves out rows whose Escola is null,
            ' because COUNT skips null values.
            StSql += "GROUP BY " & PessoalTempoServico.Columns.Escola & " "
            ' Any one overlapping period with a school is a conflict.
            StSql += "HAVING (COUNT(" & PessoalTempoServico.Columns.Escola & ") > 0) "

            Dim Dt As DataTable = SQL.Q(SubsonicProviderHelpers.Pessoal, StSql, SQL.Parameter("IDFuncionario", IDFuncionario), SQL.Parameter("IDPessoalTempoLectivo", IDPessoalTempoLectivo), SQL.Parameter("DataInicio", DataInicio.Date), SQL.Parameter("DataFim", DataFim.Date))

            If Dt.Rows.Count = 0 Then
                Return True
            Else
                ' A returned row whose school value is null is still treated as no conflict.
                If Dt.Rows(0)(0) Is DBNull.Value Then
                    Return True
                Else
                    Return False
                End If
            End If

        End Function

        ''' <summary>
        ''' Lists the non-additional escalões, in ascending escalão order, of the group rows whose
        ''' IDCategoria equals the argument. Each DTO gets 0 as its first value and two empty
        ''' strings. Null column values are passed into the constructor as they are.
        ''' </summary>
        Public Function DaListaEscaloesPeloGrupoEscalao(IDGrupoEscalao As Integer) As List(Of DTOEscaloesPessoal)
            Dim Resultado As New List(Of DTOEscaloesPessoal)

            Dim Ds As DataSet = DB.Select(Escalo.Columns.Pk_Escaloes, _
                                          Escalo.Columns.Escalao, _
                                           Escalo.Columns.Anos, _
                                          Escalo.Columns.Indice, _
                                          Escalo.Columns.Vencimento, _
                                          Escalo.Columns.PosicaoRemuneratoria) _
                .From(Escalo.Schema) _
                .InnerJoin(GrupoEscalao.Pk_GrupoEscalaoColumn, Escalo.IDGrupoEscalaoColumn) _
                .Where(GrupoEscalao.Columns.IDCategoria).IsEqualTo(IDGrupoEscalao) _
                .And(Escalo.Columns.Adicional).IsEqualTo(0) _
                .OrderAsc(Escalo.Columns.Escalao).ExecuteDataSet

            For Each R As DataRow In Ds.Tables(0).Rows
                Resultado.Add(New DTOEscaloesPessoal(0, R("PK_Escaloes"), R("Escalao"), R("Anos"), R("Indice"), R("Vencimento"), "", "", R("PosicaoRemuneratoria")))
            Next

            Return Resultado
        End Function

        ''' <summary>
        ''' Returns a fixed list of seven link identifiers. A new list is built on each call, so
        ''' callers may change it freely.
        ''' </summary>
        Public Function GetListaVinculosContratado() As List(Of Integer)
            Dim Result As New List(Of Integer)
            Result.Add(3)
            Result.Add(4)
            Result.Add(5)
            Result.Add(6)
            Result.Add(7)
            Result.Add(12)
            Result.Add(13)

            Return Result
        End Function

        ''' <summary>
        ''' Returns a fixed list of eight category identifiers. A new list is built on each call.
        ''' </summary>
        Public Function DaListaIDCategoriaDocentesContratados() As List(Of Integer)
            Dim Result As New List(Of Integer)

            Result.Add(259) 'A2
            Result.Add(260) '-1
            Result.Add(265) 'A3
            Result.Add(266) '-2
            Result.Add(271) 'Assistente Mestre
            Result.Add(272) '-3
            Result.Add(279) 'Coordenador Contratado
            Result.Add(280) '-Coordenador Contratado

            Return Result
        End Function

        ''' <summary>
        ''' Returns a fixed list of fourteen category identifiers. The last six carry no label.
        ''' </summary>
        Public Function DaListaIDCategoriaDocentesQuadro() As List(Of Integer)
            Dim Result As New List(Of Integer)

            Result.Add(180) 'A2E
            Result.Add(181) '-1E
            Result.Add(261) 'A3C
            Result.Add(262) '-2C
            Result.Add(267) 'Assistente Mestre Quadro
            Result.Add(268) '-3Q
            Result.Add(275) 'Coordenador Quadro
            Result.Add(276) '-Coordenador Quadro
            Result.Add(281)
            Result.Add(282)

            Result.Add(283)
            Result.Add(284)
            Result.Add(285)
            Result.Add(286)

            Return Result
        End Function


        ''' <summary>
        ''' Returns a fixed list of eight category identifiers.
        ''' </summary>
        Public Function DaListaIDCategoriaDocentesQZP() As List(Of Integer)
            Dim Result As New List(Of Integer)

            Result.Add(182) 'A2IG
            Result.Add(183) '-1IG
            Result.Add(263) 'A3R de Contratado
            Result.Add(264) '-2R de Contratado
            Result.Add(269) 'Assistente QZP de Mestre
            Result.Add(270) '-Assist.QZP Mestre
            Result.Add(277) 'Coordenador QZP
            Result.Add(278) '-Coordenador QZP

            Return Result
        End Function

        ''' <summary>
        ''' Returns a fixed list of eight category identifiers, added in two groups of four.
        ''' </summary>
        Public Function DaListaIDCategoriaDocentesQuadroAgrup() As List(Of Integer)
            Dim Result As New List(Of Integer)

            Result.Add(348) 'Professor Titular de Contratado
            Result.Add(349) '-Professor Titular de Contratado
            Result.Add(354) 'Professor Titular Colaborador de Contratado
            Result.Add(355) '-Professor Titular Colaborador de Contratado

            Result.Add(350) 'Professor Adjunto 
            Result.Add(351) '-Professor Adjunto
            Result.Add(352) 'Professor Adjunto Com Agregação 
            Result.Add(353) '-Professor Adjunto Com Agregação


            Return Result
        End Function

        ''' <summary>
        ''' Returns an empty string when no category exists with this key, and otherwise its stored
        ''' name.
        ''' </summary>
        Public Function DaNomeCategoriaProfissional(IDCategoria As Integer) As String
            Dim RecCateg As New CategoriaProfissional(IDCategoria)

            If RecCateg.IsNew Then Return ""

            Return RecCateg.Categoria

        End Function

        ''' <summary>
        ''' Returns one academic qualification name for a person, or an empty string for key 0 or
        ''' when the person has none. The Docente flag decides which end of the CodFormacao order is
        ''' picked.
        ''' </summary>
        Public Function DaUltimaHabilitacao(IDPessoal As Integer) As String
            If IDPessoal = 0 Then Return ""

            Dim objRec As New DALPESSOAL.Pessoal(IDPessoal)

            Dim StSql As String = "SELECT " + Me_FormacaoAcademica.FormacaoAcademicaColumn.QualifiedName + " "
            StSql &= "From " & Tables.PessoalHabilitaco & " "
            StSql &= "Inner Join " & Tables.Me_FormacaoAcademica & " ON " & Me_FormacaoAcademica.Pk_FormacaoAcademicaColumn.QualifiedName & " = " & _
                                        " " & PessoalHabilitaco.HabilitacaoColumn.QualifiedName & " "
            StSql &= "Where (" & PessoalHabilitaco.Fk_PessoalColumn.QualifiedName & " =  @IDPessoal) "

            ' Teachers get the row with the highest CodFormacao and everyone else the lowest. For
            ' example, with codes 2 and 5 a teacher gets the code-5 qualification and anyone else
            ' the code-2 one.
            If Trim(objRec.Docente) = "S" Then
                StSql &= "Order BY " + Me_FormacaoAcademica.CodFormacaoColumn.QualifiedName + " DESC "
            Else
                StSql &= "Order BY " + Me_FormacaoAcademica.CodFormacaoColumn.QualifiedName + " "
            End If

            ' This query runs on the BdItem.Valores connection, not on the staff provider used by
            ' the other staff queries.
            Dim Dt As DataTable = SQL.Q(MilaLia.Core.[Shared].BdItem.Valores, StSql, SQL.Parameter("IDPessoal", IDPessoal))
            If Dt.Rows.Count = 0 Then Return ""

            Return DataRows.Try(Dt.Rows(0), "FormacaoAcademica", "")
        End Function

#Region "PessoalTempoServicoFalta"

        ''' <summary>
        ''' Assigns the given service-period key to every absence DTO and then saves each one. The
        ''' caller's DTO objects are changed in place.
        ''' </summary>
        Public Sub GravaPessoalTempoServicoFalta(ByVal IDTempoServico As Integer, ListaFaltas As List(Of DTOPessoalTempoServFaltas), LogUtilizadorIP As String)

            For Each R As DTOPessoalTempoServFaltas In ListaFaltas
                R.FK_PessoalTempoServico = IDTempoServico
                GravaPessoalTempoServicoFalta(R, LogUtilizadorIP)
            Next

        End Sub

        ''' <summary>
        ''' Loads the absence record by the DTO key, copies the DTO fields into it and saves it. It
        ''' returns the record key as read after Save, so the caller learns the key of the stored
        ''' row.
        ''' </summary>
        Public Function GravaPessoalTempoServicoFalta(ByVal R As DTOPessoalTempoServFaltas, LogUtilizadorIP As String) As Integer
            Dim objRec As New PessoalTempoServicoFalta(R.PK_PessoalTempoServFaltas)

            objRec.Fk_PessoalTempoServico = R.FK_PessoalTempoServico
            objRec.Fk_Falta = R.FK_Falta

            objRec.Dias = R.Dias_Falta
            objRec.Tempos = R.Tempos_Falta

            objRec.DescontarDias = R.Descontar_Dias
            objRec.DescontarTempos = R.Descontar_Tempos

            objRec.Save(LogUtilizadorIP)

            Return objRec.Pk_PessoalTempoServicoFaltas

        End Function

        ''' <summary>
        ''' Writes an audit log entry for one absence record and then deletes it. A key of 0 does
        ''' nothing.
        ''' </summary>
        Public Sub ApagaPessoalTempoServicoFalta(IDTempoServicoFalta As Integer, UtilizadorLOG As String)
            If IDTempoServicoFalta = 0 Then Exit Sub

            Dim objRec As New PessoalTempoServicoFalta(IDTempoServicoFalta)

            Dim Dias As Integer = 0
            Dim Tempos As Double = 0
            Dim DescDias As Integer = 0
            Dim DescTempos As Double = 0

            ' Null fields appear as 0 in the log text, so the log line is always complete.
            If objRec.DiasHasValue Then Dias = objRec.Dias
            If objRec.TemposHasValue Then Tempos = objRec.Tempos
            If objRec.DescontarDiasHasValue Then DescDias = objRec.DescontarDias
            If objRec.DescontarTemposHasValue Then DescTempos = objRec.DescontarTempos

            Dim ServiceGerais As New TabelasGeraisService

            Dim ValoresLOG As String = "Apagou PK:'" & IDTempoServicoFalta & "', FKTempoServico:'" & objRec.Fk_PessoalTempoServico & "', FKFalta:'" & objRec.Fk_Falta & "', Dias:'" & Dias & "', Tempos:'" & Tempos & "', DescDias:'" & DescDias & "', DescTempos:'" & DescTempos & "'"

            ' The log entry is filed under the current year. It is written before the delete, so
            ' the record's values are still readable.
            ServiceGerais.SaveRegistoLOG(Date.Now.Year, "APAGOU TEMPO SERVICO FALTAS", ValoresLOG, Nothing, UtilizadorLOG)

            PessoalTempoServicoFalta.Delete(IDTempoServicoFalta)

        End Sub

#End Region

        ''' <summary>
        ''' Returns the NumID of every teacher record in the identification database, without
        ''' removing duplicates.
        ''' </summary>
        Public Function DaListaBIDocentesJaExistentes() As List(Of String)
            Dim Resultado As New List(Of String)


            ' The column is aliased to NumID so that the row lookup by that name below always
            ' finds it.
            Dim Ds As DataSet = DALIDENT.DB.Select(DALIDENT.Professor.Columns.NumID & " NumID").From(DALIDENT.Professor.Schema).ExecuteDataSet

            For Each R As DataRow In Ds.Tables(0).Rows
                Resultado.Add(R("NumID"))
            Next

            Return Resultado
        End Function

        ''' <summary>
        ''' True when the user is in the given profile. It runs the same check as
        ''' CheckUtilizadorDoPerfil, against the users connection.
        ''' </summary>
        Public Function VerificaUtilizadorDoPerfil(IDUtilizador As Integer, IDPerfil As Integer) As Boolean

            Dim StSql As String = ""
            Dim ServiceUtil As New UtilService

            ' GROUP BY on the key yields at most one row per matching record, so the test only
            ' needs to ask whether any row came back.
            StSql = "SELECT PK_UtilizadorNoPerfil FROM UtilizadorNoPerfil " & _
                    "WHERE (FK_Utilizador = @IDUtilizador) " & _
                    "AND (FK_PerfilDaAplicacao = @IDPerfil) " & _
                    "GROUP BY PK_UtilizadorNoPerfil"

            Dim dt As DataTable = SQL.Q(SubsonicProviderHelpers.BuildConnectionUtilizadores, StSql, SQL.Parameter("IDUtilizador", IDUtilizador), SQL.Parameter("IDPerfil", IDPerfil))

            Return dt.Rows.Count > 0

        End Function

        ''' <summary>
        ''' True when the user has at least one row in NomesUtilizadores.
        ''' </summary>
        Public Function CheckUtilizadorCriadoManual(IDUtilizador As Integer) As Boolean
            Dim StSql As String = ""
            Dim ServiceUtil As New UtilService

            StSql = "SELECT FK_Utilizador "
            StSql += "FROM NomesUtilizadores "
            StSql += "WHERE (FK_Utilizador = @IDUtilizador ) "
            StSql += "GROUP BY FK_Utilizador"

            Dim Dt As DataTable = SQL.Q(SubsonicProviderHelpers.BuildConnectionUtilizadores, StSql, SQL.Parameter("IDUtilizador", IDUtilizador))

            Return Dt.Rows.Count > 0
        End Function

        ''' <summary>
        ''' True when a user row with this key exists in the users database.
        ''' </summary>
        Public Function CheckPkUtilizadorExiste(IDUtilizador As Integer) As Boolean
            Dim StSql As String = ""
            Dim ServiceUtil As New UtilService

            StSql = "SELECT PK_Utilizador "
            StSql += "FROM Utilizador "
            StSql += "WHERE (PK_Utilizador = @IDUtilizador) "
            StSql += "GROUP BY PK_Utilizador"

            Dim Dt As DataTable = SQL.Q(SubsonicProviderHelpers.BuildConnectionUtilizadores, StSql, SQL.Parameter("IDUtilizador", IDUtilizador))

            Return Dt.Rows.Count > 0

        End Function

        ''' <summary>
        ''' True when the user is in at least one profile that belongs to the given application.
        ''' </summary>
        Public Function CheckUtilizadorDaAplicacao(IDUtilizador As Integer, IDAplicacao As Integer) As Boolean
            Dim StSql As String = ""
            Dim ServiceUtil As New UtilService

            StSql = "SELECT PerfilDaAplicacao.PK_PerfilDaAplicacao "
            StSql += "FROM PerfilDaAplicacao INNER JOIN "
            StSql += "UtilizadorNoPerfil ON PerfilDaAplicacao.PK_PerfilDaAplicacao = UtilizadorNoPerfil.FK_PerfilDaAplicacao "
            StSql += "WHERE (PerfilDaAplicacao.FK_Aplicacao = @IDAplicacao) AND (UtilizadorNoPerfil.FK_Utilizador = @IDUtilizador) "
            StSql += "GROUP BY PerfilDaAplicacao.PK_PerfilDaAplicacao"

            Dim Dt As DataTable = SQL.Q(SubsonicProviderHelpers.BuildConnectionUtilizadores, StSql, SQL.Parameter("IDUtilizador", IDUtilizador), SQL.Parameter("IDAplicacao", IDAplicacao))

            Return Dt.Rows.Count > 0

        End Function

        ''' <summary>
        ''' True when the user is in the given profile, with the same query as
        ''' VerificaUtilizadorDoPerfil.
        ''' </summary>
        Public Function CheckUtilizadorDoPerfil(IDUtilizador As Integer, IDPerfil As Integer) As Boolean
            Dim StSql As String = ""
            Dim ServiceUtil As New UtilService

            StSql = "SELECT PK_UtilizadorNoPerfil "
            StSql += "FROM UtilizadorNoPerfil "
            StSql += "WHERE (FK_PerfilDaAplicacao = @IDPerfil) AND (FK_Utilizador = @IDUtilizador) "
            StSql += "GROUP BY PK_UtilizadorNoPerfil"

            Dim Dt As DataTable = SQL.Q(SubsonicProviderHelpers.BuildConnectionUtilizadores, StSql, SQL.Parameter("IDUtilizador", IDUtilizador), SQL.Parameter("IDPerfil", IDPerfil))

            Return Dt.Rows.Count > 0

        End Function

        ''' <summary>
        ''' Returns the key of the application profile whose name equals NomePerfil, or 0 when none
        ''' exists. If several profiles share the name, the first row returned is used, and the
        ''' query gives no order.
        ''' </summary>
        Public Function getPKPerfilDaAplicacao(IDAplicacao As Integer, NomePerfil As String) As Integer
            Dim StSql As String = ""
            Dim ServiceUtil As New UtilService

            StSql = "SELECT PerfilDaAplicacao.PK_PerfilDaAplicacao "
            StSql += "FROM PerfilDaAplicacao "
            StSql += "WHERE (PerfilDaAplicacao.FK_Aplicacao = @IDAplicacao) AND (PerfilDaAplicacao.Nome = @NomePerfil) "
            StSql += "GROUP BY PerfilDaAplicacao.PK_PerfilDaAplicacao"

            Dim Dt As DataTable = SQL.Q(SubsonicProviderHelpers.BuildConnectionUtilizadores, StSql, SQL.Parameter("IDAplicacao", IDAplicacao), SQL.Parameter("NomePerfil", NomePerfil))

            If Dt.Rows.Count <> 0 Then
                If Not Dt.Rows(0)(0) Is DBNull.Value Then
                    Return Dt.Rows(0)(0)
                End If
            End If

            Return 0

        End Function

    End Class

End Namespace
