' Builds in-memory DataTables for printed staff maps. Each method first defines its own column
' layout. It then queries staff data with a fluent query builder, sometimes adding hand-written
' WHERE/ORDER BY text with named parameters. Finally it copies each result row into the table,
' turning DBNull into empty or zero defaults and formatting the text columns. The methods share no
' state, can be called in any order and return tables whose rows have all been accepted.
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.GLOBAL_
Imports InovarDal
Imports InovarDal.DALPESSOAL

Namespace Pessoal

    Public Class ImpressoesService

        ''' <summary>
        ''' Lists teaching staff who have a service-time record for the school year built from
        ''' AnoCivil. The list can be limited to one school and is ordered by name. Each person's
        ''' process number is packed into the Nome column.
        ''' </summary>
        Public Function ImprimirMapa001(FKEscolaExerce As Integer, AnoCivil As Integer) As DataTable

            Dim Mapa As DataTable = New DataTable
            Dim US As New UtilService

            Mapa.Columns.Add("Nome", GetType(String))
            Mapa.Columns.Add("Cod_Grupo", GetType(String))
            Mapa.Columns.Add("Categ_Profissional", GetType(String))
            Mapa.Columns.Add("Indice_Vencimento", GetType(String))
            Mapa.Columns.Add("Ident_Fiscal", GetType(String))
            Mapa.Columns.Add("FKPessoal", GetType(Integer))
            Mapa.AcceptChanges()

            ' Builds the school-year text matched against the AnoDescricao column: the civil year,
            ' a slash and the two-digit next year. Because of the Mod 100, a year ending in 99
            ' gives the suffix "00".
            Dim AnoDescricao As String = AnoCivil & "/" & ((AnoCivil + 1) Mod 100).ToString("00")


            ' The "DISTINCT " prefix on the first column makes the whole SELECT distinct. This
            ' collapses the repeated rows that the inner join to service-time records produces
            ' when a person has several records. The left join keeps people with no professional
            ' category, whose Sigla then comes back as DBNull.
            Dim query = DB.Select("DISTINCT " & DALPESSOAL.Pessoal.Columns.Pk_Pessoal, _
                                  DALPESSOAL.Pessoal.Columns.Numproc, _
                                  DALPESSOAL.Pessoal.Columns.Nome, _
                                  DALPESSOAL.Pessoal.Columns.Gr, _
                                  CategoriaProfissional.Columns.Sigla, _
                                  DALPESSOAL.Pessoal.Columns.Indice, _
                                  DALPESSOAL.Pessoal.Columns.Cf).From(DALPESSOAL.Pessoal.Schema) _
                         .InnerJoin(PessoalTempoServico.Fk_PessoalColumn, DALPESSOAL.Pessoal.Pk_PessoalColumn) _
                         .LeftOuterJoin(CategoriaProfissional.Pk_CategoriaProfissionalColumn, DALPESSOAL.Pessoal.Id_CategoriaColumn)

            Dim strSQL As String
            strSQL = query.BuildSqlStatement

            ' The WHERE clause is appended as text after BuildSqlStatement so that the year can be
            ' bound as the @AnoDescricao parameter in SQL.Q rather than concatenated.
            strSQL &= "Where (" & DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & " = 'S') AND (" & DALPESSOAL.Pessoal.Columns.Deleted & " = 0) AND (" & PessoalTempoServico.Columns.AnoDescricao & " = @AnoDescricao) "

            ' A value of 0 means every school, so the school condition is added only for non-zero
            ' values. The @FKEscolaExerce parameter is still passed to SQL.Q in both cases.
            If FKEscolaExerce <> 0 Then
                strSQL &= "AND (" & DALGESTREC.Pessoal.EscolaColumn.QualifiedName & " = @FKEscolaExerce) "
            End If

            strSQL &= "ORDER BY " & DALPESSOAL.Pessoal.Columns.Nome

            Dim ds As New DataSet
            ' SQL.Q returns a single DataTable. It is placed in a DataSet so the loop below reads
            ' it as ds.Tables(0).
            ds.Tables.Add(
                SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, strSQL,
                      SQL.Parameter("FKEscolaExerce", FKEscolaExerce),
                      SQL.Parameter("AnoDescricao", AnoDescricao)
                ))

            For Each r As DataRow In ds.Tables(0).Rows

                Dim GR As String = ""
                Dim Sigla As String = ""
                Dim Indice As String = ""
                Dim CF As String = ""
                Dim NomeComNP As String = ""
                Dim NumProc As String = ""

                ' Each nullable column is copied only when not DBNull, so missing values end up as
                ' empty strings in Mapa.
                If r("Numproc") IsNot DBNull.Value Then
                    NumProc = CStr(r("Numproc"))
                End If

                ' Nome is stored as "process#name", for example process 123 gives "123#<name>". A
                ' null process number gives "#<name>". A null name leaves the whole field empty
                ' even when the process number is known.
                If r("Nome") IsNot DBNull.Value Then
                    NomeComNP = NumProc & "#" & CStr(r("Nome"))
                End If

                If r("GR") IsNot DBNull.Value Then
                    GR = CStr(r("GR"))
                End If
                ' The lookup r("SIGLA") reaches the "Sigla" column because DataRow name lookups
                ' ignore case when no two columns differ only by case.
                If r("Sigla") IsNot DBNull.Value Then
                    Sigla = CStr(r("SIGLA"))
                End If
                If r("Indice") IsNot DBNull.Value Then
                    Indice = CStr(r("Indice"))
                End If
                If r("CF") IsNot DBNull.Value Then
                    CF = CStr(r("CF"))
                End If

                ' The values are added positionally, so their order must match the six columns
                ' declared above. FKPessoal falls back to the default 0 given to DataRows.Try.
                Mapa.Rows.Add(
                    NomeComNP, GR, Sigla, Indice, CF, DataRows.Try(r, "Pk_Pessoal", 0)
                )

                ' AcceptChanges after each row marks it Unchanged, so the caller receives a table
                ' with no pending Added rows.
                Mapa.AcceptChanges()

            Next

            Return Mapa

        End Function


        ''' <summary>
        ''' Lists teaching staff with a service-time record for AnoLetivo whose link is one of the
        ''' contract links returned by PessoalService.GetListaVinculosContratado. It returns name,
        ''' group code, access abbreviation and salary index, ordered by name.
        ''' </summary>
        Public Function ImprimirMapa002(AnoLetivo As Integer) As DataTable

            Dim Mapa As DataTable = New DataTable
            Dim US As New UtilService
            Dim UGP As New PessoalService

            'Cria a estrutura da Datatable.
            Mapa.Columns.Add("Nome", GetType(String))
            Mapa.Columns.Add("Cod_Grupo", GetType(String))
            Mapa.Columns.Add("Categ_Profissional", GetType(String))
            Mapa.Columns.Add("Indice_Vencimento", GetType(Integer))
            Mapa.AcceptChanges()

            'Definição da Query que vai carregar a lista de professores.
            Dim ds = _
                DB.Select("DISTINCT " & DALPESSOAL.Pessoal.Columns.Nome, _
                          CodigosGrupo.Columns.CodGrupo & " AS GR", _
                          Me_Acesso.Columns.Abreviatura & " AS Sigla", _
                          DALPESSOAL.Pessoal.Columns.Indice, _
                          DALPESSOAL.Pessoal.Columns.Numproc).From(DALPESSOAL.Pessoal.Schema) _
                         .InnerJoin(PessoalTempoServico.Fk_PessoalColumn, DALPESSOAL.Pessoal.Pk_PessoalColumn) _
                         .LeftOuterJoin(CodigosGrupo.Pk_CodigoGrupoColumn, PessoalTempoServico.Fk_GrupoColumn) _
                         .LeftOuterJoin(Me_Acesso.Pk_MEAcessosColumn, PessoalTempoServico.Fk_VinculoColumn) _
                         .Where(DALPESSOAL.Pessoal.Columns.Docente).Like("S").And(PessoalTempoServico.Columns.Ano).IsEqualTo(AnoLetivo) _
                         .And(DALPESSOAL.Pessoal.Columns.Deleted).IsEqualTo(0).And(PessoalTempoServico.Columns.Fk_Vinculo).In(UGP.GetListaVinculosContratado) _
                         .OrderAsc(DALPESSOAL.Pessoal.Columns.Nome).ExecuteDataSet


            For Each r As DataRow In ds.Tables(0).Rows

                Dim GR As String = ""
                Dim Sigla As String = ""

                ' Indice_Vencimento is an Integer column here, unlike the String column in
                ' ImprimirMapa001. The value is therefore read through US.TryGetValue with a
                ' fallback of 0.
                Dim Indice As Integer

                If r("GR") IsNot DBNull.Value Then
                    GR = CStr(r("GR"))
                End If
                If r("Sigla") IsNot DBNull.Value Then
                    Sigla = CStr(r("SIGLA"))
                End If

                Indice = US.TryGetValue(Of Integer)(r("Indice"), 0)

                ' Nome is passed unchanged, so a DBNull name stays DBNull in the table instead of
                ' becoming an empty string.
                Mapa.Rows.Add(
                    r("Nome"), GR, Sigla, _
                    Indice
                )

                Mapa.AcceptChanges()
            Next

            Return Mapa

        End Function


        ''' <summary>
        ''' Lists active, non-deleted teachers whose category is in the combined quadro, QZP and
        ''' quadro-agrupamento category lists. TipoMapa controls formatting ("PE03" shows the group
        ''' code only, "PE04" appends the teaching school). NomeEscola is the text shown for
        ''' situation 3.
        ''' </summary>
        Public Function ImprimirMapa003(NomeEscola As String, TipoMapa As String) As DataTable

            Dim Mapa As DataTable = New DataTable
            Dim UGP As New PessoalService

            'Cria a estrutura da Datatable.
            Mapa.Columns.Add("Processo", GetType(Integer))
            Mapa.Columns.Add("Nome", GetType(String))
            Mapa.Columns.Add("Cod_Grupo", GetType(String))
            Mapa.Columns.Add("Categ_Profissional", GetType(String))
            Mapa.Columns.Add("Escola_em_Servico", GetType(String))
            Mapa.AcceptChanges()

            'Definição da Query que vai carregar a lista de Docentes.

            Dim TabelaCatProf As New List(Of Integer)

            ' The assignment replaces the empty New list with the object returned by
            ' DaListaIDCategoriaDocentesQuadro. The two AddRange calls then append to that same
            ' returned object, not to a separate copy. Duplicate IDs across the lists do no harm
            ' inside the IN filter.
            TabelaCatProf = UGP.DaListaIDCategoriaDocentesQuadro
            TabelaCatProf.AddRange(UGP.DaListaIDCategoriaDocentesQZP)
            TabelaCatProf.AddRange(UGP.DaListaIDCategoriaDocentesQuadroAgrup)

            ' Pessoal.Escola is joined twice, to Me_Escola and to Me_Agrupamento, so the same key
            ' yields both a school name and a group name. The loop later uses
            ' EscolaExerceAgrupamento to choose between them. The situation join supplies
            ' SituacaoMISI as a fallback description.
            Dim ds = _
                DB.Select(DALPESSOAL.Pessoal.NomeColumn.QualifiedName, _
                          DALPESSOAL.Pessoal.Columns.Gr, _
                          CategoriaProfissional.Columns.Sigla, _
                          DALPESSOAL.Pessoal.Columns.Situacao, _
                          DALPESSOAL.Pessoal.Columns.DescricaoSituacao, _
                          DALPESSOAL.Pessoal.Columns.Numproc, _
                          Me_Escola.NomeColumn.QualifiedName & " AS EscolaLeciona", _
                          Me_Agrupamento.Nome_AgrupamentoColumn.QualifiedName, _
                          DALPESSOAL.Pessoal.EscolaExerceAgrupamentoColumn.QualifiedName, _
                          Me_Situacao_Pd.SituacaoColumn.QualifiedName & " AS SituacaoMISI" _
                         ).From(DALPESSOAL.Pessoal.Schema) _
                         .LeftOuterJoin(CategoriaProfissional.Pk_CategoriaProfissionalColumn, DALPESSOAL.Pessoal.Id_CategoriaColumn) _
                         .LeftOuterJoin(Me_Escola.Pk_MEEscolaColumn, DALPESSOAL.Pessoal.EscolaColumn) _
                         .LeftOuterJoin(Me_Agrupamento.Pk_AgrupamentoColumn, DALPESSOAL.Pessoal.EscolaColumn) _
                         .LeftOuterJoin(Me_Situacao_Pd.Pk_SituacaoPDColumn, DALPESSOAL.Pessoal.SituacaoColumn) _
                         .Where(DALPESSOAL.Pessoal.Columns.Docente).Like("S").And(DALPESSOAL.Pessoal.Columns.Activo).IsNotEqualTo(0).And(DALPESSOAL.Pessoal.Columns.Deleted).IsEqualTo(0) _
                         .And(DALPESSOAL.Pessoal.Columns.Id_Categoria).In(TabelaCatProf) _
                         .OrderAsc(DALPESSOAL.Pessoal.NomeColumn.QualifiedName) _
                         .ExecuteDataSet

            For Each r As DataRow In ds.Tables(0).Rows

                Dim GR As String = ""
                Dim Sigla As String = ""
                Dim Situacao As String = ""
                Dim Processo As Integer = 0

                ' Each row with a group code triggers one lookup of Me_GrupoDocencium by CodGrup.
                ' GR stays empty unless that lookup gives an object whose IsNew is False.
                If r("GR") IsNot DBNull.Value Then
                    ' Verifica se o GR existe na tabela
                    Dim mGrupo As New Me_GrupoDocencium(Me_GrupoDocencium.Columns.CodGrup, r("GR"))
                    If Not mGrupo.IsNew Then
                        ' PE03 prints only the code. Every other map type prints "code -
                        ' description", for example code 300 with description D gives "300 - D".
                        If TipoMapa = "PE03" Then 'No Mapa PE03 só imprime o Cód. do Grupo
                            GR = CStr(r("GR"))
                        Else
                            GR = CStr(r("GR")) & " - " & mGrupo.GrupoDocencia
                        End If
                    End If
                End If
                If r("Sigla") IsNot DBNull.Value Then
                    Sigla = CStr(r("SIGLA"))
                End If

                If r("Situacao") IsNot DBNull.Value Then
                    ' Situation 3 shows the school name passed in by the caller. Any other
                    ' situation shows the DescricaoSituacao text stored on the person.
                    If CInt(r("Situacao")) = 3 Then
                        Situacao = NomeEscola
                        'Verifica se tem alguma situação MISI e anexa ao texto
                        If TipoMapa = "PE04" Then
                            ' EscolaLeciona starts as the joined school name. It is replaced by
                            ' the group name when EscolaExerceAgrupamento is true, with "" and
                            ' False as fallbacks for missing values.
                            Dim EscolaLeciona As String = DataRows.Try(Of String)(r, "EscolaLeciona", "")
                            If DataRows.Try(Of Boolean)(r, "EscolaExerceAgrupamento", False) Then
                                EscolaLeciona = DataRows.Try(Of String)(r, "Nome_Agrupamento", "")
                            End If
                            ' The teaching place is appended only when it is non-blank and differs
                            ' from NomeEscola ignoring case. For example, "Escola A" with "ESCOLA
                            ' A" stays "Escola A", while with "Escola B" it becomes "Escola A -
                            ' Escola B".
                            If Trim(EscolaLeciona) <> "" AndAlso UCase(Situacao) <> UCase(EscolaLeciona) Then
                                Situacao &= " - " & EscolaLeciona
                            End If
                        End If
                    Else
                        Situacao = CStr(r("DescricaoSituacao"))
                    End If
                End If

                If r("NumProc") IsNot DBNull.Value Then
                    Processo = CInt(r("NumProc"))
                End If

                ' When Situacao is null or produced empty text, the description joined from
                ' Me_Situacao_Pd is used instead.
                If Situacao = "" Then
                    Situacao = DataRows.Try(Of String)(r, "SituacaoMISI", "")
                End If

                ' Processo stays 0 when NumProc is null, so such rows show a process number of 0.
                Mapa.Rows.Add(Processo, r("Nome"), _
                              GR, Sigla, _
                              Situacao)

                Mapa.AcceptChanges()

            Next

            Return Mapa

        End Function


        ''' <summary>
        ''' Lists every absence of teaching and non-teaching staff between two dates, one row per
        ''' absence record, ordered by date and then by name. The amount is split across the Dias,
        ''' Tempos and MeioDia text columns, with "-" marking the columns that do not apply.
        ''' </summary>
        Public Function ImprimirMapa014(DataInicio As DateTime, DataFim As DateTime) As DataTable

            Dim Mapa As DataTable = New DataTable
            Dim US As New UtilService

            'Cria a estrutura da Datatable.
            Mapa.Columns.Add("Data", GetType(DateTime))
            Mapa.Columns.Add("Docente/NaoDocente", GetType(String))
            Mapa.Columns.Add("Nome", GetType(String))
            Mapa.Columns.Add("Falta", GetType(String))
            Mapa.Columns.Add("Dias", GetType(String))
            Mapa.Columns.Add("Tempos", GetType(String))
            Mapa.Columns.Add("MeioDia", GetType(String))
            Mapa.AcceptChanges()

            Dim strSQL As String

            ' Data_Falta is selected with its table prefix and aliased back to Data_Falta, which
            ' is the name the loop reads through DataRows.Try.
            strSQL = DB.Select(FaltasFuncionario.Columns.Pk_FaltaFuncionario, _
                               Tables.FaltasFuncionario & "." & FaltasFuncionario.Columns.Data_Falta & " AS Data_Falta", _
                               FaltasFuncionario.Columns.Tempo, _
                               FaltasFuncionario.Columns.FaltaSegDia, _
                               FaltasFuncionario.Columns.Horas, _
                               FaltasFuncionario.Columns.MeioDia, _
                               Falta.Columns.Pk_Falta, Falta.Columns.Letra, Falta.Columns.Descr, _
                               DALPESSOAL.Pessoal.Columns.Nome, DALPESSOAL.Pessoal.Columns.Docente _
                         ).From(DALPESSOAL.Pessoal.Schema) _
                         .InnerJoin(FaltasFuncionario.Id_FuncionarioColumn, DALPESSOAL.Pessoal.Pk_PessoalColumn) _
                         .InnerJoin(Falta.Pk_FaltaColumn, FaltasFuncionario.Id_FaltaColumn) _
                         .BuildSqlStatement

            'Faz a restrição pelas datas de inicio e fim do Mapa
            strSQL &= "WHERE (" & Tables.FaltasFuncionario & "." & FaltasFuncionario.Columns.Data_Falta & " BETWEEN CONVERT(DATETIME, @DataInicio,105) AND CONVERT(DATETIME, @DataFim,105)) "

            'Ordena a lista pela Data da falta e depois pelo Nome do Docente
            strSQL &= "ORDER BY " & FaltasFuncionario.Columns.Data_Falta & ", " & DALPESSOAL.Pessoal.Columns.Nome & " "

            ' Both bounds are passed with .Date, so their time parts are dropped. BETWEEN includes
            ' both ends, which means an absence stored later than midnight on DataFim falls
            ' outside the range.
            Dim dt As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, strSQL,
                                        SQL.Parameter("DataInicio", DataInicio.Date), SQL.Parameter("DataFim", DataFim.Date))

            For Each r As DataRow In dt.Rows

                'Declara uma linha (row) e adiciona-lhe os valores
                Dim Docente As String = ""
                Dim Tipo As String = ""
                Dim Dentro As Boolean
                Dim Falta As String = ""
                Dim Dia As String = ""
                Dim Tempo As String = ""
                Dim MeioDia As String = ""

                ' Only a trimmed Docente value of "S" counts as teaching staff. Any other value is
                ' reported as "Não Docente".
                If Trim(CStr(r("Docente"))) = "S" Then
                    Dentro = True
                    Tipo = "Docente"
                Else
                    Dentro = False
                    Tipo = "Não Docente"
                End If

                Falta = CStr(r("Letra")) & " > " & CStr(r("Descr"))

                If Dentro Then    'Docentes só podem ter 1 Dia, 1 Tempo ou Meio Dia

                    ' For teachers, a null or zero Tempo counts as one whole day. Otherwise Tempo
                    ' is the number of periods, for example Tempo 2 gives Dias "-" and Tempos "2".
                    ' Teachers never get a half day here.
                    If r("Tempo") Is DBNull.Value Then
                        Dia = "1"
                        Tempo = "-"
                        MeioDia = "-"
                    Else
                        If CInt(r("Tempo")) = 0 Then
                            Dia = "1"
                            Tempo = "-"
                            MeioDia = "-"
                        Else
                            Dia = "-"
                            Tempo = CStr(r("Tempo"))
                            MeioDia = "-"
                        End If
                    End If

                Else

                    'Não Docentes podem ter vários dias e/ou várias horas, ou Meio Dia
                    If CInt(r("Horas")) = 0 Then
                        ' For non-teachers with zero hours, the MeioDia flag chooses between a
                        ' half day marked "X" and a whole day "1".
                        If CBool(r("MeioDia")) Then
                            Dia = "-"
                            Tempo = "-"
                            MeioDia = "X"
                        Else
                            Dia = "1"
                            Tempo = "-"
                            MeioDia = "-"
                        End If
                    Else
                        ' A non-zero hour count from non-teaching staff is shown in the Tempos
                        ' column, for example Horas 3 gives Tempos "3".
                        Dia = "-"
                        Tempo = CStr(r("Horas"))
                        MeioDia = "-"
                    End If
                End If

                ' .Date strips any time from the absence date. A missing date falls back to the
                ' default given to DataRows.Try.
                Mapa.Rows.Add(DataRows.Try(Of DateTime)(r, "Data_Falta", New DateTime(1900, 1, 1)).Date, Tipo, CStr(r("Nome")), _
                              Falta, Dia, Tempo, MeioDia)

                Mapa.AcceptChanges()

            Next

            Return Mapa

        End Function
        ''' <summary>
        ''' Lists absences of the given staff IDs between two dates. The list can be limited to one
        ''' absence type and, when PorDescontarEmVencimento is set, to absences not yet tied to a
        ''' salary record. Amounts are integers so the printed map can total them per person.
        ''' </summary>
        Public Function ImprimirMapa010(ListaPKPessoal As List(Of Integer), DataInicio As DateTime, DataFim As DateTime, _
                                        FKFalta As Integer, PorDescontarEmVencimento As Boolean) As DataTable

            Dim Mapa As DataTable = New DataTable
            Dim US As New UtilService

            'Cria a estrutura da Datatable.
            Mapa.Columns.Add("Processo", GetType(String))
            Mapa.Columns.Add("Nome", GetType(String))
            Mapa.Columns.Add("Docente", GetType(String))
            Mapa.Columns.Add("Data", GetType(String))
            Mapa.Columns.Add("Falta", GetType(String))
            Mapa.Columns.Add("Dias", GetType(Integer))
            Mapa.Columns.Add("Tempos", GetType(Integer))
            Mapa.Columns.Add("MeioDia", GetType(Integer))
            Mapa.Columns.Add("Horas", GetType(Integer))
            Mapa.Columns.Add("FKPessoal", GetType(Integer))
            Mapa.AcceptChanges()

            Dim strSQL As String

            strSQL = DB.Select(FaltasFuncionario.Columns.Pk_FaltaFuncionario, _
                               FaltasFuncionario.Data_FaltaColumn.QualifiedName & " AS Data_Falta", _
                               FaltasFuncionario.Columns.Tempo, _
                               FaltasFuncionario.Columns.FaltaSegDia, _
                               FaltasFuncionario.Columns.Horas, _
                               FaltasFuncionario.Columns.MeioDia, _
                               Falta.Columns.Pk_Falta, Falta.Columns.Letra, Falta.Columns.Descr, _
                               DALPESSOAL.Pessoal.Columns.Nome, DALPESSOAL.Pessoal.Columns.Docente, _
                               DALPESSOAL.Pessoal.Columns.Numproc, DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName _
                               ).From(DALPESSOAL.Pessoal.Schema) _
                         .InnerJoin(FaltasFuncionario.Id_FuncionarioColumn, DALPESSOAL.Pessoal.Pk_PessoalColumn) _
                         .InnerJoin(Falta.Pk_FaltaColumn, FaltasFuncionario.Id_FaltaColumn) _
                         .BuildSqlStatement

            'Faz a restrição pelas datas de inicio e fim do Mapa
            strSQL &= "WHERE (" & FaltasFuncionario.Columns.Id_Funcionario & " IN " & _
                UtilService.BuildIN(ListaPKPessoal, "") & ") AND (" & _
                US.SQLIsBetweenParam(FaltasFuncionario.Data_FaltaColumn.QualifiedName, "DataInicio", "DataFim") & ") "

            'Filtra por Tipo de Falta
            If FKFalta <> 0 Then
                ' A value of 0 means every absence type. The @FKFalta parameter is still passed
                ' even when this clause is absent.
                strSQL &= "AND (" & FaltasFuncionario.Id_FaltaColumn.QualifiedName & " = @FKFalta) "
            End If

            If PorDescontarEmVencimento Then
                ' ISNULL(...,0) = 0 keeps absences whose salary link is either null or 0, that is,
                ' not yet discounted in a salary.
                strSQL &= "AND (ISNULL(" & FaltasFuncionario.Fk_VencimentoColumn.QualifiedName & ", 0) = 0) "
            End If

            'Ordena a lista pela Data da falta
            strSQL &= "ORDER BY " & FaltasFuncionario.Columns.Data_Falta & " "

            Dim ds As New DataSet
            ds.Tables.Add(
                    SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, strSQL, SQL.Parameter("DataInicio", DataInicio.Date), SQL.Parameter("DataFim", DataFim.Date), SQL.Parameter("FKFalta", FKFalta)))

            For Each r As DataRow In ds.Tables(0).Rows

                'Declara uma linha (row) e adiciona-lhe os valores
                Dim Tipo As String = ""
                Dim Falta As String = ""
                Dim Dentro As Boolean
                Dim Dia As Integer = 0
                Dim Tempo As Integer = 0
                Dim Horas As Integer = 0
                Dim MeioDia As Integer = 0

                If Trim(CStr(r("Docente"))) = "S" Then
                    Dentro = True
                    Tipo = "D"
                Else
                    Dentro = False
                    Tipo = "ND"
                End If

                Falta = CStr(r("Letra")) & " > " & CStr(r("Descr"))

                If Dentro Then    'Docentes só podem ter 1 Dia, 1 Tempo ou Meio Dia

                    ' Teachers follow the same rules as in ImprimirMapa014, with 0 instead of "-".
                    ' A null or zero Tempo gives Dia 1, otherwise Tempo holds the period count.
                    If r("Tempo") Is DBNull.Value Then
                        Dia = 1
                        Tempo = 0
                        MeioDia = 0
                        Horas = 0
                    Else
                        If CInt(r("Tempo")) = 0 Then
                            Dia = 1
                            Tempo = 0
                            MeioDia = 0
                            Horas = 0
                        Else
                            Dia = 0
                            Tempo = CInt(r("Tempo"))
                            MeioDia = 0
                            Horas = 0
                        End If
                    End If

                Else

                    'Não Docentes podem ter vários dias e/ou várias horas, ou Meio Dia
                    If CInt(r("Horas")) = 0 Then
                        ' A half day counts as MeioDia 1 with the other amounts 0, so the columns
                        ' can be summed independently.
                        If CBool(r("MeioDia")) Then
                            Dia = 0
                            Tempo = 0
                            MeioDia = 1
                            Horas = 0
                        Else
                            Dia = 1
                            Tempo = 0
                            MeioDia = 0
                            Horas = 0
                        End If
                    Else
                        ' For non-teachers the hours go into both Tempos and Horas, for example
                        ' Horas 4 gives Tempos 4 and Horas 4. Horas is non-zero only for
                        ' non-teaching staff.
                        Dia = 0
                        Tempo = CInt(r("Horas"))
                        MeioDia = 0
                        Horas = Tempo
                    End If
                End If

                ' Data is stored as the text produced by Dates.To_ddmmyyyy_ZeroPadded, so sorting
                ' the returned table by Data compares strings. The row order comes from the SQL
                ' ORDER BY. "PK_Pessoal" finds the Pk_Pessoal column because name lookups ignore
                ' case.
                Mapa.Rows.Add(CStr(r("NumProc")), CStr(r("Nome")), Tipo, Dates.To_ddmmyyyy_ZeroPadded(CDate(r("Data_Falta"))),
                              Falta, Dia, Tempo, MeioDia, Horas, DataRows.Try(r, "PK_Pessoal", 0))

                Mapa.AcceptChanges()

            Next

            Return Mapa

        End Function



    End Class


End Namespace
