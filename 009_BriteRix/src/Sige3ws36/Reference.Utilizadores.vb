Option Strict On
Option Explicit On

Namespace Sige3ws36

    ''' <summary>
    ''' The operations of the service that TalroZo's staff and guardian exports call and the contract above lacks:
    ''' users by type, the school years, the user matched to a member of staff, and a student's parents.
    ''' </summary>
    Partial Public Interface SIGE3WebServiceSoap

        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True),
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetAllUtilizadorByTipo", ReplyAction:="*")>
        Function GetAllUtilizadorByTipo(ByVal Tipo As UtilizadorTipos) As WSUtilizador()

        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True),
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetAnosLectivos", ReplyAction:="*")>
        Function GetAnosLectivos() As WSAnoLectivo()

        ''' <summary>
        ''' The user whose id, number, tax number or card matches; callers pass -9999 or "----QQQQQQQ" for what must not match.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True),
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetUtilizadorParaInovarASE", ReplyAction:="*")>
        Function GetUtilizadorParaInovarASE(ByVal ID As Long, ByVal Processo As Long, ByVal NContribuinte As String, ByVal BI As String, ByVal ExternalID As String) As WSUtilizador

        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True),
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/SalvarUtilzadorFiliacao", ReplyAction:="*")>
        Function SalvarUtilzadorFiliacao(ByVal filiacao As WSUtilizadorFiliacao) As ResultOfInt64

    End Interface

    Partial Public Class SIGE3WebServiceSoapClient

        Public Function GetAllUtilizadorByTipo(ByVal Tipo As UtilizadorTipos) As WSUtilizador() Implements SIGE3WebServiceSoap.GetAllUtilizadorByTipo
            Return MyBase.Channel.GetAllUtilizadorByTipo(Tipo)
        End Function

        Public Function GetAnosLectivos() As WSAnoLectivo() Implements SIGE3WebServiceSoap.GetAnosLectivos
            Return MyBase.Channel.GetAnosLectivos()
        End Function

        Public Function GetUtilizadorParaInovarASE(ByVal ID As Long, ByVal Processo As Long, ByVal NContribuinte As String, ByVal BI As String, ByVal ExternalID As String) As WSUtilizador Implements SIGE3WebServiceSoap.GetUtilizadorParaInovarASE
            Return MyBase.Channel.GetUtilizadorParaInovarASE(ID, Processo, NContribuinte, BI, ExternalID)
        End Function

        Public Function SalvarUtilzadorFiliacao(ByVal filiacao As WSUtilizadorFiliacao) As ResultOfInt64 Implements SIGE3WebServiceSoap.SalvarUtilzadorFiliacao
            Return MyBase.Channel.SalvarUtilzadorFiliacao(filiacao)
        End Function

    End Class

    ''' <summary>
    ''' The user's type and school year, after the 45 elements of Reference.Documentos.
    ''' </summary>
    Partial Public Class WSUtilizador

        <System.Xml.Serialization.XmlElementAttribute(Order:=45)>
        Public Property Tipo As UtilizadorTipos

        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=True, Order:=46)>
        Public Property AnolectivoID As Long?

    End Class

    ''' <summary>
    ''' One user's meals of a day: booked and eaten, by period (0 lunch), with the user's support level.
    ''' </summary>
    Partial Public Class WSTotaisRefeicao
        Public Property Processo As String
        Public Property TipoPeriodo As Integer
        Public Property Marcadas As Integer
        Public Property Consumidas As Integer
        Public Property EscalaoNome As String
    End Class

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>
    Public Class WSAnoLectivo
        Inherits WSBase
        Public Property ID As Long
        Public Property Nome As String
    End Class

    ''' <summary>
    ''' A student's parents and guardian (refUtilizador is the student's user id).
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>
    Public Class WSUtilizadorFiliacao
        Inherits WSBase
        Public Property ID As Long
        Public Property refUtilizador As Long
        Public Property ExternalID As String
        Public Property Pai As String
        Public Property NIFPai As String
        Public Property MoradaPai As String
        Public Property LocalidadePai As String
        Public Property CodigoPostalPai As String
        Public Property TelefonePai As String
        Public Property TelemovelPai As String
        Public Property EmailPai As String
        Public Property Mae As String
        Public Property NIFMae As String
        Public Property MoradaMae As String
        Public Property LocalidadeMae As String
        Public Property CodigoPostalMae As String
        Public Property TelefoneMae As String
        Public Property TelemovelMae As String
        Public Property EmailMae As String
        Public Property EncEducacao As String
        Public Property EncEmail As String
        Public Property TelCasa As String
        Public Property Telemovel As String
    End Class

End Namespace
