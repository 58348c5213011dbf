' Produces semicolon-separated absence lines for a municipal export from the FaltasFuncionarios
' records of a set of employees, turning each absence letter into an ELO code through a fixed
' in-memory table. The public function reads full-day absences and hour/half-day absences in two
' separate queries. For each employee it then folds consecutive full-day absences of one letter
' into a start–end line, and writes one single-day line per hour or half-day absence.
' GetMapFaltasELO supplies the letter table, and GetCodFalta_ELO picks one of its two codes per
' employee depending on checkPessoalTemDescontoX. When requested, the keys of the exported rows
' are finally stamped in FK_MunicipioExpFaltasLOG with a value built from today's date.
Imports System.Data.SqlClient
Imports InovarDal.SubSonicHelper.ConnString
Imports MilaLia.Core.CONSTAPPSETTINGS
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Shared
Imports MilaLia.Core.SQL
Imports MilaLia.Notificacoes
Imports MilaLia.Utilizadores
Imports TalroZo.DALDTOs
Imports TalroZo.GLOBAL_.ListaFiltros
Imports TalroZo.GLOBAL_.ModuloService
Imports TalroZo.GLOBAL_.UtilService

Namespace Pessoal
Partial Public Class PessoalMunicipiosService

#Region "Funções verificar Faltas ELO MUNICIPIO"
    ''' <summary>
    ''' Builds one export line per approved absence run or partial-day absence of the given
    ''' employees within DataInicio..DataFim, and marks the exported rows when AtualizarRegistoFalta is True. Returns an empty list
    ''' when LFuncs is empty.
    ''' </summary>
    Function GetFaltasParaMunicipio_ELO(LFuncs As List(Of DTOListaPessoal), DataInicio As DateTime, DataFim As DateTime, AtualizarRegistoFalta As Boolean) As List(Of String)
        Dim L As New List(Of String)
        ' Returning here means the queries below never run with no employees to put in their IN
        ' lists.
        If LFuncs.Count = 0 Then Return L

        ' The map is rebuilt on every call; lookups below take the first entry whose _LetraFalta
        ' matches, and a letter not in the table produces no line.
        Dim MT As List(Of DtoFaltas_ELO) = GetMapFaltasELO()
        ' Duplicates are removed only for the SQL IN lists; the outer loop still walks LFuncs as
        ' given, so an employee listed twice would have its lines written twice.
        Dim Func_PKs = LFuncs.Select(Function(x) x.PK_Pessoal).Distinct.ToList
        Dim SQL As String
        ' Full-day query: only rows with neither hours nor a half-day flag, NULL counting as zero,
        ' so each row falls into exactly one of this set and the hours query below.
        SQL = "SELECT Faltas.CodME, FaltasFuncionarios.Data_Falta, FaltasFuncionarios.ID_Funcionario, Faltas.Letra, FaltasFuncionarios.Horas, FaltasFuncionarios.MeioDia, FaltasFuncionarios.Deferido, FaltasFuncionarios.PK_FaltaFuncionario "
        SQL += "FROM FaltasFuncionarios INNER JOIN "
        SQL += "Faltas ON FaltasFuncionarios.ID_Falta = Faltas.PK_Falta "
        SQL += "WHERE (ISNULL(FaltasFuncionarios.Horas,0) = 0) AND (ISNULL(FaltasFuncionarios.MeioDia,0) = 0) AND (FaltasFuncionarios.Data_Falta BETWEEN @DataInicio AND @DataFim) AND "
        ' The employee keys are concatenated into the SQL text through BuildIN, while the date
        ' bounds go in as parameters reduced to their date part.
        SQL += "(FaltasFuncionarios.ID_Funcionario IN " & BuildIN(Func_PKs, "") & ") "
        SQL += "ORDER BY FaltasFuncionarios.Data_Falta"
        Dim DtFaltas As DataTable = Q(SubsonicProviderHelpers.Pessoal, SQL, Parameter("DataInicio", DataInicio.Date), Parameter("DataFim", DataFim.Date))
        ' Hours query: the complement of the first, meaning rows with non-zero Horas or a set
        ' MeioDia, for the same date range and employees.
        SQL = "SELECT Faltas.CodME, FaltasFuncionarios.Data_Falta, FaltasFuncionarios.ID_Funcionario, Faltas.Letra, FaltasFuncionarios.Horas, FaltasFuncionarios.MeioDia, FaltasFuncionarios.Deferido, FaltasFuncionarios.PK_FaltaFuncionario "
        SQL += "FROM FaltasFuncionarios INNER JOIN "
        SQL += "Faltas ON FaltasFuncionarios.ID_Falta = Faltas.PK_Falta "
        SQL += "WHERE ((ISNULL(FaltasFuncionarios.Horas, 0) <> 0) OR (ISNULL(FaltasFuncionarios.MeioDia, 0) <> 0)) AND (FaltasFuncionarios.Data_Falta BETWEEN @DataInicio AND @DataFim) AND "
        SQL += "(FaltasFuncionarios.ID_Funcionario IN " & BuildIN(Func_PKs, "") & ") "
        SQL += "ORDER BY FaltasFuncionarios.Data_Falta"
        Dim DtFaltasHoras As DataTable = Q(SubsonicProviderHelpers.Pessoal, SQL, Parameter("DataInicio", DataInicio.Date), Parameter("DataFim", DataFim.Date))

        ' Collects PK_FaltaFuncionario of the rows treated as exported, across all employees, for
        ' the single UPDATE at the end.
        Dim LxIDs As New List(Of Integer)
        For Each Func In LFuncs
            ' # FALTAS DIAS
            Dim LastFaltaDia As DateTime = New DateTime(1900, 1, 1).Date
            ' Maps "Letra##start date" to the last date of that run; LastFaltaDia holds the start
            ' date of the run most recently opened, whatever its letter, and begins at the
            ' 1900-01-01 sentinel.
            Dim UltimaDataPorChave As New Dictionary(Of String, DateTime)

            ' Looked up once per employee; True makes GetCodFalta_ELO use the SS code column and
            ' False the CGA one.
            Dim TemDescontoX As Boolean = New PessoalService().checkPessoalTemDescontoX(Func.PK_Pessoal, 12)


            ' DataTable.Select filters the already loaded rows to this employee and sorts them by
            ' date, which the run detection below depends on.
            For Each row In DtFaltas.Select("ID_Funcionario = " & Func.PK_Pessoal & "", "Data_Falta ASC")
                ' True is given as the fallback, so a row counts as approved unless Deferido reads
                ' as False.
                Dim _Deferido = row.Try(Of Boolean)("Deferido", True)
                If Not _Deferido Then
                    Continue For
                End If
                Dim _DataFalta = row.Try(Of DateTime)("Data_Falta", #1900-01-01#).Date
                Dim _LetraFalta = row.Try("Letra", "")

                ' On the first approved row the sentinel is replaced by that row's own date, so
                ' the first key looked up is the row's letter and date.
                If LastFaltaDia.Date = New DateTime(1900, 1, 1).Date Then LastFaltaDia = _DataFalta.Date
                ' Built from the current row's letter but the start date of the last opened run,
                ' so it only matches when that run had the same letter.
                Dim key As String = _LetraFalta & "##" & LastFaltaDia.To_ddmmyyyy_ZeroPadded

                If UltimaDataPorChave.ContainsKey(key) Then
                    ' Extends the run when this date is exactly one day after its last date.
                    ' Example: F1 rows on the 3rd, 4th and 5th give one entry F1##03 ending on the
                    ' 5th; a further F1 on the 8th fails this test and opens F1##08.
                    If DateAdd(DateInterval.Day, 1, UltimaDataPorChave(key).Date) = _DataFalta.Date Then
                        UltimaDataPorChave(key) = _DataFalta.Date
                    Else
                        ' A gap or a same-day repeat leaves the old run's entry in the dictionary
                        ' and opens a new one keyed by this date.
                        Dim newkey = _LetraFalta & "##" & _DataFalta.To_ddmmyyyy_ZeroPadded
                        UltimaDataPorChave(newkey) = _DataFalta.Date
                        LastFaltaDia = _DataFalta.Date
                    End If
                Else
                    ' Reached for a new letter, or when another letter's run was opened in
                    ' between. Example: F1 on the 3rd, F56 on the 4th, F1 on the 5th gives three
                    ' one-day entries, because after the F56 row the lookup key is F1##04.
                    Dim newkey = _LetraFalta & "##" & _DataFalta.To_ddmmyyyy_ZeroPadded
                    UltimaDataPorChave.Add(newkey, _DataFalta.Date)
                    LastFaltaDia = _DataFalta.Date
                End If

                ' Every approved full-day row is recorded, including rows whose letter later turns
                ' out to have no mapping or no ELO code.
                LxIDs.Add(row.Try("PK_FaltaFuncionario", 0))

            Next

            ' One line per run: the start date is recovered from the key text and the end date
            ' from the dictionary value.
            For Each key In UltimaDataPorChave.Keys

                Dim ArrKey As String() = Split(key, "##")
                ' A run with no mapping, or with a "-" code, is dropped here, though its rows were
                ' already added to LxIDs.
                Dim ThisMapELO = MT.FirstOrDefault(Function(x) x._LetraFalta = ArrKey(0))
                If ThisMapELO Is Nothing Then
                    Continue For
                End If
                Dim _CodFaltaELO = GetCodFalta_ELO(ThisMapELO, TemDescontoX)
                If _CodFaltaELO = "" Then Continue For 'falta sem codigo ELO

                ' The layout is Docente;start;end;code;; with the hours field left empty for
                ' full-day runs.
                L.Add(Func.Docente & ";" & ArrKey(1) & ";" & UltimaDataPorChave(key).To_ddmmyyyy_ZeroPadded & ";" & _CodFaltaELO & ";;")
            Next

            ' # FALTAS HORAS
            For Each row In DtFaltasHoras.Select("ID_Funcionario = " & Func.PK_Pessoal & "", "Data_Falta ASC")
                ' Hour and half-day rows are not merged; each exports one line whose start and end
                ' are both the row's date.
                Dim _Deferido = row.Try(Of Boolean)("Deferido", True)
                If Not _Deferido Then
                    Continue For
                End If
                Dim _DataFalta = row.Try(Of DateTime)("Data_Falta", #1900-01-01#).Date.To_ddmmyyyy_ZeroPadded
                Dim _LetraFalta = row.Try("Letra", "")
                ' Hours fall back to 0; a half-day flag adds 3.5, so MeioDia with no hours exports
                ' 3.5 and MeioDia with 1 hour exports 4.5.
                Dim _Horas = row.Try(Of Double)("Horas", 0)
                Dim _MeioDia = row.Try("MeioDia", False)
                If _MeioDia = True Then _Horas += 3.5
                Dim ThisMapELO = MT.FirstOrDefault(Function(x) x._LetraFalta = _LetraFalta)
                If ThisMapELO Is Nothing Then Continue For
                Dim _CodFaltaELO As String = GetCodFalta_ELO(ThisMapELO, TemDescontoX)
                If _CodFaltaELO = "" Then Continue For ' Falta sem mapeamento para correspondente CodFaltaELO
                ' The override comes after the mapping checks, so F104 must keep a code other than
                ' "-" in the table to reach it.
                If _LetraFalta = "F104" Then ' Tolerancia de Ponto com horas
                    _CodFaltaELO = "80"
                End If
                ' Replace turns the Double into text in the current culture and swaps a decimal
                ' comma for a dot, e.g. 2,5 becomes 2.5; unlike full-day rows, the ID is recorded
                ' only after a line is written.
                L.Add(Func.Docente & ";" & _DataFalta & ";" & _DataFalta & ";" & _CodFaltaELO & ";" & Replace(_Horas, ",", ".") & ";")
                LxIDs.Add(row.Try("PK_FaltaFuncionario", 0))
            Next

        Next

        ' registo no campo FK_MunicipioExpFaltasLOG
        If AtualizarRegistoFalta AndAlso LxIDs.Count > 0 Then
            ' The stamp is today's formatted date with "-" removed, converted implicitly to
            ' Integer, so a leading zero in that text is lost in the number.
            Dim Filtro As Integer = Replace(DateTime.Now.Date.To_ddmmyyyy_ZeroPadded, "-", "")
            ' All collected IDs go into one UPDATE through a concatenated IN list.
            SQL = "UPDATE FaltasFuncionarios SET FK_MunicipioExpFaltasLOG = @FK WHERE (PK_FaltaFuncionario IN " & BuildIN(LxIDs, "") & ")"
            X(BdItem.Pessoal, SQL, Parameter("FK", Filtro))
        End If
        ' Per employee, the list holds the full-day runs first and then the hour rows; no row is
        ' stamped when AtualizarRegistoFalta is False.
        Return L
    End Function

    ''' <summary>
    ''' Picks the SS column when DescSS is True and the CGA column otherwise. A "-" in the table
    ''' means no ELO code and is returned as an empty string, which the caller treats as skip; F101,
    ''' with "-" in both columns, is never exported.
    ''' </summary>
    Private Function GetCodFalta_ELO(dto As DtoFaltas_ELO, DescSS As Boolean) As String
        Dim CodFalta_ELO As String = ""
        If DescSS Then
            CodFalta_ELO = dto._Cod_Falta_ELO_SS
        Else
            CodFalta_ELO = dto._CodFalta_ELO_CGA
        End If
        CodFalta_ELO = If(CodFalta_ELO = "-", "", CodFalta_ELO)
        Return CodFalta_ELO
    End Function

    ''' <summary>
    ''' Fixed table of absence letter, description and two ELO codes, passed positionally to the
    ''' DtoFaltas_ELO constructor; an absence type must be listed here to be exported. Several
    ''' letters share a code, e.g. F14 and F6 both give AF.
    ''' </summary>
    Private Function GetMapFaltasELO() As List(Of DtoFaltas_ELO)

        Dim lst As New List(Of DtoFaltas_ELO)

        lst.Add(New DtoFaltas_ELO("F103", "ANIVERSÁRIO", "AN", "AN"))
        lst.Add(New DtoFaltas_ELO("F105", "ANIVERSÁRIO DO DESCENDENTE", "D9", "D9"))
        lst.Add(New DtoFaltas_ELO("F12", "ACIDENTE EM SERVIÇO OU DOENÇA PROFISSIONAL", "16", "16"))
        lst.Add(New DtoFaltas_ELO("F24", "ADOPÇÃO", "L2", "L2"))
        lst.Add(New DtoFaltas_ELO("F91", "ASSIST. NETOS SUBSTITUIÇÃO PROGENITOR < 12 ANOS", "B7", "B7"))
        lst.Add(New DtoFaltas_ELO("F92", "ASSIST. NETOS SUBSTITUIÇÃO PROGENITOR > 12 ANOS", "B8", "B8"))
        lst.Add(New DtoFaltas_ELO("F14", "ASSISTÊNCIA A FILHOS DEFICIENTES", "AF", "AF"))
        lst.Add(New DtoFaltas_ELO("F22", "ASSISTÊNCIA A NETOS", "B9", "B9"))
        lst.Add(New DtoFaltas_ELO("F6", "ASSISTÊNCIA FAMILIAR < 12 ANOS", "AF", "AF"))
        lst.Add(New DtoFaltas_ELO("F96", "ASSISTÊNCIA FAMILIAR < 12 ANOS (DL 10A/2020 - Encerramento Escolas)", "C3", "C3"))
        lst.Add(New DtoFaltas_ELO("F102", "ASSISTÊNCIA FAMILIAR < 12 ANOS (DL 14-B/2021 - Encerramento Escolas 100%)", "C15", "C15"))
        lst.Add(New DtoFaltas_ELO("F7", "ASSISTÊNCIA FAMILIAR > 12 ANOS", "MM", "MM"))
        lst.Add(New DtoFaltas_ELO("F100", "ASSISTÊNCIA FAMILIAR 100% - (não releva para o cômputo do período máximo)", "ID", "ID"))
        lst.Add(New DtoFaltas_ELO("F101", "ASSISTÊNCIA FAMILIAR 65% - (não releva para o cômputo do período máximo)", "-", "-"))
        ' Entries whose two codes differ, such as F68, F1, F10 and F8, are the ones where the
        ' employee's TemDescontoX changes the exported code.
        lst.Add(New DtoFaltas_ELO("F68", "ASSISTÊNCIA FAMILIARES", "D2", "D6"))
        lst.Add(New DtoFaltas_ELO("F71", "ASSISTÊNCIA FILHOS < 12 ANOS COM INTERNAMENTO", "FN", "FN"))
        lst.Add(New DtoFaltas_ELO("F72", "ASSISTÊNCIA FILHOS > 12 ANOS COM INTERNAMENTO", "FM", "FM"))
        lst.Add(New DtoFaltas_ELO("F49", "ATIVIDADE SINDICAL - DELEGADO", "40", "40"))
        lst.Add(New DtoFaltas_ELO("F50", "ATIVIDADE SINDICAL - DIRIGENTE", "39", "39"))
        lst.Add(New DtoFaltas_ELO("F48", "ATIVIDADE SINDICAL - REUNIÕES", "44", "44"))
        lst.Add(New DtoFaltas_ELO("F69", "AUTO FORMAÇÃO", "90", "90"))
        lst.Add(New DtoFaltas_ELO("F93", "AVALIAÇÃO PARA ADOÇÃO", "-", "-"))
        lst.Add(New DtoFaltas_ELO("F40", "BOLSEIRO OU EQUIPARADO", "61", "61"))
        lst.Add(New DtoFaltas_ELO("F53", "CASAMENTO", "32B", "32B"))
        lst.Add(New DtoFaltas_ELO("F3", "CONSULTAS MÉDICAS E EXAMES", "70", "70"))
        lst.Add(New DtoFaltas_ELO("F25", "CONSULTAS PRÉ-NATAL E AMAMENTAÇÃO", "58", "58"))
        lst.Add(New DtoFaltas_ELO("F57", "CUMPRIMENTO DE OBRIGAÇÕES", "64", "64"))
        lst.Add(New DtoFaltas_ELO("F62", "DESLOCAÇÃO PARA A PERIFERIA", "Z2", "Z2"))
        lst.Add(New DtoFaltas_ELO("F70", "DESLOCAÇÃO PELO ENC. EDU. AO ESTABELECIMENTO DE ENSINO", "38", "38"))
        lst.Add(New DtoFaltas_ELO("F35", "DESPACHO Nº185 (CONGRESSOS, SIMPÓSIOS, ETC.)", "69", "69"))
        lst.Add(New DtoFaltas_ELO("F106", "DISPENSA POR TRABALHO SUPLEMENTAR", "45A", "45A"))
        lst.Add(New DtoFaltas_ELO("F43", "DOAÇÃO DE SANGUE", "62", "62"))
        lst.Add(New DtoFaltas_ELO("F1", "DOENÇA", "D1", "D4"))
        lst.Add(New DtoFaltas_ELO("F10", "DOENÇA - JUNTA MÉDICA", "19", "D4"))
        lst.Add(New DtoFaltas_ELO("F99", "Doença (DL 10A/2020 - COVID 19)", "CL", "TX"))
        lst.Add(New DtoFaltas_ELO("F8", "DOENÇA COM INTERNAMENTO HOSPITALAR", "IG", "IC"))
        lst.Add(New DtoFaltas_ELO("F9", "DOENÇA DECORRENTE DE DEFICIÊNCIA DE FUNCIONÁRIO", "DD", "D4"))
        lst.Add(New DtoFaltas_ELO("F11", "DOENÇA PROLONGADA", "10", "10"))
        lst.Add(New DtoFaltas_ELO("F41", "ELEIÇÕES", "DP", "DP"))
        lst.Add(New DtoFaltas_ELO("F46", "EXERCICIO DE CARGOS NAS AUTARQUIAS", "-", "-"))
        lst.Add(New DtoFaltas_ELO("F54", "FALECIMENTO DE FAMILIAR", "60", "60"))
        lst.Add(New DtoFaltas_ELO("F65", "FALTA INJUSTIFICADA", "77", "77"))
        lst.Add(New DtoFaltas_ELO("F002", "FALTA JUSTIFICADA", "-", "-"))
        lst.Add(New DtoFaltas_ELO("F73", "FALTA NÃO JUSTIFICADA", "-", "-"))
        lst.Add(New DtoFaltas_ELO("F56", "FÉRIAS", "1", "1"))
        lst.Add(New DtoFaltas_ELO("F55", "FÉRIAS (ACUMULADAS)", "7", "7"))
        lst.Add(New DtoFaltas_ELO("F94", "FÉRIAS (SUBSTITUIÇÃO POR DOENÇA)", "FD", "FD"))
        lst.Add(New DtoFaltas_ELO("F36", "FORMAÇÃO", "69", "69"))
        lst.Add(New DtoFaltas_ELO("F19", "GRAVIDEZ DE RISCO", "SR", "SR"))
        lst.Add(New DtoFaltas_ELO("F45", "GREVE", "41", "41"))
        lst.Add(New DtoFaltas_ELO("F18", "INTERRUPÇÃO GRAVIDEZ (100%)", "IN", "IN"))
        lst.Add(New DtoFaltas_ELO("F15", "ISOLAMENTO PROFILATICO", "C4", "C4"))
        lst.Add(New DtoFaltas_ELO("F28", "LICENÇA ESPECIAL ASSISTÊNCIA FILHOS DEFICIENTES", "P6", "P6"))
        lst.Add(New DtoFaltas_ELO("F27", "LICENÇA ESPECIAL P/ ASSISTÊNCIA FILHOS < 6 ANOS (0% Parentalidade)", "P7", "P7"))
        lst.Add(New DtoFaltas_ELO("F26", "LICENÇA PARENTAL", "-", "-"))
        lst.Add(New DtoFaltas_ELO("F90", "LICENÇA PARENTAL COMPLEMENTAR", "LP", "LP"))
        lst.Add(New DtoFaltas_ELO("F23", "LICENÇA PARENTAL EXCLUSIVA PAI (100%)", "P5", "P5"))
        lst.Add(New DtoFaltas_ELO("F37", "LICENÇA SABÁTICA", "LG", "LG"))
        lst.Add(New DtoFaltas_ELO("F95", "LICENÇA SEM REMUNERAÇÃO", "-", "-"))
        lst.Add(New DtoFaltas_ELO("F29", "LICENÇA SEM VENCIMENTO ATÉ 90 DIAS", "V1", "V1"))
        lst.Add(New DtoFaltas_ELO("F31", "LICENÇA SEM VENCIMENTO LONGA DURAÇÃO", "V8", "V8"))
        lst.Add(New DtoFaltas_ELO("F33", "LICENÇA SEM VENCIMENTO PARA ACOMPANHAMENTO DE CONJUGE NO ESTRANGEIRO", "V5", "V5"))
        lst.Add(New DtoFaltas_ELO("F32", "LICENÇA SEM VENCIMENTO PARA EXERCICIO DE FUNÇÕES (ORGANIZAÇÕES INTERNACIONAIS)", "V6", "V6"))
        lst.Add(New DtoFaltas_ELO("F30", "LICENÇA SEM VENCIMENTO POR 1 ANO", "V3", "V3"))
        lst.Add(New DtoFaltas_ELO("F39", "LICENÇA TRABALHADOR ESTUDANTE", "23", "23"))
        lst.Add(New DtoFaltas_ELO("F16", "MATER./PATER./ADOÇÃO (120 ou 150 DIAS - 100%)", "P1", "P1"))
        lst.Add(New DtoFaltas_ELO("F21", "MATER./PATER./ADOÇÃO (150 DIAS - 80%)", "P2", "P2"))
        lst.Add(New DtoFaltas_ELO("F17", "MATER./PATERN./ADOÇÃO (180 DIAS - 83%)", "P4", "P4"))
        lst.Add(New DtoFaltas_ELO("F20", "MATERNIDADE (GÊMEOS)", "P1", "P1"))
        lst.Add(New DtoFaltas_ELO("F66", "MOTIVOS NÃO IMPUTÁVEIS", "68", "68"))
        lst.Add(New DtoFaltas_ELO("F47", "PARTICIPAÇÃO EM ORGÃOS DE GESTÃO", "Z1", "Z1"))
        lst.Add(New DtoFaltas_ELO("F42", "PARTICIPAÇÃO EM PROVAS DESPORTIVAS", "Z1", "Z1"))
        lst.Add(New DtoFaltas_ELO("F59", "PERDA DE VENCIMENTO", "-", "-"))
        lst.Add(New DtoFaltas_ELO("F51", "POR CONTA DAS FÉRIAS DESCONTA NO PRÓPRIO ANO", "2", "2"))
        lst.Add(New DtoFaltas_ELO("F52", "POR CONTA DE FÉRIAS DESCONTA NO ANO SEGUINTE", "3", "3"))
        lst.Add(New DtoFaltas_ELO("F999", "POR JUSTIFICAR", "-", "-"))
        lst.Add(New DtoFaltas_ELO("F58", "PRESTAÇÃO DE PROVAS DE CONCURSO", "65", "65"))
        lst.Add(New DtoFaltas_ELO("F64", "PRISÃO EFECTIVA", "49", "49"))
        lst.Add(New DtoFaltas_ELO("F63", "PRISÃO PREVENTIVA", "48", "48"))
        lst.Add(New DtoFaltas_ELO("F60", "PROCESSO DISCIPLINAR - SUSPENSÃO PREVENTIVA", "SP", "SP"))
        lst.Add(New DtoFaltas_ELO("F61", "PROCESSO DISCIPLINAR - SUSPENSÃO/INACTIVIDADE", "51", "51"))
        lst.Add(New DtoFaltas_ELO("F98", "PROTEÇÃO DE IMUNODEPRIMIDOS E DOENTES CRÓNICOS < 30 DIAS", "C8", "C8"))
        lst.Add(New DtoFaltas_ELO("F97", "PROTEÇÃO DE IMUNODEPRIMIDOS E DOENTES CRÓNICOS > 30 DIAS", "FR", "FR"))
        lst.Add(New DtoFaltas_ELO("F13", "REABILITAÇÃO - ACIDENTE EM SERVIÇO OU DOENÇA PROFISSIONAL", "J2", "J2"))
        lst.Add(New DtoFaltas_ELO("F34", "REABILITAÇÃO PROFISSIONAL", "J1", "J1"))
        lst.Add(New DtoFaltas_ELO("F44", "SOCORRISMO", "63", "63"))
        lst.Add(New DtoFaltas_ELO("F38", "TRABALHADOR ESTUDANTE", "25", "25"))
        lst.Add(New DtoFaltas_ELO("F5", "TRATAMENTO AMBULATÓRIO - FAMILIAR", "15C", "15C"))
        lst.Add(New DtoFaltas_ELO("F4", "TRATAMENTO AMBULATÓRIO - FAMILIAR < 10 ANOS", "15", "15"))
        lst.Add(New DtoFaltas_ELO("F2", "TRATAMENTO AMBULATÓRIO - PRÓPRIO", "14", "14"))
        ' TP applies to full-day runs of F104; hour rows of F104 are exported as 80 by the
        ' override in the hours loop.
        lst.Add(New DtoFaltas_ELO("F104", "TOLERÂNCIA DE PONTO", "TP", "TP"))
        lst.Add(New DtoFaltas_ELO("F108", "TOLERÂNCIA ANUAL", "TP", "TP"))

        Return lst
    End Function

#End Region

End Class
End Namespace
