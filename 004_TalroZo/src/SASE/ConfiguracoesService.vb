' Reads and saves per-school configuration, loading each record by building a data-access object
' from the school id column. The readers copy nullable stored fields into plain objects and fall
' back to defaults when a field has no value. The main save routine first compares every stored
' value with the incoming one, collecting a text of differences through CreateLogAltConfig. It
' then assigns all fields, saves, and writes a log entry only when that text is not blank. Other
' writers update a subset of the same SASE record, or an academic-year record, and save under the
' acting user's name.
Imports MilaLia.Core.Extensions


Namespace SASE
Public Class ConfiguracoesService

#Region "Configurações Model"

    ''' <summary>
    ''' A flag that has never been stored counts as not manual, so the result is False both when the
    ''' school disabled it and when the field is empty.
    ''' </summary>
    Public Function CheckEscolaComEntradaProdutosManual(ByVal IDEscola As Integer) As Boolean
        Dim configuracao As New InovarDal.DALSASE.Configuraco(InovarDal.DALSASE.Configuraco.Columns.Fk_Escola, IDEscola)

        If configuracao.EntradaManualProdutosHasValue = True Then
            Return configuracao.EntradaManualProdutos
        Else
            Return False 'Por defeito não é manual!!
        End If
    End Function

    Public Function GetConfiguracoes(ByVal IDEscola As Integer) As DALDTOs.DTOConfiguracao
        ' Starts from four empty strings and SSL True, so a school whose record lacks these fields
        ' still gets usable defaults.
        Dim configs As New DALDTOs.DTOConfiguracao("", "", "", "", True)

        Dim u As New GLOBAL_.UtilService

        ' Reads the DALENSINOBASICO configuration table, not the DALSASE Configuraco record that
        ' the rest of this class uses.
        Dim conf As New InovarDal.DALENSINOBASICO.Configuracao(InovarDal.DALENSINOBASICO.Configuracao.Columns.Fk_Escola, IDEscola)
        configs.Email_SMTP = u.TryGetValue(Of String)(conf.Smtp, "")
        configs.Email_LoginSMTP = u.TryGetValue(Of String)(conf.LoginSMTP, "")
        configs.Email_PassSMTP = u.TryGetValue(Of String)(conf.PasswSMTP, "")
        configs.Email_PortaSMTP = u.TryGetValue(Of String)(conf.PortaSMTP, "")
        ' SSL is overwritten only when a value is stored; otherwise the True default from the
        ' constructor stands.
        If conf.SMTPEnableSSLHasValue Then
            configs.Email_SSL = u.TryGetValue(Of Boolean)(conf.SMTPEnableSSL, True)
        End If

        Return configs
    End Function


    ''' <summary>
    ''' Carries the same SMTP fields as DTOConfiguracao plus reply-to and friendly-name text, used
    ''' by GetConfiguracoesDadosEmail.
    ''' </summary>
    Public Class ConfigDadosEmail
        Public Property Email_SMTP As String
        Public Property Email_LoginSMTP As String
        Public Property Email_PassSMTP As String
        Public Property Email_PortaSMTP As String
        Public Property Email_SSL As Boolean
        Public Property EmailResponderPara As String = ""
        Public Property EmailNomeAmigavel As String = ""
        Public Sub New(emailSMTP As String, emailLoginSMTP As String, emailPassSMTP As String, emailPortaSMTP As String, emailSSL As Boolean, emailResponderPara As String, emailNomeAmigavel As String)
            Email_SMTP = emailSMTP
            Email_LoginSMTP = emailLoginSMTP
            Email_PassSMTP = emailPassSMTP
            Email_PortaSMTP = emailPortaSMTP
            Email_SSL = emailSSL
            EmailResponderPara = emailResponderPara
            EmailNomeAmigavel = emailNomeAmigavel
        End Sub
    End Class

    ''' <summary>
    ''' Repeats the SMTP reading of GetConfiguracoes against the same table, and also fills the
    ''' sender name and reply-to fields with empty-string fallbacks.
    ''' </summary>
    Public Function GetConfiguracoesDadosEmail(ByVal idEscola As Integer) As ConfigDadosEmail
        Dim configs As New ConfigDadosEmail("", "", "", "", True, "", "")

        Dim u As New GLOBAL_.UtilService

        Dim conf As New InovarDal.DALENSINOBASICO.Configuracao(InovarDal.DALENSINOBASICO.Configuracao.Columns.Fk_Escola, idEscola)
        configs.Email_SMTP = u.TryGetValue(Of String)(conf.Smtp, "")
        configs.Email_LoginSMTP = u.TryGetValue(Of String)(conf.LoginSMTP, "")
        configs.Email_PassSMTP = u.TryGetValue(Of String)(conf.PasswSMTP, "")
        configs.Email_PortaSMTP = u.TryGetValue(Of String)(conf.PortaSMTP, "")
        If conf.SMTPEnableSSLHasValue Then
            configs.Email_SSL = u.TryGetValue(Of Boolean)(conf.SMTPEnableSSL, True)
        End If
        ' The friendly name is taken from the stored EmailRemetente column.
        configs.EmailNomeAmigavel = u.TryGetValue(Of String)(conf.EmailRemetente, "")
        configs.EmailResponderPara = u.TryGetValue(Of String)(conf.EmailResponderPara, "")

        Return configs
    End Function

    ''' <summary>
    ''' Every difference must be recorded before any assignment below, because once a field is
    ''' overwritten its old value can no longer be compared.
    ''' </summary>
    Public Sub GravaConfiguracoes(IDEscola As Integer, NomeResponsavelSase As String, NomeTesoureiro As String, DataComunicado As Date, PrecoSenha As Double, UsaSige2 As Boolean, UsaSige3 As Boolean, ReqFundosSegurosPorAnoCivil As Boolean, DescricaoDRE As String, BolsaMeritoNCompromisso As Boolean, CalculoMapa7ASenhasFC As Boolean, nomeescolaimpressao As String, codescolamisi As String, decleibolsamerito As String, NIFEscola As String, ImprimeDataRelatorios As Boolean, NomeEscolaSedeAgrupamento As String, NomeAgrupamento As String, UtilizadorLOG As String, EnderecoE360 As String, UtilizadorE360 As String, PasswordE360 As String, WebServiceSigeMunicipio As String)
        Dim configs As New InovarDal.DALSASE.Configuraco(InovarDal.DALSASE.Configuraco.Columns.Fk_Escola, IDEscola)

        Dim TextoLog As String = ""

        Call CreateLogAltConfig(TextoLog, "NomeReposnsavelSase", configs.NomeResponsavelSase, NomeResponsavelSase)
        ' Dates are compared as zero-padded day/month/year text, so a change in time of day alone
        ' produces no entry; a stored date with no value compares as "".
        Call CreateLogAltConfig(TextoLog, "DataComunicado", If(configs.DataDevolverComunicadoSASEHasValue = True, configs.DataDevolverComunicadoSASE.To_ddmmyyyy_ZeroPadded, ""), DataComunicado.To_ddmmyyyy_ZeroPadded)
        ' The new Double is converted to text implicitly for the String parameter, while the
        ' stored value goes through CStr; equal numbers such as 1.5 and 1.5 give equal text and no
        ' entry.
        Call CreateLogAltConfig(TextoLog, "PrecoSenha", If(configs.ValorSenhaAlimentacaoHasValue = True, CStr(configs.ValorSenhaAlimentacao), ""), PrecoSenha)
        Call CreateLogAltConfig(TextoLog, "UsaSige2", If(configs.UsaSige2HasValue = True, CStr(configs.UsaSige2), ""), UsaSige2)
        Call CreateLogAltConfig(TextoLog, "UsaSige3", If(configs.UsaSige3HasValue = True, CStr(configs.UsaSige3), ""), UsaSige3)
        Call CreateLogAltConfig(TextoLog, "ReqFundosSegurosPorAnoCivil", If(configs.ReqSegurosPorAnoCivilHasValue = True, CStr(configs.ReqSegurosPorAnoCivil), ""), ReqFundosSegurosPorAnoCivil)
        Call CreateLogAltConfig(TextoLog, "DescrcicaoDRE", configs.DescricaoDRE, DescricaoDRE)
        Call CreateLogAltConfig(TextoLog, "BolsaMeritoNCompromisso", If(configs.ColocaNCompromissoDocBolsaMeritoHasValue = True, CStr(configs.ColocaNCompromissoDocBolsaMerito), ""), BolsaMeritoNCompromisso)
        Call CreateLogAltConfig(TextoLog, "CalculoMapa7ASenhasFC", If(configs.CalculoMapa7ASenhasPorFolhaCofreHasValue = True, CStr(configs.CalculoMapa7ASenhasPorFolhaCofre), ""), CalculoMapa7ASenhasFC)
        Call CreateLogAltConfig(TextoLog, "nomeescolaimpressao", configs.NomeEscolaImpressao, nomeescolaimpressao)
        Call CreateLogAltConfig(TextoLog, "codescolamisi", configs.CodEscolaMISI, codescolamisi)
        Call CreateLogAltConfig(TextoLog, "NomeTesoureiro", configs.NomeTesoureiro, NomeTesoureiro)
        Call CreateLogAltConfig(TextoLog, "decleibolsamerito", configs.DecretoLeiBolsaMerito, decleibolsamerito)
        Call CreateLogAltConfig(TextoLog, "NIFEscola", configs.NIFEscola, NIFEscola)
        Call CreateLogAltConfig(TextoLog, "ImprimeDataRelatorios", If(configs.ImprimeDataRelatoriosHasValue = True, CStr(configs.ImprimeDataRelatorios), ""), ImprimeDataRelatorios)
        Call CreateLogAltConfig(TextoLog, "NomeEscolaSedeAgrupamento", configs.NomeEscolaSedeAgrupamentoImpressao, NomeEscolaSedeAgrupamento)
        Call CreateLogAltConfig(TextoLog, "NomeAgrupamento", configs.NomeAgrupamentoImpressao, NomeAgrupamento)
        Call CreateLogAltConfig(TextoLog, "EnderecoE360", configs.EnderecoE360, EnderecoE360)
        Call CreateLogAltConfig(TextoLog, "UtilizadorE360", configs.LoginE360, UtilizadorE360)
        ' The password is never written to the change text; a mismatch only adds a masked marker.
        If configs.PasswordE360 <> PasswordE360 Then
            Call CreateLogAltConfig(TextoLog, "PasswordE360", "******", "(alterada)")
        End If
        Call CreateLogAltConfig(TextoLog, "WebServiceSigeMunicipio", configs.WebServiceSigeMunicipio, WebServiceSigeMunicipio)

        ' Setting the school key ties the record to IDEscola even when no existing row was found
        ' for it.
        configs.Fk_Escola = IDEscola
        configs.NomeResponsavelSase = NomeResponsavelSase
        ' Only the date part is stored; any time component of DataComunicado is dropped.
        configs.DataDevolverComunicadoSASE = DataComunicado.Date
        configs.ValorSenhaAlimentacao = PrecoSenha
        configs.UsaSige2 = UsaSige2
        configs.UsaSige3 = UsaSige3
        configs.ReqSegurosPorAnoCivil = ReqFundosSegurosPorAnoCivil
        configs.DescricaoDRE = DescricaoDRE
        configs.ColocaNCompromissoDocBolsaMerito = BolsaMeritoNCompromisso
        configs.CalculoMapa7ASenhasPorFolhaCofre = CalculoMapa7ASenhasFC
        configs.NomeEscolaImpressao = nomeescolaimpressao
        configs.CodEscolaMISI = codescolamisi
        configs.NomeTesoureiro = NomeTesoureiro
        configs.DecretoLeiBolsaMerito = decleibolsamerito
        configs.NIFEscola = NIFEscola
        configs.ImprimeDataRelatorios = ImprimeDataRelatorios
        configs.NomeEscolaSedeAgrupamentoImpressao = NomeEscolaSedeAgrupamento
        configs.NomeAgrupamentoImpressao = NomeAgrupamento
        configs.EnderecoE360 = EnderecoE360
        configs.LoginE360 = UtilizadorE360
        configs.PasswordE360 = PasswordE360
        configs.WebServiceSigeMunicipio = WebServiceSigeMunicipio
        ' UtilizadorLOG is passed so the save is attributed to the acting user.
        configs.Save(UtilizadorLOG)

        ' When no field changed, TextoLog is still empty and no log entry is written. The record
        ' key is read after Save.
        If Trim(TextoLog) <> "" Then
            Dim logService As New LogsService
            logService.SaveLog("ALTEROU MENU CONFIGURAÇÕES", configs.Pk_Configuracao, "", TextoLog, Date.Now.Year, "", UtilizadorLOG)
        End If


    End Sub


    ''' <summary>
    ''' Appends one line per changed field in the form CampoAntigo:old; CampoAtual:new. For example,
    ''' field "X" going from "A" to "B" adds "XAntigo:A; XAtual:B" and a newline. TextoLog is ByRef
    ''' so the caller's text accumulates across calls.
    ''' </summary>
    Private Sub CreateLogAltConfig(ByRef TextoLog As String, ByVal Campo As String, ByVal ValorInicial As String, ByVal ValorFinal As String)
        If ValorInicial <> ValorFinal Then
            TextoLog &= Campo & "Antigo:" & ValorInicial & "; " & Campo & "Atual:" & ValorFinal & vbNewLine
        End If
    End Sub

#End Region


#Region "Anos Lectivos e períodos avaliação"

    ''' <summary>
    ''' Loads the academic-year record by the key in the DTO, copies the text label, the numeric
    ''' year, three periods' start and end dates, the active flags and the minimum income value,
    ''' then saves.
    ''' </summary>
    Public Function GravaAnoLectivoEPeriodos(ByVal anoLectivo As TalroZo.DALDTOsSASE.DTOAnoLectivo, ByVal IDEscola As Integer, UtilizadorLOG As String) As Integer
        Dim AL As New InovarDal.DALSASE.AnoLectivo(anoLectivo.PK_AnoLectivo)
        ' The key is copied back from the DTO onto the loaded object before saving.
        AL.Pk_AnoLectivo = anoLectivo.PK_AnoLectivo
        AL.AnoLectivoX = anoLectivo.Ano_Texto
        AL.P1DataInicio = anoLectivo.P1_DataInicio
        AL.P2DataInicio = anoLectivo.P2_DataInicio
        AL.P3DataInicio = anoLectivo.P3_Data_Inicio
        AL.P1DataFim = anoLectivo.P1_DataFim
        AL.P2DataFim = anoLectivo.P2_DataFim
        AL.P3DataFim = anoLectivo.P3_DataFim
        AL.Activo = anoLectivo.Ano_Activo
        AL.PeriodoActivo = anoLectivo.Periodo_Activo
        AL.Ano = anoLectivo.Ano_Inteiro
        AL.Fk_Escola = IDEscola
        AL.ValorMinimoRendimentoSASE = anoLectivo.ValorMinimo_RendimentoSase

        AL.Save(UtilizadorLOG)

        ' The key is read after Save, so the caller gets the academic year's id.
        Return AL.Pk_AnoLectivo

    End Function

#End Region

#Region "NOVOS DADOS NECESSARIOS SASE"

    ''' <summary>
    ''' Always returns five slots, in order: print name, MISI code, NIF, seat-school name, group
    ''' name. A field that is blank or only spaces leaves its slot as "".
    ''' </summary>
    Public Function GetIdentificacaoAlternativa(idescola As Integer) As List(Of String)
        Dim IdentAlt As List(Of String) = {"", "", "", "", ""}.ToList
        Dim config As New InovarDal.DALSASE.Configuraco(InovarDal.DALSASE.Configuraco.Columns.Fk_Escola, idescola)

        If Trim(config.NomeEscolaImpressao) <> "" Then
            IdentAlt(0) = config.NomeEscolaImpressao
        End If

        If Trim(config.CodEscolaMISI) <> "" Then
            IdentAlt(1) = config.CodEscolaMISI
        End If

        If Trim(config.NIFEscola) <> "" Then
            IdentAlt(2) = config.NIFEscola
        End If

        If Trim(config.NomeEscolaSedeAgrupamentoImpressao) <> "" Then
            IdentAlt(3) = config.NomeEscolaSedeAgrupamentoImpressao
        End If

        If Trim(config.NomeAgrupamentoImpressao) <> "" Then
            IdentAlt(4) = config.NomeAgrupamentoImpressao
        End If

        Return IdentAlt
    End Function


    ''' <summary>
    ''' An overload that saves only the school and director identity fields; unlike the other
    ''' GravaConfiguracoes it builds no change text and writes no log.
    ''' </summary>
    Public Sub GravaConfiguracoes(IDEscola As Integer, BIEscola As String, DiretorNaturalDe As String, DiretorConcelhoDe As String, DiretorMorada As String, DiretorBI As String, DiretorValidadeBI As Date, DiretorNIF As String, UtilizadorLOG As String)
        Dim configs As New InovarDal.DALSASE.Configuraco(InovarDal.DALSASE.Configuraco.Columns.Fk_Escola, IDEscola)
        configs.Fk_Escola = IDEscola

        configs.BIEscola = BIEscola
        configs.DiretorNaturalDe = DiretorNaturalDe
        configs.DiretorConcelhoDe = DiretorConcelhoDe
        configs.DiretorMorada = DiretorMorada
        configs.DiretorBI = DiretorBI
        configs.DiretorValidadeBI = DiretorValidadeBI
        configs.DiretorNIF = DiretorNIF
        configs.Save(UtilizadorLOG)
    End Sub

#End Region

    ''' <summary>
    ''' Only an existing record is updated; when the school has none, the method returns without
    ''' saving or logging.
    ''' </summary>
    Public Sub SaveConfiguracoesEmentasGIGE(IDEscola As Integer, NaoImportaEmentas As Boolean, ByVal UtilizadorLOG As String)
        Dim config As New InovarDal.DALSASE.Configuraco(InovarDal.DALSASE.Configuraco.Columns.Fk_Escola, IDEscola)
        If config.IsNew Then Exit Sub

        Dim valorAnterior = config.NaoImportaEmentasSIGE
        config.NaoImportaEmentasSIGE = NaoImportaEmentas
        config.Save(UtilizadorLOG)

        Dim logService As New LogsService
        ' A log entry is written on every call, even when the flag did not change. The old value
        ' is passed separately and also embedded in the "Alterou de ... para ..." description.
        logService.SaveLog("ALTEROU IMPORTACAO EMENTAS SIGE", config.Pk_Configuracao, valorAnterior, "Alterou de " & valorAnterior & " para " & NaoImportaEmentas & "" & "", Date.Now.Year, "", UtilizadorLOG)
    End Sub


End Class
End Namespace
