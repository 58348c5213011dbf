Namespace Pessoal
Partial Public Class ExportacoesService

    ''' <summary>
    ''' The SEPA credit transfer file (pain.001.001.03) to the Treasury (DGT) for the pay lines given, in euros, each
    ''' line's amount its Valor_Receber: written and checked against the XSD by the DGT builder, and returned as the
    ''' file's bytes; Nothing when the lines come to zero or the file fails the XSD.
    ''' </summary>
    Public Function BuildXml_SEPA_DGT_Byte(ByVal AnoVencimento As Integer, ByVal MesVencimento As Integer, ByVal nomeEmissor As String, ByVal ibanEmissor As String, ByVal bicEmissor As String,
                                           ByVal DataTransferencia As Date, ByVal Linhas As List(Of DALDTOs.DTOLinhaFicheiroBanco), ByVal CaminhoFicheiro As String, ByVal CaminhoFicheiroXSD As String,
                                           ByVal CodigoDGT As String, ByVal NumeroFicheiro As String, ByVal FileNumber As Integer, ByVal IDFicheiro As String) As Byte()
        Dim Tx As List(Of DALDTOsPESSOAL.DTOLinhaFicheiroBancoMultiMoeda) = Linhas.Select(Function(l) New DALDTOsPESSOAL.DTOLinhaFicheiroBancoMultiMoeda(
            l.PK_LinhaFicheiro, l.FK_FicheiroBanco, l.FK_Pessoal, l.Numero_Processo, l.Nome_Funcionario, "", l._IBANFuncionario, l._BICSWIFTFuncionario, "", "", "EUR", l.Valor_Receber, False, l.Valor_Receber)).ToList()
        Dim Erros As String = BuildXml_SEPA_DGT_Angola(AnoVencimento, MesVencimento, nomeEmissor, ibanEmissor, bicEmissor, DataTransferencia, Tx, CaminhoFicheiro, CaminhoFicheiroXSD, CodigoDGT, NumeroFicheiro, FileNumber, IDFicheiro)
        If Erros = "-99999999999999999" OrElse Trim(Erros) <> "" OrElse Not System.IO.File.Exists(CaminhoFicheiro) Then Return Nothing
        Return System.IO.File.ReadAllBytes(CaminhoFicheiro)
    End Function

End Class
End Namespace
