' Builds JSON payloads for FichPessoal, FichVencimento, FichAssiduidade, FichTempoServico and
' FichCessacaoFuncoes from FicheiroIGEFEService and packs each one into an in-memory zip. Each
' entry is added only when its flag is set, always in that fixed order. GerarZip only builds and
' returns the zip. EnviarFicheiros saves each payload and the zip under a folder and sends each
' file by path through PessoalManager. EnviarFicheiros_V2 sends the JSON text directly and keeps
' the zip in memory. Both send paths join every reply into one text, keep a flag that stays True
' only while every reply contains "STATUS: OK", and merge per-person log entries through
' BuildLdtoPEnviado.
Imports System.IO
Imports System.Text
Imports ICSharpCode.SharpZipLib.Zip
Imports TalroZo.DALDTOsPESSOAL
Imports TalroZo.GLOBAL_
Imports ServiceStack.Text

''' <summary>
''' Has only shared members and keeps no fields. Each call builds its own service objects and
''' streams, so calls share nothing except the static ServiceStack JsConfig setting.
''' </summary>
Public Class AgregadorExportacaoPessoalIgefe

    ''' <summary>
    ''' Returns the bytes of a zip with one JSON entry per flag set to True, and sends nothing. Each
    ''' service call gets an empty list as its last argument, and only Item1 of each result is used.
    ''' With all five flags False, the result is a finished zip with no entries.
    ''' </summary>
    Public Shared Function GerarZip(ByVal IDEscola As Integer, ByVal dataExp As Date, ByVal versaoSoftware As String, ByVal codigoEscola As Integer,
                                    ByVal anoEconomico As Integer,
                                    ByVal mes As Integer,
                                    ByVal anoLetivoText As String,
                                    ByVal FichPessoal As Boolean,
                                    ByVal FichVencimentos As Boolean,
                                    ByVal FichFaltas As Boolean,
                                    ByVal FichTempoServico As Boolean,
                                    ByVal DataInicioFaltas As Date, ByVal DataFimFaltas As Date,
                                    ByVal ListaCodVinculosME As List(Of Integer),
                                    ByVal LogUtilizadorIP As String,
                                    ByVal ExportacaoExtraCessacaoFunc As Boolean,
                                    NIFEscola As String,
                                    ByVal FichCessacaoFuncoes As Boolean _
                                    , ByVal AnoInicioCessacao As Integer,
                                    ByVal CheckVencimentosProcessados As Boolean) As Byte()

        ' Formatted once, so every file in this export carries the same export-date text.
        Dim dataExpText As String = UtilService.DateTo_ddmmyyyy_ComTracos(dataExp)
        Dim ServiceFicheiroIgefe As New TalroZo.EXP_Pessoal_IGEFE.FicheiroIGEFEService

        'ziptream
        Using ms As MemoryStream = New MemoryStream()

            'Openingtheziparchived
            Using zip As ZipOutputStream = New ZipOutputStream(ms)
                ' Keeps the MemoryStream open when the ZipOutputStream is disposed at End Using;
                ' the outer Using owns and disposes ms.
                zip.IsStreamOwner = False
                ' Level 9 is SharpZipLib's strongest deflate setting on its 0 to 9 scale.
                zip.SetLevel(9)

                'ADICIONAR AO ZIP O FICHEIRO JSON PARA CADA UM DOS TIPOS
                If FichPessoal = True Then
                    ' Every hyphen in the school-year text becomes a slash before it reaches the
                    ' service, so "x-y" arrives as "x/y"; every file type gets the same
                    ' conversion.
                    Dim data = ServiceFicheiroIgefe.GetFicheiroPessoalIgefe(IDEscola, Replace(anoLetivoText, "-", "/"), anoEconomico,
                                                                            mes,
                                                                            dataExpText,
                                                                            versaoSoftware,
                                                                            codigoEscola.ToString(),
                                                                            ListaCodVinculosME,
                                                                            ExportacaoExtraCessacaoFunc,
                                                                            AnoInicioCessacao, CheckVencimentosProcessados, NIFEscola, New List(Of Integer)).Item1

                    ' A Nothing payload adds no entry, so the zip can hold fewer files than the
                    ' number of flags set.
                    AddAsJsonToZip(zip, data, "FichPessoal.json")
                End If
                ' The flags are independent; any combination may be set, and the entries appear in
                ' the zip in the order of these blocks.
                If FichVencimentos = True Then
                    ' Unlike the personal file, this call takes neither IDEscola, NIFEscola nor
                    ' CheckVencimentosProcessados.
                    Dim data = ServiceFicheiroIgefe.GetFicheiroVencimentosIgefe(Replace(anoLetivoText, "-", "/"), anoEconomico,
                                                                            mes,
                                                                            dataExpText,
                                                                            versaoSoftware,
                                                                            codigoEscola.ToString(),
                                                                            ListaCodVinculosME,
                                                                            ExportacaoExtraCessacaoFunc, AnoInicioCessacao, New List(Of Integer)).Item1

                    AddAsJsonToZip(zip, data, "FichVencimento.json")
                End If
                If FichFaltas = True Then
                    ' Only this call receives DataInicioFaltas and DataFimFaltas.
                    Dim data = ServiceFicheiroIgefe.GetFicheiroAssiduidadeIgefe(Replace(anoLetivoText, "-", "/"), anoEconomico,
                                                                                mes, DataInicioFaltas, DataFimFaltas,
                                                                            dataExpText,
                                                                            versaoSoftware,
                                                                            codigoEscola.ToString(),
                                                                            ListaCodVinculosME,
                                                                            ExportacaoExtraCessacaoFunc,
                                                                            AnoInicioCessacao, CheckVencimentosProcessados, New List(Of Integer)).Item1

                    AddAsJsonToZip(zip, data, "FichAssiduidade.json")
                End If
                If FichTempoServico = True Then
                    ' Argument order differs here: anoEconomico comes before the school-year text.
                    Dim data = ServiceFicheiroIgefe.GetFicheiroTempoServicoIgefe(anoEconomico, Replace(anoLetivoText, "-", "/"),
                                                                            mes,
                                                                            dataExpText,
                                                                            versaoSoftware,
                                                                            codigoEscola.ToString(),
                                                                            ListaCodVinculosME,
                                                                            ExportacaoExtraCessacaoFunc, AnoInicioCessacao, CheckVencimentosProcessados, New List(Of Integer)).Item1

                    AddAsJsonToZip(zip, data, "FichTempoServico.json")
                End If
                If FichCessacaoFuncoes = True Then
                    ' Here NIFEscola follows the school code and mes is passed near the end,
                    ' unlike the other service calls.
                    Dim data = ServiceFicheiroIgefe.GetFicheiroCessacaoFuncoesIgefe(Replace(anoLetivoText, "-", "/"), anoEconomico, dataExpText, versaoSoftware, codigoEscola.ToString(), NIFEscola, ListaCodVinculosME, ExportacaoExtraCessacaoFunc, AnoInicioCessacao, CheckVencimentosProcessados, mes, New List(Of Integer)).Item1
                    AddAsJsonToZip(zip, data, "FichCessacaoFuncoes.json")
                End If

                ' Finish writes the zip's central directory; without it the bytes read below would
                ' not form a readable archive.
                zip.Finish()
            End Using
            ' MemoryStream.ToArray still returns the content after Close, so closing first does
            ' not lose the data.
            ms.Close()
            'CONVERTER A RESPOSTA PARA BYTE ARRAY - ESPERADA PELA API
            Return ms.ToArray
        End Using

    End Function
    ''' <summary>
    ''' Serializes one payload with ServiceStack and writes it as a single named zip entry. The
    ''' entry is opened, written and closed in that order, so the next PutNextEntry starts a new
    ''' entry.
    ''' </summary>
    Private Shared Sub AddAsJsonToZip(zip As ZipOutputStream, data As Object, filename As String)

        ' A Nothing payload is skipped, and no entry with that name is created.
        If (data Is Nothing) Then
            Return
        End If

        ' A static ServiceStack setting that stays on after this call, so null properties appear
        ' as explicit null fields here and in later serializations.
        JsConfig.IncludeNullValues = True
        Dim json As String = JsonSerializer.SerializeToString(data)
        ' UTF-8 without a byte order mark, so the zip copy matches the text that SaveAsJson
        ' writes for the same data.
        Dim encoder As New UTF8Encoding(False)
        Dim datab = encoder.GetBytes(json)
        ' The callers pass one fixed name per file type and each block runs at most once, so one
        ' zip never gets two entries with the same name.
        Dim ze As ZipEntry = New ZipEntry(filename)
        ' The entry timestamp is the local time of writing, not dataExp.
        ze.DateTime = Date.Now
        zip.PutNextEntry(ze)
        zip.Write(datab, 0, datab.Length)
        zip.CloseEntry()
    End Sub


    ''' <summary>
    ''' Builds the same five payloads as GerarZip, but first saves each one as JSON under Caminho
    ''' and sends it by path through PessoalManager; the zip is also written to disk.
    ''' LpksPessoalParaForcarEnvio goes to every service call in place of the empty list GerarZip
    ''' uses. Returns the joined replies, the all-OK flag, the zip bytes and the merged per-person
    ''' log.
    ''' </summary>
    Public Shared Function EnviarFicheiros(ByVal IDEscola As Integer, ByVal dataExp As Date, ByVal versaoSoftware As String,
                                           ByVal codigoEscola As Integer,
                                           ByVal anoEconomico As Integer,
                                           ByVal mes As Integer,
                                           ByVal anoLetivoText As String,
                                           Caminho As String,
                                           ByVal FichPessoal As Boolean,
                                           ByVal FichVencimentos As Boolean,
                                           ByVal FichFaltas As Boolean,
                                           ByVal FichTempoServico As Boolean,
                                           ByVal DataInicioFaltas As Date, ByVal DataFimFaltas As Date,
                                           ByVal ListaCodVinculosME As List(Of Integer),
                                           ByVal NomeFicheiroZIP As String,
                                           ByVal ExportacaoExtraCessacaoFunc As Boolean,
                                           NIFEscola As String,
                                           ByVal FichCessacaoFuncoes As Boolean _
                                           , ByVal AnoInicioCessacao As Integer,
                                           ByVal CheckVencimentosProcessados As Boolean,
                                           ByVal LpksPessoalParaForcarEnvio As List(Of Integer)) As Tuple(Of String, Boolean, Byte(), List(Of DTOExpPIGEFELogPessoalEnviado))


        ' Grows by each reply plus a CRLF, once per file sent, in processing order.
        Dim stringMensagens As String = ""

        ' Fixed names inside Caminho: a folder "X" gives "X\FichPessoal.json". A later run on the
        ' same folder overwrites these files.
        Dim CaminhoFichPessoal As String = Path.Combine(Caminho, "FichPessoal.json")
        Dim CaminhoFichVencimentos As String = Path.Combine(Caminho, "FichVencimento.json")
        Dim CaminhoFichAssiduidade As String = Path.Combine(Caminho, "FichAssiduidade.json")
        Dim CaminhoFichTempoServico As String = Path.Combine(Caminho, "FichTempoServico.json")
        Dim CaminhoFichCessacaoFuncoes As String = Path.Combine(Caminho, "FichCessacaoFuncoes.json")

        ' NomeFicheiroZIP is combined as given, so it must already carry any extension it needs.
        Dim CaminhoZip As String = Path.Combine(Caminho, NomeFicheiroZIP)


        ' One PessoalManager instance sends every file of this run.
        Dim PessoalServ As New IgefeLIB.Services.PessoalManager
        Dim dataExpText As String = UtilService.DateTo_ddmmyyyy_ComTracos(dataExp)
        Dim msgFichIgefe As String = ""
        Dim ServiceFicheiroIgefe As New TalroZo.EXP_Pessoal_IGEFE.FicheiroIGEFEService
        ' Starts True and is AND-ed with each reply's status check; if no flag is set, it stays
        ' True.
        Dim EnvioOK = True

        Dim ZipArray As Byte() = Nothing
        ' Ends with one entry per person across all files sent, merged by BuildLdtoPEnviado.
        Dim LogEnviados As New List(Of DTOExpPIGEFELogPessoalEnviado)

        'ziptream
        Using ms As MemoryStream = New MemoryStream()

            'Openingtheziparchived
            Using zip As ZipOutputStream = New ZipOutputStream(ms)
                zip.IsStreamOwner = False
                zip.SetLevel(9)

                'ADICIONAR AO ZIP O FICHEIRO JSON PARA CADA UM DOS TIPOS
                If FichPessoal = True Then

                    Dim data = ServiceFicheiroIgefe.GetFicheiroPessoalIgefe(IDEscola, Replace(anoLetivoText, "-", "/"), anoEconomico,
                                                                            mes,
                                                                            dataExpText,
                                                                            versaoSoftware,
                                                                            codigoEscola.ToString(),
                                                                            ListaCodVinculosME, ExportacaoExtraCessacaoFunc,
                                                                            AnoInicioCessacao, CheckVencimentosProcessados, NIFEscola, LpksPessoalParaForcarEnvio)
                    ' The file must be on disk before EnviarPessoas runs, because that call
                    ' receives only its path and a label.
                    SaveAsJson(data.Item1, CaminhoFichPessoal)
                    PessoalServ.EnviarPessoas(CaminhoFichPessoal, "FichPessoal", msgFichIgefe)

                    ' msgFichIgefe is read after the send, so whatever text the call left in it is
                    ' appended.
                    stringMensagens &= msgFichIgefe & vbCrLf

                    ' Item2 holds this file's per-person log entries; they are merged into
                    ' LogEnviados by person key.
                    BuildLdtoPEnviado(LogEnviados, data.Item2)

                    ' Once a reply fails, EnvioOK stays False. For example, OK, then a reply
                    ' without "STATUS: OK", then OK gives False. The test is a case-sensitive
                    ' substring match.
                    If EnvioOK = True Then
                        EnvioOK = msgFichIgefe.Contains("STATUS: OK")
                    End If


                    ' The zip copy is serialized again from the same Item1, not read back from the
                    ' saved file.
                    AddAsJsonToZip(zip, data.Item1, "FichPessoal.json")

                End If
                If FichVencimentos = True Then

                    Dim data = ServiceFicheiroIgefe.GetFicheiroVencimentosIgefe(Replace(anoLetivoText, "-", "/"), anoEconomico,
                                                                            mes,
                                                                            dataExpText,
                                                                            versaoSoftware,
                                                                            codigoEscola.ToString(),
                                                                            ListaCodVinculosME,
                                                                            ExportacaoExtraCessacaoFunc, AnoInicioCessacao, LpksPessoalParaForcarEnvio)
                    SaveAsJson(data.Item1, CaminhoFichVencimentos)
                    ' Cleared before each send; if the call leaves it untouched, the previous
                    ' file's reply is not appended and tested a second time.
                    msgFichIgefe = ""
                    PessoalServ.EnviarRecibos(CaminhoFichVencimentos, "FichVencimento", msgFichIgefe)

                    stringMensagens &= msgFichIgefe & vbCrLf

                    BuildLdtoPEnviado(LogEnviados, data.Item2)

                    If EnvioOK = True Then
                        EnvioOK = msgFichIgefe.Contains("STATUS: OK")
                    End If

                    AddAsJsonToZip(zip, data.Item1, "FichVencimento.json")

                End If
                If FichFaltas = True Then

                    Dim data = ServiceFicheiroIgefe.GetFicheiroAssiduidadeIgefe(Replace(anoLetivoText, "-", "/"), anoEconomico,
                                                                                mes, DataInicioFaltas, DataFimFaltas,
                                                                            dataExpText,
                                                                            versaoSoftware,
                                                                            codigoEscola.ToString(),
                                                                            ListaCodVinculosME,
                                                                            ExportacaoExtraCessacaoFunc,
                                                                            AnoInicioCessacao, CheckVencimentosProcessados, LpksPessoalParaForcarEnvio)
                    SaveAsJson(data.Item1, CaminhoFichAssiduidade)
                    msgFichIgefe = ""
                    PessoalServ.EnviarAssiduidade(CaminhoFichAssiduidade, "FichAssiduidade", msgFichIgefe)

                    stringMensagens &= msgFichIgefe & vbCrLf

                    BuildLdtoPEnviado(LogEnviados, data.Item2)

                    If EnvioOK = True Then
                        EnvioOK = msgFichIgefe.Contains("STATUS: OK")
                    End If

                    AddAsJsonToZip(zip, data.Item1, "FichAssiduidade.json")


                End If
                If FichTempoServico = True Then
                    Dim data = ServiceFicheiroIgefe.GetFicheiroTempoServicoIgefe(anoEconomico,
                                                                            Replace(anoLetivoText, "-", "/"),
                                                                            mes,
                                                                            dataExpText,
                                                                            versaoSoftware,
                                                                            codigoEscola.ToString(),
                                                                            ListaCodVinculosME,
                                                                            ExportacaoExtraCessacaoFunc, AnoInicioCessacao, CheckVencimentosProcessados, LpksPessoalParaForcarEnvio)
                    SaveAsJson(data.Item1, CaminhoFichTempoServico)
                    msgFichIgefe = ""
                    PessoalServ.EnviarTempoServico(CaminhoFichTempoServico, "FichTempoServico", msgFichIgefe)

                    stringMensagens &= msgFichIgefe & vbCrLf

                    BuildLdtoPEnviado(LogEnviados, data.Item2)

                    If EnvioOK = True Then
                        EnvioOK = msgFichIgefe.Contains("STATUS: OK")
                    End If

                    AddAsJsonToZip(zip, data.Item1, "FichTempoServico.json")
                End If
                If FichCessacaoFuncoes = True Then
                    Dim data = ServiceFicheiroIgefe.GetFicheiroCessacaoFuncoesIgefe(Replace(anoLetivoText, "-", "/"), anoEconomico,
                                                                                    dataExpText,
                                                                                    versaoSoftware,
                                                                                    codigoEscola.ToString(), NIFEscola,
                                                                                    ListaCodVinculosME, ExportacaoExtraCessacaoFunc,
                                                                                    AnoInicioCessacao,
                                                                                    CheckVencimentosProcessados, mes, LpksPessoalParaForcarEnvio)
                    SaveAsJson(data.Item1, CaminhoFichCessacaoFuncoes)
                    msgFichIgefe = ""
                    ' Unlike the other sends, this one takes an extra False argument between the
                    ' label and the message.
                    PessoalServ.EnviarCessacaoFuncoes(CaminhoFichCessacaoFuncoes, "FichCessacaoFuncoes", False, msgFichIgefe)
                    stringMensagens &= msgFichIgefe & vbCrLf

                    BuildLdtoPEnviado(LogEnviados, data.Item2)

                    If EnvioOK = True Then
                        EnvioOK = msgFichIgefe.Contains("STATUS: OK")
                    End If

                    AddAsJsonToZip(zip, data.Item1, "FichCessacaoFuncoes.json")

                End If

                zip.Finish()
            End Using
            ms.Close()
            ZipArray = ms.ToArray
            ' WriteAllBytes creates or overwrites CaminhoZip. It runs only after every selected
            ' send, so no zip is written if an earlier step throws.
            File.WriteAllBytes(CaminhoZip, ZipArray)
        End Using

        ' Item1 is the joined replies, Item2 the all-OK flag, Item3 the zip bytes and Item4 the
        ' merged log.
        Return New Tuple(Of String, Boolean, Byte(), List(Of DTOExpPIGEFELogPessoalEnviado))(stringMensagens, EnvioOK, ZipArray, LogEnviados)

    End Function

    ''' <summary>
    ''' Follows the same flow as EnviarFicheiros, but nothing is written to disk. Each payload goes
    ''' to PessoalManager as JSON text from ToJson, and the zip bytes are only returned, so no
    ''' folder or zip name is needed.
    ''' </summary>
    Public Shared Function EnviarFicheiros_V2(ByVal IDEscola As Integer, ByVal dataExp As Date, ByVal versaoSoftware As String,
                                           ByVal codigoEscola As Integer,
                                           ByVal anoEconomico As Integer,
                                           ByVal mes As Integer,
                                           ByVal anoLetivoText As String,
                                           ByVal FichPessoal As Boolean,
                                           ByVal FichVencimentos As Boolean,
                                           ByVal FichFaltas As Boolean,
                                           ByVal FichTempoServico As Boolean,
                                           ByVal DataInicioFaltas As Date, ByVal DataFimFaltas As Date,
                                           ByVal ListaCodVinculosME As List(Of Integer),
                                           ByVal ExportacaoExtraCessacaoFunc As Boolean,
                                           NIFEscola As String,
                                           ByVal FichCessacaoFuncoes As Boolean _
                                           , ByVal AnoInicioCessacao As Integer,
                                           ByVal CheckVencimentosProcessados As Boolean,
                                           ByVal LpksPessoalParaForcarEnvio As List(Of Integer)) As Tuple(Of String, Boolean, Byte(), List(Of DTOExpPIGEFELogPessoalEnviado))


        Dim stringMensagens As String = ""


        Dim PessoalServ As New IgefeLIB.Services.PessoalManager
        Dim dataExpText As String = UtilService.DateTo_ddmmyyyy_ComTracos(dataExp)
        Dim msgFichIgefe As String = ""
        Dim ZipArray As Byte() = Nothing
        Dim ServiceFicheiroIgefe As New TalroZo.EXP_Pessoal_IGEFE.FicheiroIGEFEService
        Dim EnvioOK = True
        Dim LogEnviados As New List(Of DTOExpPIGEFELogPessoalEnviado)

        'ziptream
        Using ms As MemoryStream = New MemoryStream()

            'Openingtheziparchived
            Using zip As ZipOutputStream = New ZipOutputStream(ms)
                zip.IsStreamOwner = False
                zip.SetLevel(9)

                'ADICIONAR AO ZIP O FICHEIRO JSON PARA CADA UM DOS TIPOS
                If FichPessoal = True Then

                    Dim data = ServiceFicheiroIgefe.GetFicheiroPessoalIgefe(IDEscola, Replace(anoLetivoText, "-", "/"), anoEconomico,
                                                                            mes,
                                                                            dataExpText,
                                                                            versaoSoftware,
                                                                            codigoEscola.ToString(),
                                                                            ListaCodVinculosME, ExportacaoExtraCessacaoFunc,
                                                                            AnoInicioCessacao, CheckVencimentosProcessados, NIFEscola, LpksPessoalParaForcarEnvio)

                    ' The sent text comes from ServiceStack ToJson on Item1, while the zip entry
                    ' below is serialized separately by AddAsJsonToZip.
                    PessoalServ.EnviarPessoas(data.Item1.ToJson, msgFichIgefe)
                    stringMensagens &= msgFichIgefe & vbCrLf

                    BuildLdtoPEnviado(LogEnviados, data.Item2)

                    If EnvioOK = True Then
                        EnvioOK = msgFichIgefe.Contains("STATUS: OK")
                    End If

                    AddAsJsonToZip(zip, data.Item1, "FichPessoal.json")

                End If
                If FichVencimentos = True Then
                    Dim data = ServiceFicheiroIgefe.GetFicheiroVencimentosIgefe(Replace(anoLetivoText, "-", "/"), anoEconomico,
                                                                            mes,
                                                                            dataExpText,
                                                                            versaoSoftware,
                                                                            codigoEscola.ToString(),
                                                                            ListaCodVinculosME,
                                                                            ExportacaoExtraCessacaoFunc, AnoInicioCessacao, LpksPessoalParaForcarEnvio)
                    msgFichIgefe = ""
                    PessoalServ.EnviarRecibos(data.Item1.ToJson, msgFichIgefe)

                    stringMensagens &= msgFichIgefe & vbCrLf

                    BuildLdtoPEnviado(LogEnviados, data.Item2)

                    If EnvioOK = True Then
                        EnvioOK = msgFichIgefe.Contains("STATUS: OK")
                    End If

                    AddAsJsonToZip(zip, data.Item1, "FichVencimento.json")

                End If
                If FichFaltas = True Then

                    Dim data = ServiceFicheiroIgefe.GetFicheiroAssiduidadeIgefe(Replace(anoLetivoText, "-", "/"), anoEconomico,
                                                                                mes, DataInicioFaltas, DataFimFaltas,
                                                                            dataExpText,
                                                                            versaoSoftware,
                                                                            codigoEscola.ToString(),
                                                                            ListaCodVinculosME,
                                                                            ExportacaoExtraCessacaoFunc,
                                                                            AnoInicioCessacao, CheckVencimentosProcessados, LpksPessoalParaForcarEnvio)
                    msgFichIgefe = ""
                    PessoalServ.EnviarAssiduidade(data.Item1.ToJson, msgFichIgefe)

                    stringMensagens &= msgFichIgefe & vbCrLf

                    BuildLdtoPEnviado(LogEnviados, data.Item2)

                    If EnvioOK = True Then
                        EnvioOK = msgFichIgefe.Contains("STATUS: OK")
                    End If

                    AddAsJsonToZip(zip, data.Item1, "FichAssiduidade.json")

                End If
                If FichTempoServico = True Then
                    Dim data = ServiceFicheiroIgefe.GetFicheiroTempoServicoIgefe(anoEconomico,
                                                                            Replace(anoLetivoText, "-", "/"),
                                                                            mes,
                                                                            dataExpText,
                                                                            versaoSoftware,
                                                                            codigoEscola.ToString(),
                                                                            ListaCodVinculosME,
                                                                            ExportacaoExtraCessacaoFunc, AnoInicioCessacao, CheckVencimentosProcessados, LpksPessoalParaForcarEnvio)
                    msgFichIgefe = ""
                    PessoalServ.EnviarTempoServico(data.Item1.ToJson, msgFichIgefe)

                    stringMensagens &= msgFichIgefe & vbCrLf

                    BuildLdtoPEnviado(LogEnviados, data.Item2)

                    If EnvioOK = True Then
                        EnvioOK = msgFichIgefe.Contains("STATUS: OK")
                    End If

                    AddAsJsonToZip(zip, data.Item1, "FichTempoServico.json")

                End If
                If FichCessacaoFuncoes = True Then
                    Dim data = ServiceFicheiroIgefe.GetFicheiroCessacaoFuncoesIgefe(Replace(anoLetivoText, "-", "/"), anoEconomico,
                                                                            dataExpText,
                                                                            versaoSoftware,
                                                                            codigoEscola.ToString(), NIFEscola,
                                                                            ListaCodVinculosME, ExportacaoExtraCessacaoFunc,
                                                                            AnoInicioCessacao, CheckVencimentosProcessados, mes, LpksPessoalParaForcarEnvio)
                    msgFichIgefe = ""
                    ' Called with only the JSON text and the message, without the extra False used
                    ' by the path-based send.
                    PessoalServ.EnviarCessacaoFuncoes(data.Item1.ToJson, msgFichIgefe)
                    stringMensagens &= msgFichIgefe & vbCrLf

                    BuildLdtoPEnviado(LogEnviados, data.Item2)

                    If EnvioOK = True Then
                        EnvioOK = msgFichIgefe.Contains("STATUS: OK")
                    End If

                    AddAsJsonToZip(zip, data.Item1, "FichCessacaoFuncoes.json")
                End If

                zip.Finish()
            End Using
            ms.Close()
            ' ZipArray goes back to the caller in the tuple and is not saved anywhere.
            ZipArray = ms.ToArray
        End Using

        Return New Tuple(Of String, Boolean, Byte(), List(Of DTOExpPIGEFELogPessoalEnviado))(stringMensagens, EnvioOK, ZipArray, LogEnviados)

    End Function

    ''' <summary>
    ''' Merges new log entries into the running list, keyed by _FkPessoal. A person not yet listed
    ''' has the new entry added as is, the same object rather than a copy. A listed person's entry
    ''' only gains flags: each True sets a flag, and a False never clears one. For example, person 7
    ''' with _FichPessoal True and later _FichVencimentos True ends as one entry with both True.
    ''' Duplicates within LdtoNovo merge the same way.
    ''' </summary>
    Private Shared Sub BuildLdtoPEnviado(ByRef LdtoFinal As List(Of DTOExpPIGEFELogPessoalEnviado), ByVal LdtoNovo As List(Of DTOExpPIGEFELogPessoalEnviado))

        For Each item In LdtoNovo
            ' A linear search for each new item, so the cost grows with existing entries times new
            ' entries.
            Dim pessoal As DTOExpPIGEFELogPessoalEnviado = LdtoFinal.FirstOrDefault(Function(x) x._FkPessoal = item._FkPessoal)
            If pessoal Is Nothing Then
                LdtoFinal.Add(item)
            Else
                ' Flags are only ever raised here, so the merged entry reports every file type the
                ' person appeared in.
                If item._FichPessoal Then pessoal._FichPessoal = True
                If item._FichVencimentos Then pessoal._FichVencimentos = True
                If item._FichFaltas Then pessoal._FichFaltas = True
                If item._FichCessacao Then pessoal._FichCessacao = True
                If item._FichTempoServico Then pessoal._FichTempoServico = True
            End If
        Next

    End Sub

    ''' <summary>
    ''' Writes Data as JSON text to Path, creating or overwriting the file. A Nothing Data writes
    ''' nothing and leaves any older file at Path in place.
    ''' </summary>
    Public Shared Sub SaveAsJson(Data As Object, Path As String)

        If (Data Is Nothing) Then
            Return
        End If

        ' Set here as well, because EnviarFicheiros saves each file before any zip entry is
        ' serialized, so the saved file also keeps null fields.
        JsConfig.IncludeNullValues = True
        Dim json As String = JsonSerializer.SerializeToString(Data)
        File.WriteAllText(Path, json)

    End Sub

End Class
