' Builds the DataTables behind the FSE spreadsheet exports for CEF classes: teacher hours, teacher
' personal data, trainee data, and trainee physical execution. Each export first declares its full
' column set and returns that header-only table when its input guard fails. The two trainee
' exports follow the same path: ImprimirMapa084 gives class hours and days, matched to each
' student by NProcesso. Identity, enrolment and postal-code records are loaded into dictionaries
' before the per-student loop, and DaCorrespondenciaNacionalidadesFSE_MISI supplies nationality
' codes. Row values are added by position, so the order of the Add calls has to follow the column
' order.
Imports InovarDal.DALENSINOBASICO
Imports SubSonic
Imports InovarDal.DALENSINOBASICO.Extensions
Imports InovarDal.DALIDENT.Extensions
Imports System.Data.SqlClient
Imports TalroZo.EnsinoBasicoServices.PlanoCurricular
Imports System.Linq
Imports MilaLia.Core
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Dates
Imports MilaLia.Core.Extensions.StringExt
Imports MilaLia.Core.Extensions
Imports MilaLia
Imports InovarDal
Imports InovarDal.DALIDENT

Namespace EnsinoBasico.CEF

    ''' <summary>
    ''' Every function here is Shared and the class holds no fields, so each call builds its own
    ''' lookups and tables from scratch and nothing carries over between exports.
    ''' </summary>
    Public Class MapasFSEService

#Region "Export Excel"

        ''' <summary>
        ''' Produces one row per distinct teacher of the class. Each row carries classroom hours,
        ''' which come from summing the length of every lesson summary of that class inside the date
        ''' range where the teacher is recorded as present. The school NIF is looked up once, and
        ''' teacher identities are loaded in one batch before the rows are built.
        ''' </summary>
        Public Shared Function PreencheInformacaoExcelFormadores(IDTurma As Integer, IDEscola As Integer, Ano As Integer, DataInicio As DateTime, DataFim As DateTime) As DataTable
            Dim Tlb As New DataTable
            Dim GlobalUtilService As New GLOBAL_.UtilService()
            Dim UtilProf As New BriteRix.DAL.UtilService

            Dim NifEscola As Integer = 0


            ' The row added at the end of the teacher loop supplies nine values by position, so
            ' these columns must stay in this order and keep these types, or Rows.Add will
            ' misplace or reject values.
            Tlb.Columns.Add("Curso", GetType(Integer))
            Tlb.Columns.Add("Acção", GetType(Integer))
            Tlb.Columns.Add("NIF", GetType(Integer))
            Tlb.Columns.Add("NIF Entidade Formadora", GetType(Integer))
            Tlb.Columns.Add("Ano Realização", GetType(Integer))
            Tlb.Columns.Add("Horas Form Sala", GetType(Double))
            Tlb.Columns.Add("Horas Form PCT", GetType(Double))
            Tlb.Columns.Add("Horas Form Sinc", GetType(Integer))
            Tlb.Columns.Add("Horas Form Assinc", GetType(Integer))
            ' Commits the schema with no pending row changes. The same call after each Rows.Add
            ' leaves every row in the Unchanged state.
            Tlb.AcceptChanges()

            ' An invalid request still yields the headers. The table comes back empty when the
            ' class or year is zero, when either date is DateTime.MinValue or 1 January 1900, or
            ' when the range is inverted. For example, a start of 1 October with an end of 30
            ' September returns no rows. IDEscola is not checked here.
            If IDTurma = 0 OrElse Ano = 0 OrElse DataInicio.IsIn(DateTime.MinValue, New DateTime(1900, 1, 1)) OrElse DataFim.IsIn(DateTime.MinValue, New DateTime(1900, 1, 1)) OrElse DataInicio > DataFim Then
                Return Tlb
            End If

            ' The school NIF is resolved once and reused for every row. It is converted through
            ' CInteger because the NIF column is typed Integer.
            NifEscola = UtilService.CInteger(GLOBAL_.EscolaService.GetNIFEscola(IDEscola, AppItem.Inovar))

            ' The teacher list can name the same teacher more than once, for example once per
            ' subject. Distinct makes sure each teacher gets exactly one row and appears in only
            ' one query group below.
            Dim listaProfs = (New ProfessorServiceNovoLayout).DaListaProfessoresTurma(IDTurma)
            Dim listaProfIDs = listaProfs.Select(Function(lp) lp.FK_Professor).Distinct().ToList()
            ' Identity records for all teachers are fetched in one call and keyed by teacher id,
            ' so the row loop does no per-teacher identity query.
            Dim listaHashProfs = UtilService.DaIdentProfs(listaProfIDs)

            ' Two columns come back: the present teacher, and the sum of the minutes from
            ' HoraInicio to HoraTermo over the summaries. For example, sessions from 09:00 to
            ' 10:30 and from 11:00 to 11:45 give 90 + 45 = 135. The alias DuracaoMinutos is the
            ' name read back when each row is stored.
            Dim colunas = { _
                            ProfessorPresenteSumario.Fk_ProfessorColumn.QualifiedName, _
                            "SUM(DATEDIFF(MINUTE, " & ProfessorSumario.HoraInicioColumn.QualifiedName & ", " & ProfessorSumario.HoraTermoColumn.QualifiedName & ")) AS DuracaoMinutos" _
                        }
            ' Uses named placeholders @IDTurma, DataInicio and DataFim. Their names must match the
            ' SQL.Parameter names passed with each query, or the filter has no value to bind.
            Dim filtroStatic = String.Join(" AND ", { _
                            ProfessorSumario.Fk_TurmaColumn.QualifiedName & " = @IDTurma", _
                            GlobalUtilService.SQLIsBetweenParam(ProfessorSumario.DataSumarioColumn.QualifiedName, "DataInicio", "DataFim") _
                        })

            ' BuildSqlStatement only produces the SELECT … FROM … INNER JOIN text. The WHERE
            ' clause is appended by hand so that each teacher group can add its own IN list and
            ' GROUP BY later.
            Dim sqlStatic = DALENSINOBASICO.DB.Select(colunas) _
                        .From(ProfessorSumario.Schema) _
                        .InnerJoin(ProfessorPresenteSumario.Fk_ProfessorSumarioColumn, ProfessorSumario.Pk_ProfessorSumarioColumn) _
                            .BuildSqlStatement() & "WHERE " & filtroStatic

            ' Maps teacher id to hours. It gets filled across all query groups and is read once
            ' per teacher when the rows are built.
            Dim HashDuracoes As New Dictionary(Of Integer, Double)

            ' Sends one query per group of teacher ids that GetSplittedList returns for the size
            ' 2000. Each IN list is therefore limited to one group, and the results of all groups
            ' are merged into HashDuracoes.
            For Each Lista In GlobalUtilService.GetSplittedList(listaProfIDs, 2000)
                ' The IN list restricts the query to this group, and GROUP BY on the
                ' present-teacher column collapses the result to one row per teacher with that
                ' teacher's minute total.
                Dim sqlLista = sqlStatic & " AND " & ProfessorPresenteSumario.Fk_ProfessorColumn.QualifiedName & " IN " & GLOBAL_.UtilService.BuildIN(Lista, "") _
                                    & " GROUP BY " & ProfessorPresenteSumario.Fk_ProfessorColumn.QualifiedName
                ' Both dates are passed with .Date, which drops any time part before the between
                ' test on DataSumario.
                Dim data = SQL.Q(BdItem.Inovar, sqlLista, SQL.Parameter("IDTurma", IDTurma), SQL.Parameter("DataInicio", DataInicio.Date), SQL.Parameter("DataFim", DataFim.Date))

                For Each linha As DataRow In data.Rows
                    ' Converts minutes to hours; for example, 135 / 60.0 = 2.25. The ids are
                    ' distinct and grouped, so each teacher arrives in a single row, and the
                    ' assignment through Item never overwrites an earlier value.
                    HashDuracoes.Item(linha.Try(ProfessorPresenteSumario.Columns.Fk_Professor, 0)) = (linha.Try("DuracaoMinutos", 0) / 60.0)
                Next
            Next

            ' The loop runs over every teacher id, not only those with summaries. A teacher with
            ' no matching summary still gets a row, with 0 classroom hours from the dictionary
            ' fallback.
            For Each IDProfessor In listaProfIDs
                ' When no identity record exists, Try is given a fresh Professor as its fallback.
                ' The row is still written, with whatever NumeroContribuinte that new object
                ' holds.
                Dim idProf = listaHashProfs.Try(IDProfessor, New DALIDENT.Professor)
                Dim NIFProf = idProf.NumeroContribuinte

                Dim horasSala = HashDuracoes.Try(IDProfessor, 0.0)
                ' PCT hours are fixed at 0.0 in this export; only classroom hours come from the
                ' summaries.
                Dim horasPCT = 0.0

                ' Values are positional. The fixed 7 and 1 fill Curso and Acção, and both the
                ' synchronous and asynchronous hour columns are 0. Both hour figures pass through
                ' ArredondaParaValoresFSE before being stored.
                Tlb.Rows.Add(7, 1, NIFProf, NifEscola, Ano, UtilProf.ArredondaParaValoresFSE(horasSala), UtilProf.ArredondaParaValoresFSE(horasPCT), 0, 0)
                Tlb.AcceptChanges()
            Next

            Return Tlb
        End Function

        ''' <summary>
        ''' Pairs an FSE nationality code with the MISI nationality key that students carry in
        ''' Id_Nacionalidade, plus a designation. That designation is printed in the trainee export
        ''' and used for name matching in the execution export.
        ''' </summary>
        Class CorrespondenciaNacionalidadeFSEMISI
            Property CodigoFSE As Integer
            Property FK_Misi As Integer
            Property Designacao As String

            Public Sub New(CodigoFSE As Integer, FK_Misi As Integer, Designacao As String)
                Me.CodigoFSE = CodigoFSE
                Me.FK_Misi = FK_Misi
                ' A null or blank designation becomes an empty string. This means the later
                ' concatenation with CodigoFSE, and the StripAccents comparison, always receive a
                ' string.
                Me.Designacao = If(String.IsNullOrWhiteSpace(Designacao), "", Designacao)
            End Sub
        End Class

        ''' <summary>
        ''' Lists the teachers of CEF classes in a school year, and also the teachers from the
        ''' professional subsystem when that subsystem is present. Identity data is the base of each
        ''' row, and address, postal code and nationality are optionally overridden from the
        ''' personnel database. The contract type comes from GetVinculo, using a staff table loaded
        ''' once for the whole call.
        ''' </summary>
        Public Shared Function PreencheInformacaoExcelDadosFormadores_2017(IDEscola As Integer, AnoLectivo As Integer, TemGestRec As Boolean, UsaInovarPessoal As Boolean) As DataTable
            Dim Tlb As New DataTable

            Tlb.Columns.Add("Tipo", GetType(String))
            Tlb.Columns.Add("NIF", GetType(String))
            Tlb.Columns.Add("Nº Doc ID", GetType(String))
            Tlb.Columns.Add("Tipo Doc", GetType(String))
            Tlb.Columns.Add("Denominação", GetType(String))
            Tlb.Columns.Add("Morada", GetType(String))
            Tlb.Columns.Add("Código Postal", GetType(String))
            Tlb.Columns.Add("País", GetType(String))
            Tlb.Columns.Add("Telefone", GetType(String))
            Tlb.Columns.Add("Email", GetType(String))
            Tlb.Columns.Add("Vínculo", GetType(String))
            Tlb.Columns.Add("Independente", GetType(String))
            Tlb.Columns.Add("Habilitação Docência", GetType(String))
            ' The header text of this column depends on the year: from 2020 on it is "Nº CAP/CCP",
            ' before that "Num CPP". The value stored in it is always empty.
            Tlb.Columns.Add(If(AnoLectivo >= 2020, "Nº CAP/CCP", "Num CPP"), GetType(String))
            Tlb.AcceptChanges()


            ' AnoLectivo is the only input guarded here. A zero year returns the header-only
            ' table, while IDEscola and the flags are used as given.
            If AnoLectivo = 0 Then
                Return Tlb
            End If

            ' The year keys of the CEF level restrict the teacher query to classes whose Fk_Ano is
            ' one of them.
            Dim ListaAnos = (New UtilService).GetPKsAnosNiveisEscolares(NivelEnsino.CEF)

            ' Reaches teachers through offer-turn, then curricular offer, then class, filtered by
            ' school year and CEF year keys. The Distinct extension on the result table yields the
            ' List(Of Integer) of teacher ids.
            Dim ListaProfs As List(Of Integer) = DALENSINOBASICO.DB.Select(OfertaProfessor.Fk_ProfessorColumn.QualifiedName).From(OfertaProfessor.Schema) _
                                                    .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, OfertaProfessor.Fk_OfertaTurnoColumn) _
                                                    .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                                                    .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
                                                    .Where(Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo) _
                                                    .And(Turma.Columns.Fk_Ano).In(ListaAnos).ExecuteDataSet().Tables(0).Distinct()

            ' Teachers of the professional subsystem are appended after the CEF list. The same
            ' teacher can appear in both lists, which is why the row loop iterates
            ' ListaProfs.Distinct().
            If SubSistema.TemProfissional(False) Then
                ListaProfs.AddRange(New BriteRix.DAL.ProfessorService().DaListaProfessoresAnoLectivo(AnoLectivo, IDEscola, False).Distinct("IDProfessor"))
            End If

            Dim ListaHashProfs = UtilService.DaIdentProfs(ListaProfs)
            ' Postal-code records are cached by id as they are first needed, so teachers who share
            ' a postal code cause only one record load.
            Dim ListaHashCodigosPostais As New Dictionary(Of Integer, DALMISI.T_Codigos_Postai)

            ' The table stays empty when the personnel subsystem is absent. GetVinculo then sees
            ' zero rows and returns its default contract type for any numeric NIF.
            Dim DTPessoal As New DataTable
            If SubSistema.TemPessoal() Then
                ' Selects the tax number CF and the contract code CodVinc for every teaching staff
                ' member (Docente = 'S'). Staff link to the access table through Vinculo.
                ' GetVinculo later filters this table in memory by CF.
                Dim strSelPessoal As String = "SELECT " & DALPESSOAL.Pessoal.CfColumn.QualifiedName & ", " & DALPESSOAL.Me_Acesso.CodVincColumn.QualifiedName & " "
                strSelPessoal &= "FROM " & DALPESSOAL.Tables.Pessoal & " INNER JOIN " & DALPESSOAL.Tables.Me_Acesso & " ON " & DALPESSOAL.Pessoal.VinculoColumn.QualifiedName & " = " & DALPESSOAL.Me_Acesso.Pk_MEAcessosColumn.QualifiedName & " "
                strSelPessoal &= "WHERE (" & DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & " = 'S') "
                DTPessoal = SQL.Q(BdItem.Pessoal, strSelPessoal, SQL.EmptyParam)
            End If


            ' Distinct here keeps teachers who appear in both the CEF and the professional lists
            ' down to a single row.
            For Each PK_PROF In ListaProfs.Distinct()
                Dim ident = ListaHashProfs.Try(PK_PROF, New DALIDENT.Professor)
                ' Teachers without an identity record are skipped entirely, since name, NIF and
                ' contacts all come from that record.
                If ident.IsNew Then
                    Continue For
                End If

                ' Defaults used when no personnel record applies: a national type, country
                ' Portugal, and empty address and postal code.
                Dim strTipo As String = "N - Nacional"
                Dim strMorada As String = ""
                Dim strCodPostal As String = ""
                Dim strPais As String = "Portugal"

                ' The personnel lookup runs only when the caller asks for personnel or resource
                ' data and the subsystem exists. It issues one query per teacher, matching CF
                ' against the teacher's NIF with Like and keeping teaching staff only.
                If (UsaInovarPessoal OrElse TemGestRec) AndAlso SubSistema.TemPessoal() Then
                    Dim DTPess = DALPESSOAL.DB.Select(DALPESSOAL.Pessoal.Columns.Numproc, DALPESSOAL.Pessoal.Columns.Nome, DALPESSOAL.Pessoal.Columns.Cf, DALPESSOAL.Pessoal.Columns.Email, DALPESSOAL.Pessoal.Columns.Telef, DALPESSOAL.Pessoal.Columns.Telemovel, DALPESSOAL.Pessoal.Columns.Morada, DALPESSOAL.Pessoal.Columns.Id_CodPostal, DALPESSOAL.Pessoal.Columns.Nacionalidade) _
                               .From(DALPESSOAL.Pessoal.Schema) _
                               .Where(DALPESSOAL.Pessoal.Columns.Cf).Like(ident.NumeroContribuinte) _
                               .And(DALPESSOAL.Pessoal.Columns.Docente).Like("S") _
                               .OrderAsc(DALPESSOAL.Pessoal.Columns.Nome) _
                               .ExecuteDataSet().Tables(0)
                    ' Without a matching staff record the defaults stay. With several matches,
                    ' only the first one in name order is used.
                    If DTPess.Rows.Count <> 0 Then
                        Dim pessoalDataRow = DTPess.Rows(0)
                        strMorada = pessoalDataRow.Try(Of String)("Morada", "")
                        Dim IDCodigoPostal As Integer = pessoalDataRow.Try("ID_CodPostal", 0)
                        ' A postal id of 0, including a missing value read through the default,
                        ' leaves the postal code blank and loads nothing.
                        If IDCodigoPostal <> 0 Then
                            If Not ListaHashCodigosPostais.ContainsKey(IDCodigoPostal) Then
                                ListaHashCodigosPostais.Add(IDCodigoPostal, New DALMISI.T_Codigos_Postai(IDCodigoPostal))
                            End If
                            Dim CP = ListaHashCodigosPostais.Item(IDCodigoPostal)
                            ' The code is printed as Codigo, a hyphen, then CP3; for example,
                            ' "1000" and "123" give "1000-123".
                            strCodPostal = CP.Codigo & "-" & CP.CP3
                        End If
                        ' A Nacionalidade of 1, or a missing one (the default is 1), keeps the
                        ' national defaults. Any other value switches both type and country to the
                        ' foreign labels.
                        If pessoalDataRow.Try("Nacionalidade", 1) = 1 Then
                        Else
                            strTipo = "E - Estrangeiro"
                            strPais = "Estrangeiro"
                        End If
                    End If
                End If

                ' A non-blank, non-numeric NumID is taken as a citizen card, coded 4 from 2020 on
                ' and 5 before. A purely numeric or blank NumID stays "1 - BI". For example,
                ' "12345678" gives BI, while "12345678 0ZZ1" gives the citizen card.
                Dim TipoDocumento As String = "1 - BI"
                If Trim(ident.NumID) <> "" AndAlso Not IsNumeric(ident.NumID) Then
                    If AnoLectivo >= 2020 Then
                        TipoDocumento = "4 - Cartão de Cidadão"
                    Else
                        TipoDocumento = "5 - Cartão de Cidadão"
                    End If
                End If

                ' Always supplies 14 values, including one for Independente ("Não"). This holds
                ' even from 2020 on, because that column is removed only after all rows exist. The
                ' last two values fill the teaching qualification and CAP/CPP columns with blanks.
                Tlb.Rows.Add(strTipo, ident.NumeroContribuinte, ident.NumID, TipoDocumento, ident.Nome, strMorada, strCodPostal, strPais, ident.Telefone, ident.Email, GetVinculo(AnoLectivo, ident.NumeroContribuinte, DTPessoal), "Não", "", "")
                Tlb.AcceptChanges()
            Next

            ' The column is dropped after the rows are filled, so the positional Add above can
            ' keep the same 14-value shape for every year.
            If AnoLectivo >= 2020 Then
                Tlb.Columns.Remove("Independente")
            End If

            Return Tlb
        End Function

        ''' <summary>
        ''' Maps a teacher to a contract-type label. Before 2020 every teacher is "1 - Interno".
        ''' From 2020 on, the result depends on the teacher's CodVinc in the staff table, and any
        ''' case without a usable record falls back to "7 - Contrato de Trabalho em Funções
        ''' Públicas".
        ''' </summary>
        Private Shared Function GetVinculo(AnoLetivo As Integer, NIF As String, DTPessoal As DataTable) As String
            If AnoLetivo < 2020 Then
                Return "1 - Interno"
            Else
                ' IsNumeric is false for an empty or non-digit NIF, so those cases return the
                ' default. This check also means only numeric text is placed into the Select
                ' filter below.
                If Not IsNumeric(NIF) Then
                    Return "7 - Contrato de Trabalho em Funções Públicas"
                Else
                    If DTPessoal.Rows.Count > 0 Then
                        ' DataTable.Select filters the in-memory staff rows by the CF column; for
                        ' example, the NIF 123456789 gives the filter "CF = 123456789". Only the
                        ' first matching row is used.
                        Dim pessoalDRs = DTPessoal.Select("CF = " & NIF & "")
                        If pessoalDRs Is Nothing OrElse pessoalDRs.Count = 0 Then
                            Return "7 - Contrato de Trabalho em Funções Públicas"
                        Else
                            ' A missing CodVinc reads as 0 and so becomes "6 - Contrato de
                            ' Prestação de Serviços". For example, a code of 3 gives "5 - Contrato
                            ' Administrativo de Provimento". Codes 1 and 2, and any code not
                            ' listed, give "7". Codes 999 and 9999 repeat the labels of 0 and 5.
                            Select Case pessoalDRs(0).Try("CodVinc", 0)
                                Case 0
                                    Return "6 - Contrato de Prestação de Serviços"
                                Case 1
                                    Return "7 - Contrato de Trabalho em Funções Públicas"
                                Case 2
                                    Return "7 - Contrato de Trabalho em Funções Públicas"
                                Case 3
                                    Return "5 - Contrato Administrativo de Provimento"
                                Case 4
                                    Return "9 - Contrato Termo Certo"
                                Case 5
                                    Return "13 - Estagiário"
                                Case 9
                                    Return "12 - Outros Vínculos Análogos"
                                Case 999
                                    Return "6 - Contrato de Prestação de Serviços"
                                Case 9999
                                    Return "13 - Estagiário"
                                Case Else
                                    Return "7 - Contrato de Trabalho em Funções Públicas"
                            End Select
                        End If
                    Else
                        Return "7 - Contrato de Trabalho em Funções Públicas"
                    End If
                End If
            End If
        End Function

        ''' <summary>
        ''' Builds one row of trainee data per student of the class. Hours and days come from the
        ''' attendance map for the date range, and identity, document, nationality and postal data
        ''' come from batched lookups. The class level decides the education label, and the school
        ''' social support tier decides the beneficiary flag.
        ''' </summary>
        Public Shared Function PreencheInformacaoExcelDadosFormandos_2017(IDTurma As Integer, AnoLectivo As Integer, AnoCivil As Integer, DataInicio As DateTime, DataFim As DateTime, Plica As String, ContaFaltasRecuperacao As Boolean) As DataTable
            Dim Tlb As New DataTable
            Dim GlobalUtilService As New GLOBAL_.UtilService()
            Dim UtilProf As New BriteRix.DAL.UtilService()
            Dim MatService As New MatriculasNovoLayoutService()

            ' There are 80 columns. The student loop adds exactly 80 positional values in this
            ' order, and Rows.Add rejects an array longer than the column set.
            Tlb.Columns.Add("Modo", GetType(String))
            Tlb.Columns.Add("Curso", GetType(String))
            Tlb.Columns.Add("Ação/Turma", GetType(String))
            Tlb.Columns.Add("NIF", GetType(String))
            Tlb.Columns.Add("NISS", GetType(String))
            Tlb.Columns.Add("Tipo Documento", GetType(String))
            Tlb.Columns.Add("Número de Identificação do Documento", GetType(String))
            Tlb.Columns.Add("Nome", GetType(String))
            Tlb.Columns.Add("Género", GetType(String))
            Tlb.Columns.Add("Data Nascimento", GetType(String))
            Tlb.Columns.Add("Nacionalidade", GetType(String))
            Tlb.Columns.Add("Morada", GetType(String))
            Tlb.Columns.Add("Código Postal", GetType(String))
            Tlb.Columns.Add("Telefone ", GetType(String))
            Tlb.Columns.Add("Email", GetType(String))
            Tlb.Columns.Add("Habilitações", GetType(String))
            Tlb.Columns.Add("Situação Face Emprego", GetType(String))
            Tlb.Columns.Add("Data de inicio da situação face ao Emprego", GetType(String))
            Tlb.Columns.Add("Nível Qualificação (QNQ)", GetType(String))
            Tlb.Columns.Add("Número de pessoas do agregado (incluindo o próprio)", GetType(String))
            Tlb.Columns.Add("Número de descendentes dependentes, no agregado (incluindo o próprio)", GetType(String))
            Tlb.Columns.Add("Número de pessoas desempregadas, no agregado (incluindo o próprio)", GetType(String))
            Tlb.Columns.Add("Número de pessoas inativas, no agregado (incluindo o próprio)", GetType(String))
            Tlb.Columns.Add("Data de início real do participante na operação", GetType(String))
            Tlb.Columns.Add("Data de fim prevista do participante na operação", GetType(String))
            Tlb.Columns.Add("Está a estudar ou a frequentar uma ação de formação ", GetType(String))
            Tlb.Columns.Add("Procura emprego após terminada a participação na operação?", GetType(String))
            Tlb.Columns.Add("Situação laboral nos seis meses seguintes à sua participação na Operação ", GetType(String))
            Tlb.Columns.Add("Recebeu uma oferta de Emprego, Educação Contínua, Oportunidade de Aprendizagem ou Estágio após terminada a participação na operação", GetType(String))
            Tlb.Columns.Add("Participa em ações de  Educação Contínua, Programas de Formação conducentes a uma qualificação, Aprendizagens ou Estágios, seis meses depois de terminada a participação na operação", GetType(String))
            Tlb.Columns.Add("Situação do Participante", GetType(String))
            Tlb.Columns.Add("NIF Entidade empregadora", GetType(String))
            Tlb.Columns.Add("Dimensão da Empresa /Empresa empregadora", GetType(String))
            Tlb.Columns.Add("Data de início do ciclo educativo/formativo", GetType(String))
            Tlb.Columns.Add("Data de fim do ciclo educativo/formativo", GetType(String))
            Tlb.Columns.Add("% de Incapacidade", GetType(String))
            Tlb.Columns.Add("Provém de um CQEP", GetType(String))
            Tlb.Columns.Add("Descrição Origem CQEP", GetType(String))
            Tlb.Columns.Add("Serviço/Organismo", GetType(String))
            Tlb.Columns.Add("Vínculo Contratual", GetType(String))
            Tlb.Columns.Add("Categoria Profissional / Grupo Profissional", GetType(String))
            Tlb.Columns.Add("Abrangido Acão Social Escolar", GetType(String))
            Tlb.Columns.Add("Nível Ensino/Função", GetType(String))
            Tlb.Columns.Add("Grupo Docência", GetType(String))
            Tlb.Columns.Add("Ano Realização", GetType(String))
            Tlb.Columns.Add("Horas Form Sala", GetType(String))
            Tlb.Columns.Add("EF - Horas Form Sala - Escola", GetType(String))
            Tlb.Columns.Add("EF - Horas Form Sala - Empresa", GetType(String))
            Tlb.Columns.Add("Praticas Simuladas", GetType(String))
            Tlb.Columns.Add("Horas Form Complementar", GetType(String))
            Tlb.Columns.Add("Horas Form PCT", GetType(String))
            Tlb.Columns.Add("Horas Consultoria", GetType(String))
            Tlb.Columns.Add("Horas Form Sinc", GetType(String))
            Tlb.Columns.Add("Horas Form Assinc", GetType(String))
            Tlb.Columns.Add("Horas Estrangeiro", GetType(String))
            Tlb.Columns.Add("Horas Form (Hor Laboral)", GetType(String))
            Tlb.Columns.Add("Horas Form (Hor Pós-Laboral)", GetType(String))
            Tlb.Columns.Add("Horas TIC", GetType(String))
            Tlb.Columns.Add("Horas IO", GetType(String))
            Tlb.Columns.Add("Horas Amb", GetType(String))
            Tlb.Columns.Add("Dias Form Sala", GetType(String))
            Tlb.Columns.Add("Dias Form PCT", GetType(String))
            Tlb.Columns.Add("Dias Consultoria", GetType(String))
            Tlb.Columns.Add("Dias Estrangeiro", GetType(String))
            Tlb.Columns.Add("Dias Form (Hor Laboral)", GetType(String))
            Tlb.Columns.Add("Dias Form (Hor Pós-Laboral)", GetType(String))
            Tlb.Columns.Add("Total Dias Formação", GetType(String))
            Tlb.Columns.Add("Beneficiario de Prestação Social", GetType(String))
            Tlb.Columns.Add("Número de Processo Interno", GetType(String))
            Tlb.Columns.Add("Data de fim real do participante na operação", GetType(String))
            Tlb.Columns.Add("4 Semanas - Morada", GetType(String))
            Tlb.Columns.Add("4 Semanas - Código Postal", GetType(String))
            Tlb.Columns.Add("4 Semanas - Telefone", GetType(String))
            Tlb.Columns.Add("4 Semanas - Email", GetType(String))
            Tlb.Columns.Add("4 Semanas - Habilitações", GetType(String))
            Tlb.Columns.Add("4 Semanas - Situação Face Emprego", GetType(String))
            Tlb.Columns.Add("4 Semanas - Nível Qualificação", GetType(String))
            Tlb.Columns.Add("4 Semanas - Está a estudar", GetType(String))
            Tlb.Columns.Add("4 Semanas - Procura emprego após terminada a participação", GetType(String))
            Tlb.Columns.Add("4 Semanas - Recebeu uma oferta de Emprego", GetType(String))

            Tlb.AcceptChanges()

            ' Returns only the headers when the class, school year or calendar year is zero, when
            ' either date is MinValue or 1 January 1900, or when the start date is after the end
            ' date.
            If IDTurma = 0 OrElse AnoLectivo = 0 OrElse AnoCivil = 0 OrElse DataInicio.IsIn(DateTime.MinValue, New DateTime(1900, 1, 1)) OrElse DataFim.IsIn(DateTime.MinValue, New DateTime(1900, 1, 1)) OrElse DataInicio > DataFim Then
                Return Tlb
            End If

            ' The class's subjects feed ImprimirMapa084, whose rows carry NProcesso, TotalH and
            ' TotalD. Each student's hours and days are summed from those rows.
            ' ContaFaltasRecuperacao is passed through to it unchanged.
            Dim ListaDisciplinas = (New TurmaServiceNovoLayout).DaListaDeDisciplinasNaTurma(IDTurma, False, True)
            Dim DTMapa2017 = (New ImpressoesService).ImprimirMapa084(ListaDisciplinas, IDTurma, DataInicio.Date(), DataFim.Date(), False, 3, True, ContaFaltasRecuperacao, False)

            Dim ListaAlunos = (New TurmaService).DaListaAlunosTurma(IDTurma)
            ' Identity records are fetched once for the distinct student ids and keyed by student.
            ' Enrolments are handled the same way in the next step, keyed by enrolment.
            Dim ListaHashAlunos = UtilService.DaIdentAlunos(ListaAlunos.Select(Function(a) a.FK_Aluno).Distinct())

            Dim ListaHashMatriculas = UtilService.HashMatricula(ListaAlunos.Select(Function(a) a.FK_Matricula).Distinct())

            ' Postal codes are loaded only for the distinct postal ids found among the students'
            ' identities, so the loop reads them from memory.
            Dim ListaHashCodigosPostais = UtilService.HashCodigoPostal(ListaHashAlunos.Values.Select(Function(a) a.Id_Codigo_Postal).Distinct())
            ' The correspondence list is built once per call and searched with Find for each
            ' student.
            Dim ListaCorresp = DaCorrespondenciaNacionalidadesFSE_MISI()
            Dim NomeCurso As String = (New CurriculosService).DaNomeCursoDaTurma(IDTurma)
            Dim NomeTurma = (New TurmaService).DaNomeTurmaComAno(IDTurma, " ", "")
            Dim AnosTurma = (New TurmaServiceNovoLayout).VerificaAnoTurmaPelaTurma(IDTurma)
            Dim Ciclo As String = ""
            Dim TipoCEF As String = "Curso de Educação e Formação"

            ' Only the first branch whose level flag is set applies. For example, a class flagged
            ' CEF_3Ciclo and CEF_2 gets Ciclo "3 - 2º ciclo (6º ano)" and "Curso de Educação e
            ' Formação Tipo 2". A class with none of these flags keeps an empty Ciclo and the base
            ' course text.
            If AnosTurma(NivelEnsino.CEF_2Ciclo) Then
                Ciclo = "2 - 1º ciclo (4º ano)"
                TipoCEF &= " Tipo 1"
            ElseIf AnosTurma(NivelEnsino.CEF_3Ciclo) Then
                Ciclo = "3 - 2º ciclo (6º ano)"
                If AnosTurma(NivelEnsino.CEF_2) Then
                    TipoCEF &= " Tipo 2"
                Else
                    TipoCEF &= " Tipo 3"
                End If
            ElseIf AnosTurma(NivelEnsino.CEF_Secundario) Then
                Ciclo = "4 - 3º ciclo (9º ano)"
                If AnosTurma(NivelEnsino.CEF_4) Then
                    TipoCEF &= " Tipo 4"
                ElseIf AnosTurma(NivelEnsino.CEF_5) Then
                    TipoCEF &= " Tipo 5"
                ElseIf AnosTurma(NivelEnsino.CEF_6) Then
                    TipoCEF &= " Tipo 6"
                ElseIf AnosTurma(NivelEnsino.CEF_CFC) Then
                    TipoCEF &= " Curso de Formação Complementar"
                End If
            End If

            ' Iterates the class list in its own order. A student listed twice produces two rows,
            ' because only the identity and enrolment lookups are deduplicated.
            For Each DTOAluno In ListaAlunos
                Dim ident = ListaHashAlunos.Try(DTOAluno.FK_Aluno, New DALIDENT.IdentAluno)
                ' A student whose enrolment is missing gets a fresh Matricula object. Its IsNew
                ' check skips the social-support tier, and the rest of the row is still written.
                Dim INMatricula = ListaHashMatriculas.Try(DTOAluno.FK_Matricula, New DALENSINOBASICO.Matricula)

                ' Students without an identity record get no row.
                If ident.IsNew Then
                    Continue For
                End If

                Dim Codigo As String = ""
                Dim TipoDoc As String = "1 - BI"
                Dim sNascimento As String = ""
                Dim SGenero As String = ""
                Dim SCodPostal As String = ""
                ' "99 - Outra" stays when the nationality is absent or has no entry in the
                ' correspondence list.
                Dim SNacionalidade As String = "99 - Outra"
                Dim Beneficiario As Boolean = False
                Dim TotalHor As Double = 0.0
                Dim TotalHorRF As Double = 0.0
                Dim TotalDias As Integer = 0
                Dim TotalDiasRF As Integer = 0
                Dim TotalHorasFormacao2 As Integer = 0
                Dim NFiscal As String = ""
                ' A tax number of 0 is treated like a missing one and leaves the NIF cell blank.
                If ident.NFiscalHasValue AndAlso ident.NFiscal <> 0 Then
                    NFiscal = ident.NFiscal
                End If
                If Not ident.OutroDocIdent Is DBNull.Value Then
                    Codigo = ident.OutroDocIdent
                End If
                ' Document type 1 becomes BI, 3 becomes passport, 5 becomes citizen card, and any
                ' other value, or no value, becomes "2 - Outros". The document number printed
                ' alongside is always OutroDocIdent.
                If ident.Id_TipoDocIdentHasValue Then
                    Select Case ident.Id_TipoDocIdent
                        Case 1
                            TipoDoc = "1 - BI"
                        Case 3
                            TipoDoc = "4 - Passaporte"
                        Case 5
                            TipoDoc = "5 - Cartão de Cidadão"
                        Case Else
                            TipoDoc = "2 - Outros"
                    End Select
                Else
                    TipoDoc = "2 - Outros"
                End If

                If ident.NascimentoHasValue Then
                    ' The birth date is written as year, month and day with zero padding. The
                    ' caller's Plica is placed in front of it when the cell is added.
                    sNascimento = ident.Nascimento.To_yyyymmdd_ZeroPadded()
                End If
                ' Any value other than "F", including a blank one, is reported as male.
                If ident.Sexo = "F" Then
                    SGenero = "F - Feminino"
                Else
                    SGenero = "M - Masculino"
                End If
                If ident.Id_Codigo_PostalHasValue Then
                    ' The postal code comes from the batched dictionary. A code that was not
                    ' loaded falls back to a new record, which IsNew turns into a blank cell.
                    Dim CPident = ListaHashCodigosPostais.Try(ident.Id_Codigo_Postal, New DALMISI.T_Codigos_Postai)
                    SCodPostal = If(CPident.IsNew, "", CPident.Codigo & "-" & CPident.CP3)
                End If


                If ident.Id_NacionalidadeHasValue Then
                    ' Find returns the first entry whose MISI key equals the student's nationality
                    ' id; for example, 620 gives "9 - Portugal".
                    Dim Corresp = ListaCorresp.Find(Function(x) x.FK_Misi = ident.Id_Nacionalidade)
                    If Not Corresp Is Nothing Then
                        SNacionalidade = Corresp.CodigoFSE & " - " & Corresp.Designacao
                    End If
                End If

                Dim InicioMatricula As DateTime = DataInicio
                If Not INMatricula.IsNew Then
                    ' Any of the nine listed social-support tier codes marks the student as a
                    ' beneficiary, and any other code leaves the flag False. The three Case
                    ' branches set the same value.
                    If Not INMatricula.EscalaoAse Is DBNull.Value Then
                        Select Case INMatricula.EscalaoAse
                            Case "NEEA", "A", "POPHA"
                                Beneficiario = True
                            Case "NEEB", "B", "POPHB"
                                Beneficiario = True
                            Case "NEEC", "C", "POPHC"
                                Beneficiario = True
                        End Select
                    End If
                    If INMatricula.DataInicioContratoHasValue AndAlso INMatricula.DataInicioContrato > DataInicio Then
                        InicioMatricula = INMatricula.DataInicioContrato
                    End If
                End If

                ' The map rows are filtered by the student's process number. TotalH is added into
                ' TotalHor and TotalD into TotalHorasFormacao2, so a student missing from the map
                ' gets 0 for both.
                For Each mapaRow As DataRow In DTMapa2017.Select("NProcesso = " & ident.NumeroProcesso)
                    TotalHor += mapaRow.Try(Of Double)("TotalH", 0.0)
                    TotalHorasFormacao2 += mapaRow.Try("TotalD", 0)
                Next
                ' Rounding is applied once to the summed hours, not to each map row.
                TotalHor = UtilProf.ArredondaParaValoresFSE(TotalHor)
                ' PCT hours and PCT days are fixed at zero in this export, so the total days cell
                ' equals the classroom days.
                TotalHorRF = 0
                TotalDiasRF = 0

                Dim CursoEFR As String = MatService.ListarMencaoByIdMatricula(INMatricula.Pk_Matricula, IDTurma).ToLower()
                Dim Aproveit = "2 - Em formação"
                Select Case CursoEFR
                    Case "transita"
                        Aproveit = "3 - Transitou de ano curricular"
                    Case "não transita"
                        Aproveit = "4 - Retido no ano curricular"

                    Case "aprovado"
                        Aproveit = "7 - Aprovado"
                    Case "não aprovado"
                        Aproveit = "6 - Reprovado"
                End Select

                If GlobalUtilService.GetSituacoesMatriculado().Contains(DTOAluno.FK_SituacaoMatricula) = False Then
                    Aproveit = "5 - Desistente"
                End If

                ' Values are added in column order and converted to text by the List(Of String).
                ' The inline comments below mark which column each value fills.
                Dim filaExcel As New List(Of String)
                filaExcel.Add("I - Criar")
                filaExcel.Add(NomeCurso)
                filaExcel.Add(NomeTurma)
                filaExcel.Add(NFiscal)
                filaExcel.Add(ident.SubsidioNumero)
                filaExcel.Add(TipoDoc)
                filaExcel.Add(Codigo)
                filaExcel.Add(ident.Nome)
                filaExcel.Add(SGenero)
                filaExcel.Add(Plica & sNascimento)
                filaExcel.Add(SNacionalidade)
                ' Only the CR LF pair is removed from the residence, which keeps the address on
                ' one line. A lone CR or LF is left in place.
                filaExcel.Add(Replace(ident.Residencia, Chr(13) & Chr(10), ""))
                filaExcel.Add(SCodPostal)
                filaExcel.Add(ident.Telemovel)
                filaExcel.Add(ident.Email)
                ' The class level computed before the loop fills the Habilitações column.
                filaExcel.Add(Ciclo)
                filaExcel.Add("8 - Inactivos - A frequentarem acções de educação ou formação")
                ' These 24 blanks cover the columns from the start date of the employment
                ' situation through the professional category.
                filaExcel.Add("")
                filaExcel.Add("")
                filaExcel.Add("")
                filaExcel.Add("")
                filaExcel.Add("")
                filaExcel.Add("")
                filaExcel.Add("")
                filaExcel.Add("")
                filaExcel.Add("")
                filaExcel.Add("")
                filaExcel.Add("")
                filaExcel.Add("")
                filaExcel.Add("")
                filaExcel.Add("")
                filaExcel.Add("")
                filaExcel.Add("")
                filaExcel.Add("")
                filaExcel.Add("")
                filaExcel.Add("")
                filaExcel.Add("")
                filaExcel.Add("")
                filaExcel.Add("")
                filaExcel.Add("")
                filaExcel.Add("")
                ' The beneficiary flag fills the school social-support column, and the CEF type
                ' text that follows fills the education level column.
                filaExcel.Add(If(Beneficiario, "S - Sim", "N - Não"))
                filaExcel.Add(TipoCEF)
                filaExcel.Add("") 'Grupo Docência
                filaExcel.Add(AnoCivil) 'Ano Realização
                ' Classroom hours are the rounded map total. The days cell holds the summed
                ' TotalD, and total days add the PCT days, which are zero here.
                filaExcel.Add(TotalHor) 'Horas Form Sala
                filaExcel.Add("") 'Escola
                filaExcel.Add("") 'Empresa
                filaExcel.Add("") 'Praticas Simuladas
                filaExcel.Add("") 'Horas Form Complementar
                filaExcel.Add(TotalHorRF) 'Horas Form PCT
                filaExcel.Add("") 'Consultoria
                filaExcel.Add("") 'sinc
                filaExcel.Add("") 'assinc
                filaExcel.Add("") 'estrangeiro
                filaExcel.Add("") 'HLab
                filaExcel.Add("") 'HPós
                filaExcel.Add("") 'TIC
                filaExcel.Add("") 'IO
                filaExcel.Add("") 'Amb
                filaExcel.Add(TotalHorasFormacao2) 'Dias Form Sala
                filaExcel.Add(TotalDiasRF) 'Dias Form PCT
                filaExcel.Add("") 'Dias Consultoria
                filaExcel.Add("") 'Dias Estrangeiro
                filaExcel.Add("") 'Dias Form (Hor Laboral)
                filaExcel.Add("") 'Dias Form (Hor Pós-Laboral)
                filaExcel.Add(TotalHorasFormacao2 + TotalDiasRF) 'Total Dias Formação
                ' These 13 blanks cover the columns from the social benefit flag through the
                ' four-week follow-up fields, completing the 80 values.
                filaExcel.Add("")
                filaExcel.Add("")
                filaExcel.Add("")
                filaExcel.Add("")
                filaExcel.Add("")
                filaExcel.Add("")
                filaExcel.Add("")
                filaExcel.Add("")
                filaExcel.Add("")
                filaExcel.Add("")
                filaExcel.Add("")
                filaExcel.Add("")
                filaExcel.Add("")

                ' ToArray hands the 80 strings to Rows.Add in the same order as the columns.
                Tlb.Rows.Add(filaExcel.ToArray())
                Tlb.AcceptChanges()
            Next

            Return Tlb
        End Function

        ''' <summary>
        ''' Builds one execution row per student. Classroom hours and days come from the attendance
        ''' map, and PCT hours and days come from the CEF/ECT enrolment attendance records. The
        ''' school details are supplied by the caller. Nationality goes through the correspondence
        ''' list to the FSE nationality list by name, and a student's contact falls back to the
        ''' guardian's mobile when the student has none.
        ''' </summary>
        Public Shared Function PreencheInformacaoExcelDadosExecucaoFisica(
                                                                             IDTurma As Integer, AnoLectivo As Integer, AnoCivil As Integer, DataInicio As DateTime, DataFim As DateTime,
                                                                             Plica As String, ContaFaltasRecuperacao As Boolean,
                                                                             CodigoEscolaMISI As String, NomeEscola As String, CodPostalEscola As String, NIFEscola As String
                                                                         ) As DataTable
            Dim Tlb As New DataTable
            Dim GlobalUtilService As New GLOBAL_.UtilService()
            Dim UtilProf As New BriteRix.DAL.UtilService
            Dim FSEService As New BriteRix.DAL.FSEService
            Dim MatService As New MatriculasNovoLayoutService()


            ' There are 87 columns. The student loop adds exactly 87 values, counting one from
            ' each of the two document If/Else blocks, so any column change needs the matching
            ' Add.
            Tlb.Columns.Add("Gestão Registo", GetType(String))
            Tlb.Columns.Add("Código Participante", GetType(String))
            Tlb.Columns.Add("Nº Atividade", GetType(String))
            Tlb.Columns.Add("Nº Área de Formação", GetType(String))
            Tlb.Columns.Add("Curso/Ação", GetType(String))
            Tlb.Columns.Add("NIF", GetType(String))
            Tlb.Columns.Add("NISS", GetType(String))
            Tlb.Columns.Add("N.º Pedido de Proteção Internacional", GetType(String))
            Tlb.Columns.Add("N.º Autorização de Residência", GetType(String))
            Tlb.Columns.Add("N.º Passaporte", GetType(String))
            Tlb.Columns.Add("Tipo de Autorização de Residência", GetType(String))
            Tlb.Columns.Add("Data de Nascimento", GetType(String))
            Tlb.Columns.Add("Nome", GetType(String))
            Tlb.Columns.Add("Género", GetType(String))
            Tlb.Columns.Add("Nacionalidade", GetType(String))
            Tlb.Columns.Add("Código postal", GetType(String))
            Tlb.Columns.Add("Contatos - Telefone", GetType(String))
            Tlb.Columns.Add("Contatos - E-mail", GetType(String))
            Tlb.Columns.Add("Data de Inicio da participação", GetType(String))
            Tlb.Columns.Add("Data de fim da participação", GetType(String))
            Tlb.Columns.Add("Situação", GetType(String))
            Tlb.Columns.Add("Situação Face ao Emprego à entrada", GetType(String))
            Tlb.Columns.Add("Situação Face ao Emprego à saída", GetType(String))
            Tlb.Columns.Add("Vínculo Contratual", GetType(String))
            Tlb.Columns.Add("Classificação Portuguesa das Profissões (CPP)", GetType(String))
            Tlb.Columns.Add("Habilitações Literárias à entrada", GetType(String))
            Tlb.Columns.Add("Habilitações Literárias à saída", GetType(String))
            Tlb.Columns.Add("Nivel QNQ à entrada", GetType(String))
            Tlb.Columns.Add("Nivel QNQ à saída", GetType(String))
            Tlb.Columns.Add("Procura emprego após terminada a participação", GetType(String))
            Tlb.Columns.Add("Estuda ou frequenta ação de formação no momento entrada", GetType(String))
            Tlb.Columns.Add("Estuda ou frequenta ação de formação terminada a participação", GetType(String))
            Tlb.Columns.Add("Número SIGO", GetType(String))
            Tlb.Columns.Add("Número Processo Interno", GetType(String))
            Tlb.Columns.Add("Data de inicio do apoio", GetType(String))
            Tlb.Columns.Add("Data de fim do apoio", GetType(String))
            Tlb.Columns.Add("Tipo Enquadramento", GetType(String))
            Tlb.Columns.Add("Enquadramento", GetType(String))
            Tlb.Columns.Add("Data de início", GetType(String))
            Tlb.Columns.Add("Data de fim", GetType(String))
            Tlb.Columns.Add("Duração (meses)", GetType(String))
            Tlb.Columns.Add("Ano", GetType(String))
            Tlb.Columns.Add("Tipo  Entidade Enquadradora", GetType(String))
            Tlb.Columns.Add("NIF  Entidade Enquadradora", GetType(String))
            Tlb.Columns.Add("Designação Entidade Enquadradora", GetType(String))
            Tlb.Columns.Add("Codigo UO", GetType(String))
            Tlb.Columns.Add("Codigo IES", GetType(String))
            Tlb.Columns.Add("País Entidade Enquadradora", GetType(String))
            Tlb.Columns.Add("Área de Estudo CNAEF", GetType(String))
            Tlb.Columns.Add("Área Científica (Frascati)", GetType(String))
            Tlb.Columns.Add("Código Postal do local de realização da atividade", GetType(String))
            Tlb.Columns.Add("País de realização da Atividade", GetType(String))
            Tlb.Columns.Add("Horas Sala", GetType(String))
            Tlb.Columns.Add("Horas PCT", GetType(String))
            Tlb.Columns.Add("Horas PS", GetType(String))
            Tlb.Columns.Add("Horas Consultoria", GetType(String))
            Tlb.Columns.Add("Horas Mediação", GetType(String))
            Tlb.Columns.Add("Horas E-Learning", GetType(String))
            Tlb.Columns.Add("Horas B-Learning", GetType(String))
            Tlb.Columns.Add("Horas presencial", GetType(String))
            Tlb.Columns.Add("Horas online (presencial)", GetType(String))
            Tlb.Columns.Add("Horas Síncronas", GetType(String))
            Tlb.Columns.Add("Horas Assíncronas", GetType(String))
            Tlb.Columns.Add("Horas (Hor Laboral)", GetType(String))
            Tlb.Columns.Add("Horas (Hor Pós-Laboral)", GetType(String))
            Tlb.Columns.Add("Dias Sala", GetType(String))
            Tlb.Columns.Add("Dias PCT", GetType(String))
            Tlb.Columns.Add("Dias PS", GetType(String))
            Tlb.Columns.Add("Dias Consultoria", GetType(String))
            Tlb.Columns.Add("Dias Mediação", GetType(String))
            Tlb.Columns.Add("Dias E-Learning", GetType(String))
            Tlb.Columns.Add("Dias B-Learning", GetType(String))
            Tlb.Columns.Add("Dias Presencial", GetType(String))
            Tlb.Columns.Add("Dias Online (Presencial)", GetType(String))
            Tlb.Columns.Add("Dias Síncrona", GetType(String))
            Tlb.Columns.Add("Dias Assíncrona", GetType(String))
            Tlb.Columns.Add("Dias (Hor Laboral)", GetType(String))
            Tlb.Columns.Add("Dias (Hor Pós-Laboral)", GetType(String))
            Tlb.Columns.Add("Data de Inscrição", GetType(String))
            Tlb.Columns.Add("Data de Encaminhamento", GetType(String))
            Tlb.Columns.Add("Modalidade de Encaminhamento", GetType(String))
            Tlb.Columns.Add("Data de Entrada em Processo de RVCC", GetType(String))
            Tlb.Columns.Add("Data de Certificação Parcial Escolar", GetType(String))
            Tlb.Columns.Add("Data de Certificação Total Escolar", GetType(String))
            Tlb.Columns.Add("Data de Certificação Parcial Profissional", GetType(String))
            Tlb.Columns.Add("Data de Certificação Total Profissional", GetType(String))
            Tlb.Columns.Add("Justificação das alterações", GetType(String))
            Tlb.AcceptChanges()

            ' Uses the same guard as the trainee export: zero ids or years, sentinel dates, or an
            ' inverted range return the header-only table.
            If IDTurma = 0 OrElse AnoLectivo = 0 OrElse AnoCivil = 0 OrElse DataInicio.IsIn(DateTime.MinValue, New DateTime(1900, 1, 1)) OrElse DataFim.IsIn(DateTime.MinValue, New DateTime(1900, 1, 1)) OrElse DataInicio > DataFim Then
                Return Tlb
            End If

            ' These two FSE lists are read as tuples. Nationalities are compared on Item3 and
            ' printed as Item1 and Item2, while areas of formation are matched on Item1 and
            ' labelled with Item2.
            Dim ListaNacionalidades = FSEService.GetNacionalidades()
            Dim ListaAreasFormacao = FSEService.GetAreasFormacao()


            Dim CodAreaFormacao = ""

            ' Takes one area-of-formation key from the course linked to the class through its
            ' curricular matrix and offer. TOP(1) keeps it to a single value even if several
            ' offers match.
            Dim SQLAreaFormacao As String = "select top(1) C_Curso.FK_CEFAreaFormacao "
            SQLAreaFormacao &= "from C_Curso inner join "
            SQLAreaFormacao &= "C_MatrizCurricular on fk_curso = pk_curso inner join "
            SQLAreaFormacao &= "M_OfertaCurricular on PK_MatrizCurricular = FK_MatrizCurricular "
            SQLAreaFormacao &= "where (FK_Turma = @FKturma)"
            Dim DTAreaFormacao = SQL.Q(BdItem.Inovar, SQLAreaFormacao, SQL.Parameter("FKTurma", IDTurma))
            ' Each step must succeed for the cell to be filled: a row, a key above 0, an existing
            ' area record, and a code found in the FSE list. For example, a CodigoME found there
            ' gives "CodigoME - name". If any step fails, CodAreaFormacao stays blank for every
            ' student.
            If DTAreaFormacao.Rows.Count > 0 Then
                Dim areaFormacaoId = DTAreaFormacao.Rows(0).Try("FK_CEFAreaFormacao", 0)
                If areaFormacaoId > 0 Then
                    Dim areaFormacaoCEF As New DALMISI.AreaFormacao(areaFormacaoId)
                    If Not areaFormacaoCEF.IsNew Then
                        Dim areaFormacaoFSE = ListaAreasFormacao.FirstOrDefault(Function(x) x.Item1 = areaFormacaoCEF.CodigoME)
                        If areaFormacaoFSE IsNot Nothing Then
                            CodAreaFormacao = areaFormacaoCEF.CodigoME & " - " & areaFormacaoFSE.Item2
                        End If
                    End If
                End If
            End If

            Dim ListaAlunos = (New TurmaService).DaListaAlunosTurma(IDTurma)
            ' Distinct student ids feed the single IN list of the attendance query. Unlike the
            ' teacher export, this list is not split into groups.
            Dim ListaAlunosIDs = ListaAlunos.Select(Function(x) x.FK_Aluno).Distinct().ToList()

            Dim ListaDisciplinas = (New TurmaServiceNovoLayout).DaListaDeDisciplinasNaTurma(IDTurma, False, True)
            ' Builds the same attendance map as the trainee export, from which classroom hours and
            ' days are summed per NProcesso.
            Dim DTMapa2017 = (New ImpressoesService).ImprimirMapa084(ListaDisciplinas, IDTurma, DataInicio.Date(), DataFim.Date(), False, 3, True, ContaFaltasRecuperacao, False)

            Dim CursoId = (New CurriculosService).DaPKCursoPelaTurma(IDTurma)

            '-------------------------------------------------------------------------
            Dim SQLAssid As String = "SELECT " & MatriculaAlunoAssiduidadeCEFECT.HorasColumn.QualifiedName & ", " & MatriculaAlunoAssiduidadeCEFECT.DataColumn.QualifiedName & ", " & MatriculaAlunoCEFECT.Fk_AlunoColumn.QualifiedName & " "
            ' Collects the hours and date of every attendance entry for this course, for the
            ' class's students, within the date range. Each row also carries FK_Aluno, so the loop
            ' can filter by student in memory.
            SQLAssid &= "FROM " & DALENSINOBASICO.Tables.MatriculaAlunoCEFECT & " INNER JOIN "
            SQLAssid &= DALENSINOBASICO.Tables.MatriculaAlunoAssiduidadeCEFECT & " ON "
            SQLAssid &= MatriculaAlunoCEFECT.Pk_MatriculaAlunoCEFECTColumn.QualifiedName & " = " & MatriculaAlunoAssiduidadeCEFECT.Fk_MatriculaAlunoCEFECTColumn.QualifiedName & " "
            SQLAssid &= "WHERE (" & MatriculaAlunoCEFECT.Fk_CursoColumn.QualifiedName & " = @FKCurso) AND "
            SQLAssid &= "(" & MatriculaAlunoCEFECT.Fk_AlunoColumn.QualifiedName & " IN " & GLOBAL_.UtilService.BuildIN(ListaAlunosIDs, "") & ") AND "
            SQLAssid &= "(" & GlobalUtilService.SQLIsBetweenParam(MatriculaAlunoAssiduidadeCEFECT.DataColumn.QualifiedName, "dataInicio", "dataTermo") & ") "


            ' Dates are passed with .Date. The placeholder names dataInicio and dataTermo must
            ' match those given to SQLIsBetweenParam.
            Dim DTAssiduidade = SQL.Q(BdItem.Inovar, SQLAssid, SQL.Parameter("FKCurso", CursoId), SQL.Parameter("dataInicio", DataInicio.Date), SQL.Parameter("dataTermo", DataFim.Date))

            '-------------------------------------------------------------------------

            Dim ListaHashAlunos = UtilService.DaIdentAlunos(ListaAlunos.Select(Function(a) a.FK_Aluno).Distinct())

            ' Enrolments are keyed by enrolment id. They supply the registration date, the
            ' situation date and the guardian reference used later in the loop.
            Dim ListaHashMatriculas = UtilService.HashMatricula(ListaAlunos.Select(Function(a) a.FK_Matricula).Distinct())

            Dim ListaHashCodigosPostais = UtilService.HashCodigoPostal(ListaHashAlunos.Values.Select(Function(a) a.Id_Codigo_Postal).Distinct())
            Dim ListaCorresp = DaCorrespondenciaNacionalidadesFSE_MISI()
            Dim NomeCurso As String = (New CurriculosService).DaNomeCursoDaTurma(IDTurma)
            Dim AnosTurma = (New TurmaServiceNovoLayout).VerificaAnoTurmaPelaTurma(IDTurma)
            Dim Ciclo As String = ""

            ' The "Ano" cell gets "6", "9" or "10" from the first level flag that is set, and
            ' stays empty when none is.
            If AnosTurma(NivelEnsino.CEF_2Ciclo) Then
                Ciclo = "6"
            ElseIf AnosTurma(NivelEnsino.CEF_3Ciclo) Then
                Ciclo = "9"
            ElseIf AnosTurma(NivelEnsino.CEF_Secundario) Then
                Ciclo = "10"
            End If

            Dim DataInscricao As String = ""
            ' The planned end is 31 August of the year after AnoLectivo; for example, 2023 gives
            ' 31 August 2024.
            Dim DataFimPrevista As String = (New DateTime(AnoLectivo + 1, 8, 31)).To_ddmmyyyy_ZeroPadded()
            Dim DataFimSituacaoMatricula As String = DataFimPrevista

            For Each DTOAluno In ListaAlunos
                Dim ident = ListaHashAlunos.Try(DTOAluno.FK_Aluno, New DALIDENT.IdentAluno)
                Dim INMatricula = ListaHashMatriculas.Try(DTOAluno.FK_Matricula, New DALENSINOBASICO.Matricula)

                If ident.IsNew Then
                    Continue For
                End If

                ' These two values are declared outside the loop, so they are reset here.
                ' Otherwise one student's dates would carry over to the next student.
                DataInscricao = ""
                DataFimSituacaoMatricula = DataFimPrevista

                Dim DataNascimento As String = ""
                Dim SGenero As String = ""
                Dim CodPostal As String = ""
                Dim SNacionalidade As String = ""
                Dim TotalHor As Double = 0.0
                Dim TotalHorRF As Double = 0.0
                Dim TotalDias As Integer = 0
                Dim TotalDiasRF As Integer = 0
                Dim TotalHorasFormacao2 As Integer = 0
                Dim NFiscal As String = ""

                If ident.NFiscalHasValue AndAlso ident.NFiscal <> 0 Then
                    NFiscal = ident.NFiscal
                End If

                If ident.NascimentoHasValue Then
                    ' This export writes the birth date day-first, unlike the year-first format of
                    ' the trainee export.
                    DataNascimento = ident.Nascimento.To_ddmmyyyy_ZeroPadded()
                End If
                If ident.Sexo = "F" Then
                    SGenero = "2 - Mulheres"
                Else
                    SGenero = "1 - Homens"
                End If
                ' The postal code is loaded one record per student here, and only for ids above 0.
                ' A missing or zero id leaves it blank.
                If ident.Id_Codigo_PostalHasValue AndAlso ident.Id_Codigo_Postal > 0 Then
                    Dim CP As New DALMISI.T_Codigos_Postai(ident.Id_Codigo_Postal)
                    CodPostal = CP.Codigo & "-" & CP.CP3
                End If


                If ident.Id_NacionalidadeHasValue Then
                    Dim Corresp = ListaCorresp.Find(Function(x) x.FK_Misi = ident.Id_Nacionalidade)
                    If Not Corresp Is Nothing Then
                        ' Two-step mapping: the student's MISI id finds a correspondence entry,
                        ' and that entry's designation is matched to the FSE list after
                        ' StripAccents and ToUpper on both sides. A failure at either step leaves
                        ' the nationality blank.
                        Dim Nacionalidade = ListaNacionalidades.FirstOrDefault(Function(x) StripAccents(x.Item3).ToUpper = StripAccents(Corresp.Designacao).ToUpper)
                        If Not Nacionalidade Is Nothing Then
                            SNacionalidade = Nacionalidade.Item1 & " - " & Nacionalidade.Item2
                        End If
                    End If
                End If

                ' The registration date fills "Data de Inicio da participação" and stays blank
                ' without an enrolment date.
                If INMatricula.DataMatriculaHasValue Then
                    DataInscricao = INMatricula.DataMatricula.To_ddmmyyyy_ZeroPadded()
                End If

                ' A situation date in 1900 is treated as no date, so the planned 31 August end is
                ' kept.
                If INMatricula.DataSituacaoDaMatriculaHasValue AndAlso INMatricula.DataSituacaoDaMatricula.Year <> 1900 Then
                    Dim dataRF As DateTime = INMatricula.DataSituacaoDaMatricula
                    DataFimSituacaoMatricula = dataRF.Date().To_ddmmyyyy_ZeroPadded()
                End If

                ' Same map summation as the trainee export: TotalH gives classroom hours, which
                ' are then rounded, and TotalD gives classroom days.
                For Each mapaRow In DTMapa2017.Select("NProcesso = " & ident.NumeroProcesso)
                    TotalHor += mapaRow.Try(Of Double)("TotalH", 0.0)
                    TotalHorasFormacao2 += mapaRow.Try("TotalD", 0)
                Next
                TotalHor = UtilProf.ArredondaParaValoresFSE(TotalHor)
                TotalHorRF = 0.0
                TotalDiasRF = 0

                'horas e dias presenciais
                Dim HorasTotalTemp As New TimeSpan
                ' Attendance hours are grouped by calendar date so that days can be counted by the
                ' hours given on each date.
                Dim dicDiasHoras As New Dictionary(Of DateTime, TimeSpan)

                For Each assidRow In DTAssiduidade.Select("FK_Aluno = " & ident.Pk_IdentAluno)
                    ' Horas is read as whole hours. A missing value counts as 0, and a missing
                    ' date falls into the 1 January 1900 bucket.
                    Dim horas As New TimeSpan(assidRow.Try("Horas", 0), 0, 0)
                    HorasTotalTemp += horas
                    Dim data As DateTime = assidRow.Try("Data", New DateTime(1900, 1, 1))
                    Dim dataDate As Date = data.Date()

                    If Not dicDiasHoras.ContainsKey(dataDate) Then
                        dicDiasHoras(dataDate) = horas
                    Else
                        dicDiasHoras(dataDate) += horas
                    End If
                Next

                ' For example, 4 hours on one date, 2 + 2 on a second, and 2 on a third give
                ' TotalHorRF = 10. The dates hold 4, 4 and 2 hours, so TotalDiasRF = 2.
                TotalHorRF = HorasTotalTemp.TotalHours()
                Dim temp As Dictionary(Of DateTime, TimeSpan) = dicDiasHoras
                ' A date counts as a PCT day only when its summed hours reach at least 3.0.
                TotalDiasRF = temp.CountW(Function(kvp) kvp.Value.TotalHours >= 3.0)

                ' Only the mentions "transita" and "aprovado" change the situation. Any other
                ' mention, or none, keeps "2 - Em Execução".
                Dim CursoEFR As String = MatService.ListarMencaoByIdMatricula(INMatricula.Pk_Matricula, IDTurma).ToLower()
                Dim TipoSituacao = "2 - Em Execução"
                Select Case CursoEFR
                    Case "transita"
                        TipoSituacao = "3 - Transitou de ano"
                    Case "aprovado"
                        TipoSituacao = "7 - Aprovado/Concluido"
                End Select
                Dim TipoSituacao2017 = "6 - Inativos"

                ' This check runs after the mention mapping, so an enrolment situation outside the
                ' matriculated set becomes "5 - Desistente" whatever the mention says.
                If GlobalUtilService.GetSituacoesMatriculado().Contains(DTOAluno.FK_SituacaoMatricula) = False Then
                    TipoSituacao = "5 - Desistente"
                End If
                ' These values are the same for every student: entry qualification, framing entity
                ' type, country, exit qualification, and, in the row below, the QNQ levels and
                ' employment situations.
                Dim SituacaoEntrada As String = "1 - 2.º ciclo do ensino básico"
                Dim tipoEntidadeEnquadradora As String = "2 - Entidade Formadora"
                Dim Pais As String = "191 - Portugal"
                Dim HabilitacoesSaida As String = "2 - 3.º ciclo do ensino básico obtido no ensino regular ou por percursos de dupla certificação"

                ' When the student's mobile is blank, the guardian linked to the enrolment is
                ' loaded. The guardian's mobile is used if that record exists and the mobile is
                ' not Nothing.
                Dim contacto As String = ident.Telemovel
                If Trim(contacto) = "" Then
                    Dim EE = New DALIDENT.EncarregadoEducacao(INMatricula.Fk_EncarregadoEducacao)
                    If Not EE.IsNew AndAlso Not EE.Telemovel Is Nothing Then
                        contacto = EE.Telemovel
                    End If
                End If

                Dim filaExcel As New List(Of String)

                filaExcel.Add("") 'Gestão Registo
                filaExcel.Add("") ' Código Participante
                filaExcel.Add("") ' Nº Atividade
                filaExcel.Add(CodAreaFormacao) ' Nº Área de Formação
                filaExcel.Add(NomeCurso) ' Curso/Ação
                filaExcel.Add(NFiscal) ' NIF
                filaExcel.Add(ident.SubsidioNumero) ' NISS
                filaExcel.Add("") ' N.º Pedido de Proteção Internacional
                ' OutroDocIdent goes into the residence-permit column only for document type 4,
                ' and into the passport column only for type 3. In every other case both cells are
                ' blank, so each block always adds exactly one value.
                If Not String.IsNullOrEmpty(ident.OutroDocIdent) AndAlso ident.Id_TipoDocIdentHasValue AndAlso ident.Id_TipoDocIdent = 4 Then
                    filaExcel.Add(ident.OutroDocIdent) 'N.º Autorização de Residência
                Else
                    filaExcel.Add("")
                End If
                If Not String.IsNullOrEmpty(ident.OutroDocIdent) AndAlso ident.Id_TipoDocIdentHasValue AndAlso ident.Id_TipoDocIdent = 3 Then
                    filaExcel.Add(ident.OutroDocIdent) 'N.º Passaporte
                Else
                    filaExcel.Add("")
                End If
                filaExcel.Add("") ' Tipo de Autorização de Residência
                filaExcel.Add(Plica & DataNascimento) ' Data de Nascimento
                filaExcel.Add(ident.Nome) ' Nome
                filaExcel.Add(SGenero) ' Género
                filaExcel.Add(SNacionalidade) ' Nacionalidade
                filaExcel.Add(CodPostal) ' Código postal
                filaExcel.Add(contacto) ' Contatos
                ' The e-mail cell uses the institutional address, whereas the trainee export uses
                ' the personal Email field.
                filaExcel.Add(ident.EmailInstitucional) 'E-mail institucional
                filaExcel.Add(DataInscricao) ' Data de Inicio da participação
                filaExcel.Add(DataFimSituacaoMatricula) ' Data de fim da participação
                filaExcel.Add(TipoSituacao) ' Situação
                filaExcel.Add("6 - Inativos") ' Situação Face ao Emprego à entrada
                filaExcel.Add(TipoSituacao2017) ' Situação Face ao Emprego à saída
                filaExcel.Add("") ' Vínculo Contratual
                filaExcel.Add("") ' Classificação Portuguesa das Profissões (CPP)
                filaExcel.Add(SituacaoEntrada) ' Habilitações Literárias à entrada
                filaExcel.Add(HabilitacoesSaida) ' Habilitações Literárias à saída
                filaExcel.Add("2 - Nível Qualificação 2") ' Nivel QNQ à entrada
                filaExcel.Add("4 - Nível Qualificação 4") ' Nivel QNQ à saída
                filaExcel.Add("") ' Procura emprego após terminada a participação
                filaExcel.Add("") ' Estuda ou frequenta ação de formação no momento entrada
                filaExcel.Add("") ' Estuda ou frequenta ação de formação terminada a participação
                filaExcel.Add(ident.NumSigo) ' Número SIGO
                filaExcel.Add(ident.NumeroProcesso) ' Número Processo Interno
                filaExcel.Add("") ' Data de inicio do apoio
                filaExcel.Add("") ' Data de fim do apoio
                filaExcel.Add("") ' Tipo Enquadramento
                filaExcel.Add("") ' Enquadramento
                filaExcel.Add("") ' Data de início
                filaExcel.Add("") ' Data de fim
                filaExcel.Add("") ' Duração (meses)
                ' Holds the "6", "9" or "10" chosen from the class level.
                filaExcel.Add(Ciclo) ' Ano
                filaExcel.Add(tipoEntidadeEnquadradora) ' Tipo  Entidade Enquadradora
                ' The framing entity's NIF, name, code and postal code are taken from the caller's
                ' arguments as given.
                filaExcel.Add(NIFEscola) ' NIF  Entidade Enquadradora
                filaExcel.Add(NomeEscola) ' Designação Entidade Enquadradora
                filaExcel.Add(CodigoEscolaMISI) ' Codigo UO
                filaExcel.Add("") ' Codigo IES
                filaExcel.Add(Pais) ' País Entidade Enquadradora
                filaExcel.Add("") ' Área de Estudo CNAEF
                filaExcel.Add("") ' Área Científica (Frascati)
                filaExcel.Add(CodPostalEscola) ' Código Postal do local de realização da actividade
                filaExcel.Add(Pais) ' País de realização da Actividade
                filaExcel.Add(TotalHor) ' Horas Sala
                ' PCT hours are the unrounded total from the attendance records, while classroom
                ' hours were rounded.
                filaExcel.Add(TotalHorRF) ' Horas PCT
                filaExcel.Add("") ' Horas PS
                filaExcel.Add("") ' Horas Consultoria
                filaExcel.Add("") ' Horas Mediação
                filaExcel.Add("") ' Horas E-Learning
                filaExcel.Add("") ' Horas B-Learning
                ' The in-person total adds classroom and PCT hours; for example, 12.5 + 10 = 22.5.
                filaExcel.Add(TotalHor + TotalHorRF) ' Horas presencial
                filaExcel.Add("") ' Horas online (presencial)
                filaExcel.Add("") ' Horas Síncronas
                filaExcel.Add("") ' Horas Assíncronas
                filaExcel.Add("") ' Horas (Hor Laboral)
                filaExcel.Add("") ' Horas (Hor Pós-Laboral)
                filaExcel.Add(TotalHorasFormacao2) ' Dias Sala
                filaExcel.Add(TotalDiasRF) ' Dias PCT
                filaExcel.Add("") ' Dias PS
                filaExcel.Add("") ' Dias Consultoria
                filaExcel.Add("") ' Dias Mediação
                filaExcel.Add("") ' Dias E-Learning
                filaExcel.Add("") ' Dias B-Learning
                ' The in-person days add classroom days from the map and PCT days counted at 3
                ' hours or more.
                filaExcel.Add(TotalHorasFormacao2 + TotalDiasRF) ' Dias Presencial
                filaExcel.Add("") ' Dias Online (Presencial)
                filaExcel.Add("") ' Dias Síncrona
                filaExcel.Add("") ' Dias Assíncrona
                filaExcel.Add("") ' Dias (Hor Laboral)
                filaExcel.Add("") ' Dias (Hor Pós-Laboral)
                filaExcel.Add("") ' Data de Inscrição
                filaExcel.Add("") ' Data de Encaminhamento
                filaExcel.Add("") ' Modalidade de Encaminhamento
                filaExcel.Add("") ' Data de Entrada em Processo de RVCC
                filaExcel.Add("") ' Data de Certificação Parcial Escolar
                filaExcel.Add("") ' Data de Certificação Total Escolar
                filaExcel.Add("") ' Data de Certificação Parcial Profissional
                filaExcel.Add("") ' Data de Certificação Total Profissional
                filaExcel.Add("") ' Justificação das alterações

                ' The 87 values are added in column order as a single row.
                Tlb.Rows.Add(filaExcel.ToArray())
                Tlb.AcceptChanges()
            Next

            Return Tlb
        End Function


        ''' <summary>
        ''' Creates a new list on every call. Each entry holds an FSE code, a MISI key and a
        ''' designation. Lookups use Find on FK_Misi, so if a key appeared twice the first entry
        ''' would win.
        ''' </summary>
        Public Shared Function DaCorrespondenciaNacionalidadesFSE_MISI() As List(Of CorrespondenciaNacionalidadeFSEMISI)
            Dim ListaCorresp As New List(Of CorrespondenciaNacionalidadeFSEMISI)
            ListaCorresp.Add(New CorrespondenciaNacionalidadeFSEMISI(39, 710, "África do Sul"))
            ListaCorresp.Add(New CorrespondenciaNacionalidadeFSEMISI(3, 276, "Alemanha"))
            ListaCorresp.Add(New CorrespondenciaNacionalidadeFSEMISI(37, 24, "Angola"))
            ListaCorresp.Add(New CorrespondenciaNacionalidadeFSEMISI(58, 36, "Austrália"))
            ListaCorresp.Add(New CorrespondenciaNacionalidadeFSEMISI(15, 40, "Áustria"))
            ListaCorresp.Add(New CorrespondenciaNacionalidadeFSEMISI(11, 56, "Bélgica"))
            ListaCorresp.Add(New CorrespondenciaNacionalidadeFSEMISI(47, 76, "Brasil"))
            ListaCorresp.Add(New CorrespondenciaNacionalidadeFSEMISI(26, 100, "Bulgária"))
            ListaCorresp.Add(New CorrespondenciaNacionalidadeFSEMISI(33, 132, "Cabo Verde"))
            ListaCorresp.Add(New CorrespondenciaNacionalidadeFSEMISI(41, 124, "Canadá"))
            ListaCorresp.Add(New CorrespondenciaNacionalidadeFSEMISI(55, 156, "China"))
            ListaCorresp.Add(New CorrespondenciaNacionalidadeFSEMISI(49, 196, "Chipre"))
            ListaCorresp.Add(New CorrespondenciaNacionalidadeFSEMISI(44, 170, "Colômbia"))
            ListaCorresp.Add(New CorrespondenciaNacionalidadeFSEMISI(56, 410, "Coreia do Sul"))
            ListaCorresp.Add(New CorrespondenciaNacionalidadeFSEMISI(43, 192, "Cuba"))
            ListaCorresp.Add(New CorrespondenciaNacionalidadeFSEMISI(7, 208, "Dinamarca"))
            ListaCorresp.Add(New CorrespondenciaNacionalidadeFSEMISI(32, 818, "Egipto"))
            ListaCorresp.Add(New CorrespondenciaNacionalidadeFSEMISI(23, 703, "Eslováquia"))
            ListaCorresp.Add(New CorrespondenciaNacionalidadeFSEMISI(28, 705, "Eslovénia"))
            ListaCorresp.Add(New CorrespondenciaNacionalidadeFSEMISI(10, 724, "Espanha"))
            ListaCorresp.Add(New CorrespondenciaNacionalidadeFSEMISI(40, 840, "Estados Unidos da América"))
            ListaCorresp.Add(New CorrespondenciaNacionalidadeFSEMISI(19, 233, "Estónia"))
            ListaCorresp.Add(New CorrespondenciaNacionalidadeFSEMISI(14, 246, "Finlândia"))
            ListaCorresp.Add(New CorrespondenciaNacionalidadeFSEMISI(1, 250, "França"))
            ListaCorresp.Add(New CorrespondenciaNacionalidadeFSEMISI(8, 300, "Grécia"))
            ListaCorresp.Add(New CorrespondenciaNacionalidadeFSEMISI(34, 624, "Guiné-Bissau"))
            ListaCorresp.Add(New CorrespondenciaNacionalidadeFSEMISI(2, 528, "Holanda"))
            ListaCorresp.Add(New CorrespondenciaNacionalidadeFSEMISI(24, 348, "Hungria"))
            ListaCorresp.Add(New CorrespondenciaNacionalidadeFSEMISI(53, 356, "Índia"))
            ListaCorresp.Add(New CorrespondenciaNacionalidadeFSEMISI(51, 364, "Irão"))
            ListaCorresp.Add(New CorrespondenciaNacionalidadeFSEMISI(50, 368, "Iraque"))
            ListaCorresp.Add(New CorrespondenciaNacionalidadeFSEMISI(6, 372, "Irlanda"))
            ListaCorresp.Add(New CorrespondenciaNacionalidadeFSEMISI(4, 380, "Itália"))
            ListaCorresp.Add(New CorrespondenciaNacionalidadeFSEMISI(57, 392, "Japão"))
            ListaCorresp.Add(New CorrespondenciaNacionalidadeFSEMISI(20, 440, "Lituânia"))
            ListaCorresp.Add(New CorrespondenciaNacionalidadeFSEMISI(12, 442, "Luxemburgo"))
            ListaCorresp.Add(New CorrespondenciaNacionalidadeFSEMISI(17, 470, "Malta"))
            ListaCorresp.Add(New CorrespondenciaNacionalidadeFSEMISI(30, 504, "Marrocos"))
            ListaCorresp.Add(New CorrespondenciaNacionalidadeFSEMISI(42, 484, "México"))
            ListaCorresp.Add(New CorrespondenciaNacionalidadeFSEMISI(38, 508, "Moçambique"))
            ListaCorresp.Add(New CorrespondenciaNacionalidadeFSEMISI(35, 566, "Nigéria"))
            ' This entry has MISI key 0, so a student whose nationality id is 0 maps to "99 -
            ' Outra" rather than to the default label.
            ListaCorresp.Add(New CorrespondenciaNacionalidadeFSEMISI(99, 0, "Outra"))
            ListaCorresp.Add(New CorrespondenciaNacionalidadeFSEMISI(52, 586, "Paquistão"))
            ListaCorresp.Add(New CorrespondenciaNacionalidadeFSEMISI(46, 604, "Perú"))
            ListaCorresp.Add(New CorrespondenciaNacionalidadeFSEMISI(21, 616, "Polónia"))
            ListaCorresp.Add(New CorrespondenciaNacionalidadeFSEMISI(9, 620, "Portugal"))
            ListaCorresp.Add(New CorrespondenciaNacionalidadeFSEMISI(5, 826, "Reino Unido"))
            ' The key -1 matches only a nationality id of exactly -1.
            ListaCorresp.Add(New CorrespondenciaNacionalidadeFSEMISI(22, -1, "República Checa"))
            ListaCorresp.Add(New CorrespondenciaNacionalidadeFSEMISI(25, 642, "Roménia"))
            ListaCorresp.Add(New CorrespondenciaNacionalidadeFSEMISI(27, 643, "Rússia"))
            ListaCorresp.Add(New CorrespondenciaNacionalidadeFSEMISI(36, 678, "São Tomé e Príncipe"))
            ListaCorresp.Add(New CorrespondenciaNacionalidadeFSEMISI(13, 752, "Suécia"))
            ListaCorresp.Add(New CorrespondenciaNacionalidadeFSEMISI(16, 756, "Suíça"))
            ListaCorresp.Add(New CorrespondenciaNacionalidadeFSEMISI(54, 764, "Tailândia"))
            ListaCorresp.Add(New CorrespondenciaNacionalidadeFSEMISI(31, 788, "Tunísia"))
            ListaCorresp.Add(New CorrespondenciaNacionalidadeFSEMISI(18, 792, "Turquia"))
            ' The key -2 matches only a nationality id of exactly -2.
            ListaCorresp.Add(New CorrespondenciaNacionalidadeFSEMISI(29, -2, "União da Sérvia e do Montenegro"))
            ListaCorresp.Add(New CorrespondenciaNacionalidadeFSEMISI(48, 858, "Uruguai"))
            ListaCorresp.Add(New CorrespondenciaNacionalidadeFSEMISI(45, 862, "Venezuela"))
            Return ListaCorresp
        End Function

#End Region

    End Class

End Namespace
