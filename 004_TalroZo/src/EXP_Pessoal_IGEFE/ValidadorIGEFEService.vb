' Lists data-quality problems in the teaching-staff records of people paid in a given year and
' month, before the data is exported. ValidateDadosIGEFE reads the distinct people with a
' Vencimento row for that period into DTOValidadorIGEFE_Pessoa snapshots. It keeps only the
' docentes and passes that one list to each private check in a fixed order. Each check runs its
' own queries, filtered by the snapshots' keys, and turns every offending row into a
' DTOValidadorIGEFE labelled with the snapshot's process number and name. The result is the
' concatenation of all checks. ValidateAcessoPortalIGEFE is separate: it compares a NIF with the
' Nc value of Escola record 1.
Imports InovarDal
Imports TalroZo.GLOBAL_
Imports MilaLia.Core
Imports MilaLia.Core.[Shared]
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data

Namespace EXP_Pessoal_IGEFE
Public Class ValidadorIGEFEService

#Region "Classes"
    ''' <summary>
    ''' One reported finding. _TipoErro is the fixed upper-case label that identifies the check.
    ''' _DescricaoErro holds optional details, such as a period or a school year, and may be empty.
    ''' </summary>
    Public Class DTOValidadorIGEFE
        Public Property _PKPessoal As Integer
        Public Property _Proceso As Integer
        Public Property _Nome As String
        Public Property _TipoErro As String
        Public Property _DescricaoErro As String
        ''' <summary>
        ''' Key of the row the finding is about. Person-level checks store the person's own key
        ''' here. Checks on evaluations, observed lessons, training actions or service-time rows
        ''' store that row's primary key instead, so a single person can appear several times.
        ''' </summary>
        Public Property _FKRegistoTabelaErro As Integer


        Sub New(PKPessoal As Integer, Proceso As Integer, Nome As String, TipoErro As String, DescricaoErro As String, FKRegistoTabelaErro As Integer)
            _PKPessoal = PKPessoal
            _Proceso = Proceso
            _Nome = Nome

            _TipoErro = TipoErro
            _DescricaoErro = DescricaoErro
            _FKRegistoTabelaErro = FKRegistoTabelaErro
        End Sub

    End Class

    ''' <summary>
    ''' Snapshot of one paid person taken from the first query. The checks use it both as the source
    ''' of keys for their IN filters and to look up the number and name shown on each finding.
    ''' </summary>
    Public Class DTOValidadorIGEFE_Pessoa
        Public Property _PKPessoal As Integer
        Public Property _Proceso As Integer
        Public Property _Nome As String

        Public Property _Docente As Boolean

        Sub New(PKPessoal As Integer, Proceso As Integer, Nome As String, Docente As Boolean)
            _PKPessoal = PKPessoal
            _Proceso = Proceso
            _Nome = Nome
            _Docente = Docente

        End Sub

    End Class
#End Region

#Region "Validator"
    ''' <summary>
    ''' Returns an empty list when nobody has a Vencimento row for Ano/Mes. Otherwise it returns the
    ''' findings grouped by check, in the order of the AddRange calls below.
    ''' </summary>
    Public Function ValidateDadosIGEFE(Ano As Integer, Mes As Integer) As List(Of DTOValidadorIGEFE)
        Dim L As New List(Of DTOValidadorIGEFE)

        Dim SQLWhere As String
        Dim DT As DataTable
        Dim LPessoal As New List(Of DTOValidadorIGEFE_Pessoa)

        ' DISTINCT collapses the repeated join rows that appear when a person has more than one
        ' Vencimento row in the month, so each person yields one snapshot.
        SQLWhere = "SELECT DISTINCT " & DALPESSOAL.Vencimento.Fk_PessoalColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & " "
        SQLWhere = SQLWhere & "FROM " & DALPESSOAL.Tables.Vencimento & " INNER JOIN "
        SQLWhere = SQLWhere & DALPESSOAL.Tables.Pessoal & " ON " & DALPESSOAL.Vencimento.Fk_PessoalColumn.QualifiedName & " = " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " "
        SQLWhere = SQLWhere & "WHERE (" & DALPESSOAL.Vencimento.AnoColumn.QualifiedName & " = @Ano) AND (" & DALPESSOAL.Vencimento.MesColumn.QualifiedName & " = @Mes) "

        ' Ano and Mes go in as named parameters. Every later query instead embeds the person keys
        ' directly through UtilService.BuildIN.
        DT = SQL.Q(BdItem.Pessoal, SQLWhere, SQL.Parameter("Ano", Ano), SQL.Parameter("Mes", Mes))

        For Each DR As DataRow In DT.Rows
            ' A person counts as docente only when the trimmed Docente value is exactly "S". Any
            ' other value, including a missing one, makes the person non-docente.
            LPessoal.Add(New DTOValidadorIGEFE_Pessoa(DR.Try("FK_Pessoal", 0), DR.Try("NUMPROC", 0), DR.Try("Nome", ""), Trim(DR.Try("Docente", "")) = "S"))
        Next

        ' Stops here so that no check runs with an empty key list.
        If LPessoal.Count = 0 Then Return L

        'Pessoal DOCENTE
        Dim LPessoalDocente As List(Of DTOValidadorIGEFE_Pessoa)
        ' Non-docente people are read above but not validated further. Every check below receives
        ' only this filtered list.
        LPessoalDocente = (From x In LPessoal
                           Where x._Docente = True).ToList

        L.AddRange(ValidateGrupoRecrutamento(LPessoalDocente))
        L.AddRange(ValidateRecuperacaoTempo(LPessoalDocente))

        L.AddRange(ValidateDataEntradaEscola(LPessoalDocente))
        L.AddRange(ValidateDataEntradaFuncPublica(LPessoalDocente))
        L.AddRange(ValidateDataEntradaIngressoCarreira(LPessoalDocente))
        L.AddRange(ValidateSemIndice(LPessoalDocente))
        L.AddRange(ValidateSemNumeroSS(LPessoalDocente))

        L.AddRange(ValidateAvaliacaoDesemp(LPessoalDocente))

        L.AddRange(ValidateAulasObservadas(LPessoalDocente))
        L.AddRange(ValidateAccaoFormacao(LPessoalDocente))

        ' 2004 is passed as AnoInicio to the service-time check.
        L.AddRange(ValidateTempoServico(LPessoalDocente, 2004))

        Return L
    End Function

#Region "Validações Pessoal Docente"
    ''' <summary>
    ''' Flags each listed person whose Gr column is null or an empty string. It returns one finding
    ''' per matching Pessoal row, with no details text.
    ''' </summary>
    Private Function ValidateGrupoRecrutamento(LPessoal As List(Of DTOValidadorIGEFE_Pessoa)) As List(Of DTOValidadorIGEFE)
        Dim L As New List(Of DTOValidadorIGEFE)

        Dim LPK As List(Of Integer) = (From x In LPessoal
                                       Select x._PKPessoal).Distinct.ToList

        Dim SQLWhere As String
        Dim DT As DataTable

        SQLWhere = "SELECT " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " "
        SQLWhere = SQLWhere & " FROM " & DALPESSOAL.Tables.Pessoal & "  "
        ' The IN list is built from the distinct person keys. ISNULL(...,'') = '' treats NULL and
        ' the empty string alike.
        SQLWhere = SQLWhere & "where (" & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " in " & UtilService.BuildIN(LPK, "") & ") and (ISNULL(" & DALPESSOAL.Pessoal.GrColumn.QualifiedName & ",'') = '')"

        DT = SQL.Q(BdItem.Pessoal, SQLWhere, SQL.EmptyParam)

        Dim PKPessoal As Integer
        Dim Proceso As Integer
        Dim Nome As String

        For Each DR As DataRow In DT.Rows
            PKPessoal = DR.Try("Pk_Pessoal", 0)

            Proceso = 0
            Nome = ""

            ' Takes the process number and name from the in-memory snapshots rather than
            ' re-reading them. If no snapshot matches, the finding keeps 0 and "".
            Dim x As DTOValidadorIGEFE_Pessoa = LPessoal.FirstOrDefault(Function(z) z._PKPessoal = PKPessoal)
            If x IsNot Nothing Then
                Proceso = x._Proceso
                Nome = x._Nome
            End If

            L.Add(New DTOValidadorIGEFE(PKPessoal, Proceso, Nome, "SEM GRUPO DE RECRUTAMENTO", "", PKPessoal))
        Next

        Return L
    End Function

    ''' <summary>
    ''' Runs two independent passes over Pessoal. The first reports missing freeze-day counts. The
    ''' second reports people whose carried-over days do not equal the sum of their three
    ''' components.
    ''' </summary>
    Private Function ValidateRecuperacaoTempo(LPessoal As List(Of DTOValidadorIGEFE_Pessoa)) As List(Of DTOValidadorIGEFE)
        Dim L As New List(Of DTOValidadorIGEFE)

        Dim LPK As List(Of Integer) = (From x In LPessoal
                                       Select x._PKPessoal).Distinct.ToList

        Dim SQLWhere As String
        Dim DT As DataTable

        SQLWhere = "SELECT " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.Ts_NumDias1PColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.Ts_NumDias2PColumn.QualifiedName & " "
        SQLWhere = SQLWhere & " FROM " & DALPESSOAL.Tables.Pessoal & "  "
        ' A row qualifies when either freeze-day count is NULL or zero, so a single finding can
        ' cover both counts.
        SQLWhere = SQLWhere & "where (" & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " in " & UtilService.BuildIN(LPK, "") & ") and ((ISNULL(" & DALPESSOAL.Pessoal.Ts_NumDias1PColumn.QualifiedName & ",0) = 0) OR (ISNULL(" & DALPESSOAL.Pessoal.Ts_NumDias2PColumn.QualifiedName & ",0) = 0)) "

        DT = SQL.Q(BdItem.Pessoal, SQLWhere, SQL.EmptyParam)

        Dim PKPessoal As Integer
        Dim Proceso As Integer
        Dim Nome As String

        For Each DR As DataRow In DT.Rows
            PKPessoal = DR.Try("Pk_Pessoal", 0)

            Proceso = 0
            Nome = ""

            Dim x As DTOValidadorIGEFE_Pessoa = LPessoal.FirstOrDefault(Function(z) z._PKPessoal = PKPessoal)
            If x IsNot Nothing Then
                Proceso = x._Proceso
                Nome = x._Nome
            End If

            Dim dados As String = ""

            ' Builds the details from whichever counts are zero, joined by "; ". For example, if
            ' both are zero the text is "Nº dias 1º congelamento; Nº dias 2º congelamento".
            If DR.Try("Ts_NumDias1P", 0) = 0 Then dados = "Nº dias 1º congelamento"
            If DR.Try("Ts_NumDias2P", 0) = 0 Then
                If dados = "" Then
                    dados = "Nº dias 2º congelamento"
                Else
                    dados = dados & "; Nº dias 2º congelamento"
                End If
            End If

            L.Add(New DTOValidadorIGEFE(PKPessoal, Proceso, Nome, "SEM NÚMERO DE DIAS CONGELAMENTO TEMPO DE SERVIÇO", dados, PKPessoal))
        Next


        SQLWhere = "SELECT " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.Ts_NumDiasTransColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.Ts_DiasRemanConcReposicaoColumn.QualifiedName & ", "
        SQLWhere = SQLWhere & DALPESSOAL.Pessoal.Ts_DiasNaoUtilDescongColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.Ts_DiasEmListaProg57EscColumn.QualifiedName & " "
        SQLWhere = SQLWhere & " FROM " & DALPESSOAL.Tables.Pessoal & "  "
        ' Only people with a non-zero Ts_NumDiasTrans are checked. A NULL or zero total is never
        ' compared with its parts.
        SQLWhere = SQLWhere & "where (" & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " in " & UtilService.BuildIN(LPK, "") & ") And (ISNULL(" & DALPESSOAL.Pessoal.Ts_NumDiasTransColumn.QualifiedName & ",0) <> 0) "

        DT = SQL.Q(BdItem.Pessoal, SQLWhere, SQL.EmptyParam)

        Dim Ts_NumDiasTrans As Integer
        Dim Ts_DiasRemanConcReposicao As Integer
        Dim Ts_DiasNaoUtilDescong As Integer
        Dim Ts_DiasEmListaProg57Esc As Integer
        Dim Somatorio As Integer

        For Each DR As DataRow In DT.Rows
            PKPessoal = DR.Try("Pk_Pessoal", 0)

            Proceso = 0
            Nome = ""

            Dim x As DTOValidadorIGEFE_Pessoa = LPessoal.FirstOrDefault(Function(z) z._PKPessoal = PKPessoal)
            If x IsNot Nothing Then
                Proceso = x._Proceso
                Nome = x._Nome
            End If

            Dim dados As String = ""

            Ts_NumDiasTrans = DR.Try("Ts_NumDiasTrans", 0)
            Ts_DiasRemanConcReposicao = DR.Try("Ts_DiasRemanConcReposicao", 0)
            Ts_DiasNaoUtilDescong = DR.Try("Ts_DiasNaoUtilDescong", 0)
            Ts_DiasEmListaProg57Esc = DR.Try("Ts_DiasEmListaProg57Esc", 0)

            ' Worked example: with 10 remaining, 5 unused and 10 listed days the sum is 25. If
            ' Ts_NumDiasTrans is 30, the details read "Número de dias sobrantes: 30; Somatório
            ' dias a transitar para o escalão atual: 25".
            Somatorio = Ts_DiasRemanConcReposicao + Ts_DiasNaoUtilDescong + Ts_DiasEmListaProg57Esc

            If Not Ts_NumDiasTrans = Somatorio Then
                Dim s As String = "Número de dias sobrantes: " & Ts_NumDiasTrans & "; Somatório dias a transitar para o escalão atual: " & Somatorio
                L.Add(New DTOValidadorIGEFE(PKPessoal, Proceso, Nome, "SOMATÓRIO DOS DIAS A TRANSITAR PARA O ESCALÃO ATUAL", s, PKPessoal))
            End If
        Next

        Return L
    End Function

    ''' <summary>
    ''' Flags each listed person whose DataEntradaEscola is NULL. There is one finding per person
    ''' and no details text.
    ''' </summary>
    Private Function ValidateDataEntradaEscola(LPessoal As List(Of DTOValidadorIGEFE_Pessoa)) As List(Of DTOValidadorIGEFE)
        Dim L As New List(Of DTOValidadorIGEFE)

        Dim LPK As List(Of Integer) = (From x In LPessoal
                                       Select x._PKPessoal).Distinct.ToList

        Dim SQLWhere As String
        Dim DT As DataTable

        SQLWhere = "SELECT " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " "
        SQLWhere = SQLWhere & " FROM " & DALPESSOAL.Tables.Pessoal & "  "
        SQLWhere = SQLWhere & "where (" & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " in " & UtilService.BuildIN(LPK, "") & ") And (" & DALPESSOAL.Pessoal.DataEntradaEscolaColumn.QualifiedName & " Is NULL)"

        DT = SQL.Q(BdItem.Pessoal, SQLWhere, SQL.EmptyParam)

        Dim PKPessoal As Integer
        Dim Proceso As Integer
        Dim Nome As String

        For Each DR As DataRow In DT.Rows
            PKPessoal = DR.Try("Pk_Pessoal", 0)

            Proceso = 0
            Nome = ""

            Dim x As DTOValidadorIGEFE_Pessoa = LPessoal.FirstOrDefault(Function(z) z._PKPessoal = PKPessoal)
            If x IsNot Nothing Then
                Proceso = x._Proceso
                Nome = x._Nome
            End If

            L.Add(New DTOValidadorIGEFE(PKPessoal, Proceso, Nome, "SEM DATA ENTRADA NA ESCOLA", "", PKPessoal))
        Next

        Return L
    End Function

    ''' <summary>
    ''' Flags each listed person whose Datainic column is NULL, following the same lookup and
    ''' reporting pattern as the school-entry check.
    ''' </summary>
    Private Function ValidateDataEntradaFuncPublica(LPessoal As List(Of DTOValidadorIGEFE_Pessoa)) As List(Of DTOValidadorIGEFE)
        Dim L As New List(Of DTOValidadorIGEFE)

        Dim LPK As List(Of Integer) = (From x In LPessoal
                                       Select x._PKPessoal).Distinct.ToList

        Dim SQLWhere As String
        Dim DT As DataTable

        SQLWhere = "SELECT " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " "
        SQLWhere = SQLWhere & " FROM " & DALPESSOAL.Tables.Pessoal & "  "
        SQLWhere = SQLWhere & "where (" & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " in " & UtilService.BuildIN(LPK, "") & ") And (" & DALPESSOAL.Pessoal.DatainicColumn.QualifiedName & " Is NULL)"

        DT = SQL.Q(BdItem.Pessoal, SQLWhere, SQL.EmptyParam)

        Dim PKPessoal As Integer
        Dim Proceso As Integer
        Dim Nome As String

        For Each DR As DataRow In DT.Rows
            PKPessoal = DR.Try("Pk_Pessoal", 0)

            Proceso = 0
            Nome = ""

            Dim x As DTOValidadorIGEFE_Pessoa = LPessoal.FirstOrDefault(Function(z) z._PKPessoal = PKPessoal)
            If x IsNot Nothing Then
                Proceso = x._Proceso
                Nome = x._Nome
            End If

            L.Add(New DTOValidadorIGEFE(PKPessoal, Proceso, Nome, "SEM DATA ENTRADA NA FUNÇÃO PÚBLICA", "", PKPessoal))
        Next

        Return L
    End Function

    ''' <summary>
    ''' Flags a missing DataIngressoCarreira only for people whose Vinculo is 1 or 2. People with
    ''' any other Vinculo value, or a NULL one, are not reported.
    ''' </summary>
    Private Function ValidateDataEntradaIngressoCarreira(LPessoal As List(Of DTOValidadorIGEFE_Pessoa)) As List(Of DTOValidadorIGEFE)
        Dim L As New List(Of DTOValidadorIGEFE)

        Dim LPK As List(Of Integer) = (From x In LPessoal
                                       Select x._PKPessoal).Distinct.ToList

        Dim SQLWhere As String
        Dim DT As DataTable

        SQLWhere = "SELECT " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " "
        SQLWhere = SQLWhere & " FROM " & DALPESSOAL.Tables.Pessoal & "  "
        SQLWhere = SQLWhere & "where (" & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " in " & UtilService.BuildIN(LPK, "") & ") And (" & DALPESSOAL.Pessoal.DataIngressoCarreiraColumn.QualifiedName & " Is NULL) And (" & DALPESSOAL.Pessoal.VinculoColumn.QualifiedName & " IN (1, 2)) "

        DT = SQL.Q(BdItem.Pessoal, SQLWhere, SQL.EmptyParam)

        Dim PKPessoal As Integer
        Dim Proceso As Integer
        Dim Nome As String

        For Each DR As DataRow In DT.Rows
            PKPessoal = DR.Try("Pk_Pessoal", 0)

            Proceso = 0
            Nome = ""

            Dim x As DTOValidadorIGEFE_Pessoa = LPessoal.FirstOrDefault(Function(z) z._PKPessoal = PKPessoal)
            If x IsNot Nothing Then
                Proceso = x._Proceso
                Nome = x._Nome
            End If

            L.Add(New DTOValidadorIGEFE(PKPessoal, Proceso, Nome, "SEM DATA INGRESSO NA CARREIRA", "", PKPessoal))
        Next

        Return L
    End Function

    ''' <summary>
    ''' Flags each listed person whose Indice is NULL or zero, using the label shown below.
    ''' </summary>
    Private Function ValidateSemIndice(LPessoal As List(Of DTOValidadorIGEFE_Pessoa)) As List(Of DTOValidadorIGEFE)
        Dim L As New List(Of DTOValidadorIGEFE)

        Dim LPK As List(Of Integer) = (From x In LPessoal
                                       Select x._PKPessoal).Distinct.ToList

        Dim SQLWhere As String
        Dim DT As DataTable

        SQLWhere = "SELECT " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " "
        SQLWhere = SQLWhere & " FROM " & DALPESSOAL.Tables.Pessoal & "  "
        SQLWhere = SQLWhere & "where (" & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " in " & UtilService.BuildIN(LPK, "") & ") And (ISNULL(" & DALPESSOAL.Pessoal.IndiceColumn.QualifiedName & ",0) = 0)"

        DT = SQL.Q(BdItem.Pessoal, SQLWhere, SQL.EmptyParam)

        Dim PKPessoal As Integer
        Dim Proceso As Integer
        Dim Nome As String

        For Each DR As DataRow In DT.Rows
            PKPessoal = DR.Try("Pk_Pessoal", 0)

            Proceso = 0
            Nome = ""

            Dim x As DTOValidadorIGEFE_Pessoa = LPessoal.FirstOrDefault(Function(z) z._PKPessoal = PKPessoal)
            If x IsNot Nothing Then
                Proceso = x._Proceso
                Nome = x._Nome
            End If

            L.Add(New DTOValidadorIGEFE(PKPessoal, Proceso, Nome, "SEM DATA DE ESCALÃO", "", PKPessoal))
        Next

        Return L
    End Function

    ''' <summary>
    ''' Reports a person only when both conditions hold: DescontaSS is NULL or zero, and
    ''' NumeroSSDescontaCGA is NULL or empty. Having either one set is enough to avoid the finding.
    ''' </summary>
    Private Function ValidateSemNumeroSS(LPessoal As List(Of DTOValidadorIGEFE_Pessoa)) As List(Of DTOValidadorIGEFE)
        Dim L As New List(Of DTOValidadorIGEFE)

        Dim LPK As List(Of Integer) = (From x In LPessoal
                                       Select x._PKPessoal).Distinct.ToList

        Dim SQLWhere As String
        Dim DT As DataTable

        SQLWhere = "SELECT " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " "
        SQLWhere = SQLWhere & " FROM " & DALPESSOAL.Tables.Pessoal & "  "
        SQLWhere = SQLWhere & "where (" & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " in " & UtilService.BuildIN(LPK, "") & ") And (ISNULL(" & DALPESSOAL.Pessoal.DescontaSSColumn.QualifiedName & ",0) = 0) And (ISNULL(" & DALPESSOAL.Pessoal.NumeroSSDescontaCGAColumn.QualifiedName & ",'') = '') "

        DT = SQL.Q(BdItem.Pessoal, SQLWhere, SQL.EmptyParam)

        Dim PKPessoal As Integer
        Dim Proceso As Integer
        Dim Nome As String

        For Each DR As DataRow In DT.Rows
            PKPessoal = DR.Try("Pk_Pessoal", 0)

            Proceso = 0
            Nome = ""

            Dim x As DTOValidadorIGEFE_Pessoa = LPessoal.FirstOrDefault(Function(z) z._PKPessoal = PKPessoal)
            If x IsNot Nothing Then
                Proceso = x._Proceso
                Nome = x._Nome
            End If

            L.Add(New DTOValidadorIGEFE(PKPessoal, Proceso, Nome, "SEM NÚMERO DE SEGURANÇA SOCIAL", "", PKPessoal))
        Next

        Return L
    End Function

    ''' <summary>
    ''' Checks each person's performance-evaluation rows in two passes. Every finding points at the
    ''' evaluation row, so one person can yield several findings.
    ''' </summary>
    Private Function ValidateAvaliacaoDesemp(LPessoal As List(Of DTOValidadorIGEFE_Pessoa)) As List(Of DTOValidadorIGEFE)
        Dim L As New List(Of DTOValidadorIGEFE)

        Dim LPK As List(Of Integer) = (From x In LPessoal
                                       Select x._PKPessoal).Distinct.ToList

        Dim SQLWhere As String
        Dim DT As DataTable

        SQLWhere = "SELECT " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & DALPESSOAL.PessoalAvaliacaoDesempenho.AnoLetivoColumn.QualifiedName & ", " & DALPESSOAL.PessoalAvaliacaoDesempenho.DataAvaliacaoColumn.QualifiedName & ", "
        SQLWhere = SQLWhere & DALPESSOAL.PessoalAvaliacaoDesempenho.Pk_PessoalAvalDesempenhoColumn.QualifiedName & ", " & DALPESSOAL.PessoalAvaliacaoDesempenho.EscalaoAtualColumn.QualifiedName & " "
        SQLWhere = SQLWhere & " FROM " & DALPESSOAL.Tables.Pessoal & " INNER JOIN  "
        SQLWhere = SQLWhere & DALPESSOAL.Tables.PessoalAvaliacaoDesempenho & " ON " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " = " & DALPESSOAL.PessoalAvaliacaoDesempenho.Fk_PessoalColumn.QualifiedName & " "
        ' The first pass selects evaluations whose EscalaoAtual is NULL or empty. Unlike the
        ' second pass, it has no DeletedOn filter.
        SQLWhere = SQLWhere & "where (" & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " in " & UtilService.BuildIN(LPK, "") & ") and (ISNULL(" & DALPESSOAL.PessoalAvaliacaoDesempenho.EscalaoAtualColumn.QualifiedName & ",'') = '') "

        DT = SQL.Q(BdItem.Pessoal, SQLWhere, SQL.EmptyParam)

        Dim PKPessoal As Integer
        Dim Proceso As Integer
        Dim Nome As String
        Dim Ano As Integer
        Dim Dados As String

        For Each DR As DataRow In DT.Rows
            If DR.Try(Of String)("EscalaoAtual", "") = "299" Then Continue For

            PKPessoal = DR.Try("Pk_Pessoal", 0)

            Proceso = 0
            Nome = ""

            Dim x As DTOValidadorIGEFE_Pessoa = LPessoal.FirstOrDefault(Function(z) z._PKPessoal = PKPessoal)
            If x IsNot Nothing Then
                Proceso = x._Proceso
                Nome = x._Nome
            End If

            Ano = DR.Try("AnoLetivo", 0)
            ' Formats the school year as the start year plus the last two digits of the next year,
            ' followed by the evaluation date. For example, AnoLetivo 2019 gives "2019/20; " and
            ' then the date.
            Dados = Ano & "/" & Right(Ano + 1, 2) & "; " & DR.Try(Of Date)("DataAvaliacao", New Date(1900, 1, 1)).To_ddmmyyyy_ZeroPadded

            L.Add(New DTOValidadorIGEFE(PKPessoal, Proceso, Nome, "AVALIAÇÃO DE DESEMPENHO SEM ESCALÃO OU ESCALÃO MOBILIZAÇÃO", Dados, DR.Try("Pk_PessoalAvalDesempenho", 0)))
        Next

        SQLWhere = "SELECT " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & DALPESSOAL.PessoalAvaliacaoDesempenho.AnoLetivoColumn.QualifiedName & ", " & DALPESSOAL.PessoalAvaliacaoDesempenho.DataAvaliacaoColumn.QualifiedName & ", "
        SQLWhere = SQLWhere & DALPESSOAL.PessoalAvaliacaoDesempenho.Pk_PessoalAvalDesempenhoColumn.QualifiedName & " "
        SQLWhere = SQLWhere & " FROM " & DALPESSOAL.Tables.Pessoal & " INNER JOIN  "
        SQLWhere = SQLWhere & DALPESSOAL.Tables.PessoalAvaliacaoDesempenho & " ON " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " = " & DALPESSOAL.PessoalAvaliacaoDesempenho.Fk_PessoalColumn.QualifiedName & " "
        ' The second pass selects evaluations whose AvaliacaoQuantitativa is NULL or zero,
        ' ignoring rows with a DeletedOn value.
        SQLWhere = SQLWhere & "where (" & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " in " & UtilService.BuildIN(LPK, "") & ") and (ISNULL(" & DALPESSOAL.PessoalAvaliacaoDesempenho.AvaliacaoQuantitativaColumn.QualifiedName & ",0) = 0) "
        SQLWhere = SQLWhere & "AND (" & DALPESSOAL.PessoalAvaliacaoDesempenho.DeletedOnColumn.QualifiedName & " IS NULL) "

        DT = SQL.Q(BdItem.Pessoal, SQLWhere, SQL.EmptyParam)

        For Each DR As DataRow In DT.Rows
            PKPessoal = DR.Try("Pk_Pessoal", 0)

            Proceso = 0
            Nome = ""

            Dim x As DTOValidadorIGEFE_Pessoa = LPessoal.FirstOrDefault(Function(z) z._PKPessoal = PKPessoal)
            If x IsNot Nothing Then
                Proceso = x._Proceso
                Nome = x._Nome
            End If

            Ano = DR.Try("AnoLetivo", 0)
            Dados = Ano & "/" & Right(Ano + 1, 2) & "; " & DR.Try(Of Date)("DataAvaliacao", New Date(1900, 1, 1)).To_ddmmyyyy_ZeroPadded

            L.Add(New DTOValidadorIGEFE(PKPessoal, Proceso, Nome, "AVALIAÇÃO DE DESEMPENHO SEM AVALIAÇÃO QUANTITATIVA", Dados, DR.Try("Pk_PessoalAvalDesempenho", 0)))
        Next

        Return L
    End Function

    ''' <summary>
    ''' Reports observed-lesson records that are marked as dispensed (a non-zero
    ''' DispensadoObservacao) but have no DataDaDispensa. Rows with a DeletedOn value are ignored.
    ''' Each finding points at the observed-lesson row and names its observation date.
    ''' </summary>
    Private Function ValidateAulasObservadas(LPessoal As List(Of DTOValidadorIGEFE_Pessoa)) As List(Of DTOValidadorIGEFE)
        Dim L As New List(Of DTOValidadorIGEFE)

        Dim LPK As List(Of Integer) = (From x In LPessoal
                                       Select x._PKPessoal).Distinct.ToList

        Dim SQLWhere As String
        Dim DT As DataTable

        SQLWhere = "SELECT " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & DALPESSOAL.PessoalAulasObservada.Pk_PessoalAulasObservadaColumn.QualifiedName & ", " & DALPESSOAL.PessoalAulasObservada.DataObservacaoColumn.QualifiedName & " "
        SQLWhere = SQLWhere & " FROM " & DALPESSOAL.Tables.Pessoal & " INNER JOIN  "
        SQLWhere = SQLWhere & DALPESSOAL.Tables.PessoalAulasObservada & " ON " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " = " & DALPESSOAL.PessoalAulasObservada.Fk_PessoalColumn.QualifiedName & " "
        SQLWhere = SQLWhere & "where (" & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " in " & UtilService.BuildIN(LPK, "") & ") and (ISNULL(" & DALPESSOAL.PessoalAulasObservada.DispensadoObservacaoColumn.QualifiedName & ",0) <> 0) AND (" & DALPESSOAL.PessoalAulasObservada.DataDaDispensaColumn.QualifiedName & " IS NULL) "
        SQLWhere = SQLWhere & "AND (" & DALPESSOAL.PessoalAulasObservada.DeletedOnColumn.QualifiedName & " IS NULL) "

        DT = SQL.Q(BdItem.Pessoal, SQLWhere, SQL.EmptyParam)

        Dim PKPessoal As Integer
        Dim Proceso As Integer
        Dim Nome As String

        For Each DR As DataRow In DT.Rows
            PKPessoal = DR.Try("Pk_Pessoal", 0)

            Proceso = 0
            Nome = ""

            Dim x As DTOValidadorIGEFE_Pessoa = LPessoal.FirstOrDefault(Function(z) z._PKPessoal = PKPessoal)
            If x IsNot Nothing Then
                Proceso = x._Proceso
                Nome = x._Nome
            End If

            L.Add(New DTOValidadorIGEFE(PKPessoal, Proceso, Nome, "AULAS OBSERVADAS SEM DATA DA DISPENSA", "Registo do dia " & DR.Try(Of Date)("DataObservacao", New Date(1900, 1, 1)).To_ddmmyyyy_ZeroPadded, DR.Try("Pk_PessoalAulasObservada", 0)))
        Next

        Return L
    End Function

    ''' <summary>
    ''' Checks training actions only against the period after the person's latest salary-step
    ''' change. People with no dated PessoalEscaloes row are skipped entirely in both passes.
    ''' </summary>
    Private Function ValidateAccaoFormacao(LPessoal As List(Of DTOValidadorIGEFE_Pessoa)) As List(Of DTOValidadorIGEFE)
        Dim L As New List(Of DTOValidadorIGEFE)

        Dim LPK As List(Of Integer) = (From x In LPessoal
                                       Select x._PKPessoal).Distinct.ToList

        Dim SQLWhere As String
        Dim DT As DataTable

        Dim DTDataAlteracaoEscalao As DataTable
        Dim DataAlteracaoEscalao As Date
        Dim DataInicioFormacao As Date
        Dim Dados As String

        ' Computes one row per person holding the maximum non-NULL DataAlteracao, aliased Data and
        ' FK_Pessoal, so the in-memory Select below finds at most one row.
        SQLWhere = "SELECT MAX(PessoalEscaloes.DataAlteracao) AS Data, PessoalEscaloes.IDFuncionario AS FK_Pessoal "
        SQLWhere = SQLWhere & "FROM PessoalEscaloes INNER JOIN "
        SQLWhere = SQLWhere & "Escaloes ON PessoalEscaloes.IDEscalao = Escaloes.PK_Escaloes "
        SQLWhere = SQLWhere & "WHERE (NOT (PessoalEscaloes.DataAlteracao IS NULL)) AND (" & DALPESSOAL.PessoalEscalo.IDFuncionarioColumn.QualifiedName & " in " & UtilService.BuildIN(LPK, "") & ") "
        SQLWhere = SQLWhere & "GROUP BY PessoalEscaloes.IDFuncionario "

        DTDataAlteracaoEscalao = SQL.Q(BdItem.Pessoal, SQLWhere, SQL.EmptyParam)

        ' The first pass selects training actions with a NULL or empty InstituicaoFormacao.
        SQLWhere = "SELECT " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & DALPESSOAL.RegBioAccaoFormacao.AnoColumn.QualifiedName & ", " & DALPESSOAL.RegBioAccaoFormacao.FormacaoColumn.QualifiedName & ", "
        SQLWhere = SQLWhere & DALPESSOAL.RegBioAccaoFormacao.Pk_RegBioAccaoFormacaoColumn.QualifiedName & ", " & DALPESSOAL.RegBioAccaoFormacao.InicioFormacaoColumn.QualifiedName & " "
        SQLWhere = SQLWhere & " FROM " & DALPESSOAL.Tables.Pessoal & " INNER JOIN  "
        SQLWhere = SQLWhere & DALPESSOAL.Tables.RegBioAccaoFormacao & " ON " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " = " & DALPESSOAL.RegBioAccaoFormacao.Fk_PessoalColumn.QualifiedName & " "
        SQLWhere = SQLWhere & "where (" & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " in " & UtilService.BuildIN(LPK, "") & ") and (ISNULL(" & DALPESSOAL.RegBioAccaoFormacao.InstituicaoFormacaoColumn.QualifiedName & ",'') = '') "

        DT = SQL.Q(BdItem.Pessoal, SQLWhere, SQL.EmptyParam)

        Dim PKPessoal As Integer
        Dim Proceso As Integer
        Dim Nome As String

        For Each DR As DataRow In DT.Rows
            PKPessoal = DR.Try("Pk_Pessoal", 0)

            Dim drs() As DataRow
            drs = DTDataAlteracaoEscalao.Select("FK_Pessoal = " & PKPessoal & "")

            ' Skips people absent from the step-change table, meaning they have never had a dated
            ' step change.
            If drs Is Nothing OrElse drs.Count = 0 Then Continue For

            DataAlteracaoEscalao = drs(0).Try(Of Date)("Data", New Date(1900, 1, 1)).Date

            DataInicioFormacao = DR.Try(Of Date)("InicioFormacao", New Date(1900, 1, 1)).Date
            ' A year of 1900 means InicioFormacao was missing (the fallback date), so a training
            ' action with no start date is not reported in this pass.
            If DataInicioFormacao.Year = 1900 Then Continue For

            ' Training that started before the latest step change is ignored. Training on or after
            ' that day is reported, because the comparison uses dates only and ignores time.
            If DataInicioFormacao.Date < DataAlteracaoEscalao.Date Then Continue For

            Proceso = 0
            Nome = ""

            Dim x As DTOValidadorIGEFE_Pessoa = LPessoal.FirstOrDefault(Function(z) z._PKPessoal = PKPessoal)
            If x IsNot Nothing Then
                Proceso = x._Proceso
                Nome = x._Nome
            End If

            Dados = DR.Try("Ano", "") & "; " & DR.Try("Formacao", "")

            L.Add(New DTOValidadorIGEFE(PKPessoal, Proceso, Nome, "AÇÃO DE FORMAÇÃO SEM INSTITUIÇÃO", Dados, DR.Try("Pk_RegBioAccaoFormacao", 0)))
        Next

        SQLWhere = "SELECT " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & DALPESSOAL.RegBioAccaoFormacao.AnoColumn.QualifiedName & ", " & DALPESSOAL.RegBioAccaoFormacao.FormacaoColumn.QualifiedName & ", "
        SQLWhere = SQLWhere & DALPESSOAL.RegBioAccaoFormacao.Pk_RegBioAccaoFormacaoColumn.QualifiedName & " "
        SQLWhere = SQLWhere & " FROM " & DALPESSOAL.Tables.Pessoal & " INNER JOIN  "
        SQLWhere = SQLWhere & DALPESSOAL.Tables.RegBioAccaoFormacao & " ON " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " = " & DALPESSOAL.RegBioAccaoFormacao.Fk_PessoalColumn.QualifiedName & " "
        ' The second pass selects training actions missing InicioFormacao, TermoFormacao, or both.
        SQLWhere = SQLWhere & "where (" & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " in " & UtilService.BuildIN(LPK, "") & ") and ((" & DALPESSOAL.RegBioAccaoFormacao.InicioFormacaoColumn.QualifiedName & " IS NULL) OR (" & DALPESSOAL.RegBioAccaoFormacao.TermoFormacaoColumn.QualifiedName & " IS NULL)) "

        DT = SQL.Q(BdItem.Pessoal, SQLWhere, SQL.EmptyParam)
        For Each DR As DataRow In DT.Rows
            PKPessoal = DR.Try("Pk_Pessoal", 0)

            Dim drs() As DataRow
            drs = DTDataAlteracaoEscalao.Select("FK_Pessoal = " & PKPessoal & "")

            If drs Is Nothing OrElse drs.Count = 0 Then Continue For

            DataAlteracaoEscalao = drs(0).Try(Of Date)("Data", New Date(1900, 1, 1)).Date

            Dim ano As String = DR.Try("Ano", "")

            Proceso = 0
            Nome = ""

            Dim x As DTOValidadorIGEFE_Pessoa = LPessoal.FirstOrDefault(Function(z) z._PKPessoal = PKPessoal)
            If x IsNot Nothing Then
                Proceso = x._Proceso
                Nome = x._Nome
            End If

            Dados = ano & "; " & DR.Try("Formacao", "")

            ' A training action with an empty Ano is always reported, whatever the step-change
            ' date, under its own label.
            If ano = "" Then
                L.Add(New DTOValidadorIGEFE(PKPessoal, Proceso, Nome, "AÇÃO DE FORMAÇÃO SEM ANO LETIVO", Dados, DR.Try("Pk_RegBioAccaoFormacao", 0)))
            Else
                ' Takes the first four characters of Ano as the school year. A value whose first
                ' four characters are not numeric makes CInt throw, which aborts the whole
                ' validation.
                Dim AnoLetivo As Integer = CInt(Left(ano, 4))

                DataInicioFormacao = New Date(AnoLetivo, 9, 1).Date
                ' Uses 1 September of that year as the assumed start. For example, with Ano
                ' "2019/20" and a latest step change on 15/03/2020, the assumed start 01/09/2019
                ' is earlier, so the row is skipped.
                If DataInicioFormacao.Date < DataAlteracaoEscalao.Date Then Continue For

                L.Add(New DTOValidadorIGEFE(PKPessoal, Proceso, Nome, "AÇÃO DE FORMAÇÃO SEM INÍCIO E/OU TERMO", Dados, DR.Try("Pk_RegBioAccaoFormacao", 0)))
            End If
        Next

        Return L
    End Function

    ''' <summary>
    ''' Runs five independent passes over PessoalTempoServico, each with its own label. Findings
    ''' point at the service-time row, and the details are formatted the same way in every pass. The
    ''' AnoInicio parameter is bound only to the last query.
    ''' </summary>
    Private Function ValidateTempoServico(LPessoal As List(Of DTOValidadorIGEFE_Pessoa), AnoInicio As Integer) As List(Of DTOValidadorIGEFE)
        Dim L As New List(Of DTOValidadorIGEFE)

        Dim LPK As List(Of Integer) = (From x In LPessoal
                                       Select x._PKPessoal).Distinct.ToList

        Dim SQLWhere As String
        Dim DT As DataTable

        SQLWhere = "SELECT " & DALPESSOAL.PessoalTempoServico.Fk_PessoalColumn.QualifiedName & ", " & DALPESSOAL.PessoalTempoServico.AnoDescricaoColumn.QualifiedName & ", " & DALPESSOAL.PessoalTempoServico.EscolaColumn.QualifiedName & ", "
        SQLWhere = SQLWhere & DALPESSOAL.PessoalTempoServico.DataInicioColumn.QualifiedName & " , " & DALPESSOAL.PessoalTempoServico.DataFimColumn.QualifiedName & ", " & DALPESSOAL.PessoalTempoServico.Pk_PessoalTempoServicoColumn.QualifiedName & " "
        SQLWhere = SQLWhere & " FROM " & DALPESSOAL.Tables.PessoalTempoServico & "  "
        ' The first pass selects rows with Antiguidade above 366 whose Ano is not -1. A NULL Ano
        ' counts as 0 and is therefore included.
        SQLWhere = SQLWhere & "where (" & DALPESSOAL.PessoalTempoServico.Fk_PessoalColumn.QualifiedName & " in " & UtilService.BuildIN(LPK, "") & ") and (ISNULL(" & DALPESSOAL.PessoalTempoServico.AnoColumn.QualifiedName & ",0) <> -1) and (" & DALPESSOAL.PessoalTempoServico.AntiguidadeColumn.QualifiedName & " > 366) "

        DT = SQL.Q(BdItem.Pessoal, SQLWhere, SQL.EmptyParam)

        Dim PKPessoal As Integer
        Dim Proceso As Integer
        Dim Nome As String
        Dim Periodo As String
        Dim DataFim As Date
        Dim Dados As String

        For Each DR As DataRow In DT.Rows
            PKPessoal = DR.Try("Fk_Pessoal", 0)

            Proceso = 0
            Nome = ""

            Dim x As DTOValidadorIGEFE_Pessoa = LPessoal.FirstOrDefault(Function(z) z._PKPessoal = PKPessoal)
            If x IsNot Nothing Then
                Proceso = x._Proceso
                Nome = x._Nome
            End If

            ' Builds the period as "De <start>". It appends " até <end>" only when DataFim is
            ' present; a missing DataFim falls back to year 1900 and omits that part.
            Periodo = "De " & DR.Try(Of Date)("DataInicio", New Date(1900, 1, 1)).To_ddmmyyyy_ZeroPadded
            DataFim = DR.Try(Of Date)("DataFim", New Date(1900, 1, 1)).Date
            If DataFim.Year > 1900 Then
                Periodo = Periodo & " até " & DataFim.To_ddmmyyyy_ZeroPadded
            End If

            Dados = DR.Try("AnoDescricao", "") & "; " & DR.Try("Escola", "") & "; " & Periodo

            L.Add(New DTOValidadorIGEFE(PKPessoal, Proceso, Nome, "TEMPO DE SERVIÇO COM MAIS DO QUE 366 DIAS", Dados, DR.Try("Pk_PessoalTempoServico", 0)))
        Next

        SQLWhere = "SELECT " & DALPESSOAL.PessoalTempoServico.Fk_PessoalColumn.QualifiedName & ", " & DALPESSOAL.PessoalTempoServico.AnoDescricaoColumn.QualifiedName & ", " & DALPESSOAL.PessoalTempoServico.EscolaColumn.QualifiedName & ", "
        SQLWhere = SQLWhere & DALPESSOAL.PessoalTempoServico.DataInicioColumn.QualifiedName & " , " & DALPESSOAL.PessoalTempoServico.DataFimColumn.QualifiedName & ", " & DALPESSOAL.PessoalTempoServico.Pk_PessoalTempoServicoColumn.QualifiedName & " "
        SQLWhere = SQLWhere & " FROM " & DALPESSOAL.Tables.PessoalTempoServico & "  "
        SQLWhere = SQLWhere & "where (" & DALPESSOAL.PessoalTempoServico.Fk_PessoalColumn.QualifiedName & " in " & UtilService.BuildIN(LPK, "") & ") and (NOT " & DALPESSOAL.PessoalTempoServico.DataInicioColumn.QualifiedName & " IS NULL) "

        ' The second pass requires both dates to be present and the start date to be strictly
        ' later than the end date. Equal dates are not reported.
        SQLWhere = SQLWhere & " and (NOT " & DALPESSOAL.PessoalTempoServico.DataFimColumn.QualifiedName & " IS NULL) AND (" & DALPESSOAL.PessoalTempoServico.DataInicioColumn.QualifiedName & " > " & DALPESSOAL.PessoalTempoServico.DataFimColumn.QualifiedName & " )"

        DT = SQL.Q(BdItem.Pessoal, SQLWhere, SQL.EmptyParam)

        For Each DR As DataRow In DT.Rows
            PKPessoal = DR.Try("Fk_Pessoal", 0)

            Proceso = 0
            Nome = ""

            Dim x As DTOValidadorIGEFE_Pessoa = LPessoal.FirstOrDefault(Function(z) z._PKPessoal = PKPessoal)
            If x IsNot Nothing Then
                Proceso = x._Proceso
                Nome = x._Nome
            End If

            Periodo = "De " & DR.Try(Of Date)("DataInicio", New Date(1900, 1, 1)).To_ddmmyyyy_ZeroPadded
            DataFim = DR.Try(Of Date)("DataFim", New Date(1900, 1, 1)).Date
            If DataFim.Year > 1900 Then
                Periodo = Periodo & " até " & DataFim.To_ddmmyyyy_ZeroPadded
            End If

            Dados = DR.Try("AnoDescricao", "") & "; " & DR.Try("Escola", "") & "; " & Periodo

            L.Add(New DTOValidadorIGEFE(PKPessoal, Proceso, Nome, "TEMPO DE SERVIÇO COM DATA DE INÍCIO SUPERIOR À DATA DE TERMO", Dados, DR.Try("Pk_PessoalTempoServico", 0)))
        Next

        SQLWhere = "SELECT " & DALPESSOAL.PessoalTempoServico.Fk_PessoalColumn.QualifiedName & ", " & DALPESSOAL.PessoalTempoServico.AnoDescricaoColumn.QualifiedName & ", " & DALPESSOAL.PessoalTempoServico.EscolaColumn.QualifiedName & ", "
        SQLWhere = SQLWhere & DALPESSOAL.PessoalTempoServico.DataInicioColumn.QualifiedName & " , " & DALPESSOAL.PessoalTempoServico.DataFimColumn.QualifiedName & ", " & DALPESSOAL.PessoalTempoServico.Pk_PessoalTempoServicoColumn.QualifiedName & " "
        SQLWhere = SQLWhere & " FROM " & DALPESSOAL.Tables.PessoalTempoServico & "  "
        ' The third pass selects rows whose Fk_Grupo is NULL or zero.
        SQLWhere = SQLWhere & "where (" & DALPESSOAL.PessoalTempoServico.Fk_PessoalColumn.QualifiedName & " in " & UtilService.BuildIN(LPK, "") & ") and (ISNULL(" & DALPESSOAL.PessoalTempoServico.Fk_GrupoColumn.QualifiedName & ",0) = 0) "

        DT = SQL.Q(BdItem.Pessoal, SQLWhere, SQL.EmptyParam)

        For Each DR As DataRow In DT.Rows
            PKPessoal = DR.Try("Fk_Pessoal", 0)

            Proceso = 0
            Nome = ""

            Dim x As DTOValidadorIGEFE_Pessoa = LPessoal.FirstOrDefault(Function(z) z._PKPessoal = PKPessoal)
            If x IsNot Nothing Then
                Proceso = x._Proceso
                Nome = x._Nome
            End If

            Periodo = "De " & DR.Try(Of Date)("DataInicio", New Date(1900, 1, 1)).To_ddmmyyyy_ZeroPadded
            DataFim = DR.Try(Of Date)("DataFim", New Date(1900, 1, 1)).Date
            If DataFim.Year > 1900 Then
                Periodo = Periodo & " até " & DataFim.To_ddmmyyyy_ZeroPadded
            End If

            Dados = DR.Try("AnoDescricao", "") & "; " & DR.Try("Escola", "") & "; " & Periodo

            L.Add(New DTOValidadorIGEFE(PKPessoal, Proceso, Nome, "TEMPO DE SERVIÇO SEM GRUPO DE DOCÊNCIA", Dados, DR.Try("Pk_PessoalTempoServico", 0)))
        Next

        SQLWhere = "SELECT " & DALPESSOAL.PessoalTempoServico.Fk_PessoalColumn.QualifiedName & ", " & DALPESSOAL.PessoalTempoServico.AnoDescricaoColumn.QualifiedName & ", " & DALPESSOAL.PessoalTempoServico.EscolaColumn.QualifiedName & ", "
        SQLWhere = SQLWhere & DALPESSOAL.PessoalTempoServico.DataInicioColumn.QualifiedName & " , " & DALPESSOAL.PessoalTempoServico.DataFimColumn.QualifiedName & ", " & DALPESSOAL.PessoalTempoServico.Pk_PessoalTempoServicoColumn.QualifiedName & " "
        SQLWhere = SQLWhere & " FROM " & DALPESSOAL.Tables.PessoalTempoServico & "  "
        SQLWhere = SQLWhere & "where (" & DALPESSOAL.PessoalTempoServico.Fk_PessoalColumn.QualifiedName & " in " & UtilService.BuildIN(LPK, "") & ") and "
        ' The fourth pass treats NULL hours as zero and reports a row only when all three
        ' weekly-hour columns sum to zero.
        SQLWhere = SQLWhere & "(ISNULL(" & DALPESSOAL.PessoalTempoServico.HorarioFonteFinanc111Column.QualifiedName & ",0) + ISNULL(" & DALPESSOAL.PessoalTempoServico.HorarioFonteFinanc123Column.QualifiedName & ",0) + ISNULL(" & DALPESSOAL.PessoalTempoServico.HorarioFonteFinanc242Column.QualifiedName & ",0) = 0)"

        DT = SQL.Q(BdItem.Pessoal, SQLWhere, SQL.EmptyParam)

        For Each DR As DataRow In DT.Rows
            PKPessoal = DR.Try("Fk_Pessoal", 0)

            Proceso = 0
            Nome = ""

            Dim x As DTOValidadorIGEFE_Pessoa = LPessoal.FirstOrDefault(Function(z) z._PKPessoal = PKPessoal)
            If x IsNot Nothing Then
                Proceso = x._Proceso
                Nome = x._Nome
            End If

            Periodo = "De " & DR.Try(Of Date)("DataInicio", New Date(1900, 1, 1)).To_ddmmyyyy_ZeroPadded
            DataFim = DR.Try(Of Date)("DataFim", New Date(1900, 1, 1)).Date
            If DataFim.Year > 1900 Then
                Periodo = Periodo & " até " & DataFim.To_ddmmyyyy_ZeroPadded
            End If

            Dados = DR.Try("AnoDescricao", "") & "; " & DR.Try("Escola", "") & "; " & Periodo

            L.Add(New DTOValidadorIGEFE(PKPessoal, Proceso, Nome, "TEMPO DE SERVIÇO SEM HORÁRIO SEMANAL", Dados, DR.Try("Pk_PessoalTempoServico", 0)))
        Next

        SQLWhere = "SELECT " & DALPESSOAL.PessoalTempoServico.Fk_PessoalColumn.QualifiedName & ", " & DALPESSOAL.PessoalTempoServico.AnoDescricaoColumn.QualifiedName & ", " & DALPESSOAL.PessoalTempoServico.EscolaColumn.QualifiedName & ", "
        SQLWhere = SQLWhere & DALPESSOAL.PessoalTempoServico.DataInicioColumn.QualifiedName & " , " & DALPESSOAL.PessoalTempoServico.DataFimColumn.QualifiedName & ", " & DALPESSOAL.PessoalTempoServico.Pk_PessoalTempoServicoColumn.QualifiedName & " "
        SQLWhere = SQLWhere & " FROM " & DALPESSOAL.Tables.PessoalTempoServico & "  "
        ' The fifth pass selects rows with Ano equal to -1 whose DataFim is later than the fixed
        ' date written in the query text. Rows with a NULL DataFim fail the comparison and are not
        ' reported.
        SQLWhere = SQLWhere & "where (" & DALPESSOAL.PessoalTempoServico.Fk_PessoalColumn.QualifiedName & " in " & UtilService.BuildIN(LPK, "") & ") and (" & DALPESSOAL.PessoalTempoServico.DataFimColumn.QualifiedName & " > '20040901') and (" & DALPESSOAL.PessoalTempoServico.AnoColumn.QualifiedName & " = -1)"

        DT = SQL.Q(BdItem.Pessoal, SQLWhere, SQL.Parameter("Ano", AnoInicio))

        For Each DR As DataRow In DT.Rows
            PKPessoal = DR.Try("Fk_Pessoal", 0)

            Proceso = 0
            Nome = ""

            Dim x As DTOValidadorIGEFE_Pessoa = LPessoal.FirstOrDefault(Function(z) z._PKPessoal = PKPessoal)
            If x IsNot Nothing Then
                Proceso = x._Proceso
                Nome = x._Nome
            End If

            Periodo = "De " & DR.Try(Of Date)("DataInicio", New Date(1900, 1, 1)).To_ddmmyyyy_ZeroPadded
            DataFim = DR.Try(Of Date)("DataFim", New Date(1900, 1, 1)).Date
            If DataFim.Year > 1900 Then
                Periodo = Periodo & " até " & DataFim.To_ddmmyyyy_ZeroPadded
            End If

            Dados = DR.Try("AnoDescricao", "") & "; " & DR.Try("Escola", "") & "; " & Periodo

            L.Add(New DTOValidadorIGEFE(PKPessoal, Proceso, Nome, "TEMPO DE SERVIÇO ACUMULADO APÓS 2004/2005", Dados, DR.Try("Pk_PessoalTempoServico", 0)))
        Next

        Return L
    End Function
#End Region

#End Region

#Region "Acesso Portal Exportação IGEFE"
    ''' <summary>
    ''' Grants access only when the Nc value of the Escola record with key 1 equals NifEscola. Both
    ''' parameters other than NifEscola and the created UtilService play no part in the result.
    ''' </summary>
    Public Function ValidateAcessoPortalIGEFE(UrlOrigem As String, NifEscola As String) As Boolean
        Dim U As UtilService = New UtilService
        Dim E As New DALPESSOAL.Escola(1)

        Dim Perfil As String = E.Nc

        If Perfil = NifEscola Then
            Return True
        Else
            Return False
        End If
    End Function
#End Region

End Class
End Namespace
