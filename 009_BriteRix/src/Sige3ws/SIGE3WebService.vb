' Client proxy for the SIGE3WebService SOAP endpoint, built on SoapHttpClientProtocol. It declares
' one SendOrPostCallback field per remote operation and a matching public completion event, so
' asynchronous calls can report back to their callers. The constructor reads the endpoint URL from
' the application settings. The Url and UseDefaultCredentials properties shadow the base ones and
' share one flag, useDefaultCredentialsSetExplicitly. Together they turn off default credentials
' when the proxy moves from a local file-system URL to another kind of URL, but only if the caller
' never chose a credential setting.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Sige3ws
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="SIGE3WebServiceSoap", [Namespace]:="http://tempuri.org/"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(WSBase))>  _
    Partial Public Class SIGE3WebService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Each SendOrPostCallback field holds the delegate that hands one operation's asynchronous
        ''' completion back to the caller's synchronization context. The code shown only declares
        ''' these fields, so each stays Nothing until something assigns it.
        ''' </summary>
        Private MarkDocumentosAsExportedOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetImagemProdutoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetProdutoIOByProdutoDatasOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ActualizarChaveUtilizadorOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SalvarAnoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SalvarDisciplinaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private AlterarFotoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SalvarEscalaoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SalvarHorarioOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SalvarHorarioMultiUtilizadorOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SalvarTurmaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SalvarProdutoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SalvarUtilzadorOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SalvarGrupoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetAllAnoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetAllProdutoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetAllCicloOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetAllRegimeEnsinoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetAllDisciplinaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetAllEscalaoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetAllHorarioOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetAllTurmaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetAllUtilizadorOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetAllUtilizadorInfoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetAllGrupoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private DsGetAllAnoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private DsGetAllCicloOperationCompleted As System.Threading.SendOrPostCallback
        
        Private DsGetAllDisciplinaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private DsGetAllEscalaoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private DsGetAllHorarioOperationCompleted As System.Threading.SendOrPostCallback
        
        Private DsGetAllTurmaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private DsGetAllUtilizadorOperationCompleted As System.Threading.SendOrPostCallback
        
        Private DsGetListaEscaloesOperationCompleted As System.Threading.SendOrPostCallback
        
        Private DsGetRefeicoesOperationCompleted As System.Threading.SendOrPostCallback
        
        Private DsGetMovimentosOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetUtilizadorByExternalIDOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetCicloOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetDisciplinaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetEscalaoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetHorarioOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetUtilizadorGrupoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetTurmaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetProdutoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetByCodigoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetByExternalIDOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetUtilizadorOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SetEscalaoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private UtilizadorAdicionarTurmaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private UtilizadorRemoverTurmaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetListaEscaloesOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ApagarHorarioOperationCompleted As System.Threading.SendOrPostCallback
        
        Private DesapagarHorarioOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetMovimentosOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetRefeicoesOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' GetRefeicoes2 has its own callback field, separate from GetRefeicoesOperationCompleted,
        ''' so the two operations never share a completion delegate.
        ''' </summary>
        Private GetRefeicoes2OperationCompleted As System.Threading.SendOrPostCallback
        
        Private SetSaldoSubsidioOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RetornarSaldoSubsidioOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SetSaldoManuaisOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RetornarSaldoManuaisOperationCompleted As System.Threading.SendOrPostCallback
        
        Private QuemEstaNaEscolaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private MultaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private VendaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private AddGroupToUserOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RemoveGroupFromUserOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The WithExternalID and WithoutExternalID variants of each query are separate remote
        ''' operations, and each gets its own callback field.
        ''' </summary>
        Private GetAllAnoWithExternalIDOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetAllAnoWithoutExternalIDOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetAllCicloWithExternalIDOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetAllCicloWithoutExternalIDOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetAllDisciplinaWithExternalIDOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetAllDisciplinaWithoutExternalIDOperationCompleted As System.Threading.SendOrPostCallback
        
        Private PassarTodasParaSemTurmaOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' SalvarUtilzador2 keeps its own callback, distinct from
        ''' SalvarUtilzadorOperationCompleted, even though the names are spelled alike.
        ''' </summary>
        Private SalvarUtilzador2OperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetAllEscalaoWithExternalIDOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetAllEscalaoWithoutExternalIDOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetAllTurmaWithExternalIDOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetAllTurmaWithoutExternalIDOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetAllUtilizadorWithExternalIDOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetAllUtilizadorWithoutExternalIDOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' UtilizadorGrupo appears here only in its WithExternalID form. No WithoutExternalID field
        ''' is declared for it in this class.
        ''' </summary>
        Private GetAllUtilizadorGrupoWithExternalIDOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' True means the credential choice belongs to the caller, or the endpoint was not local at
        ''' construction. False means the constructor switched default credentials on for a local
        ''' file-system URL. The Url setter reads this flag to decide whether it may clear those
        ''' credentials.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Sub New()
            ' The base constructor runs first, so the SoapHttpClientProtocol state exists before
            ' Url and credentials are assigned below.
            MyBase.New
            ' Assigning through Me.Url goes through the shadowed setter below. At this point the
            ' explicit flag still has its default value of False.
            Me.Url = Global.BriteRix.My.MySettings.Default.BriteRix_Sige3ws_SIGE3WebService
            ' Default credentials are switched on automatically only when the configured URL is
            ' judged to be a local file-system service.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' This goes through the shadowed UseDefaultCredentials setter, which sets the flag
                ' to True. The next line must come after it to reset the flag to False; in the
                ' reverse order the flag would end up True and the automatic switch-off in the Url
                ' setter could never happen.
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For a non-local endpoint the flag is marked explicit at once. Later Url changes
                ' therefore never touch the credential setting, and it stays whatever the base
                ' class or caller made it.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows hides the base Url only for references typed as this class. A caller holding a
        ''' SoapHttpClientProtocol reference sets the base property directly and skips the
        ''' credential check below.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' All three conditions must hold: the current URL is local, the caller never set
                ' credentials, and the new URL is not local. Example: constructed with a local
                ' URL, UseDefaultCredentials is True and the flag is False. Setting Url to a
                ' non-local address then clears default credentials. Had the caller set
                ' UseDefaultCredentials first, the flag would be True and nothing would change.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' This writes MyBase directly rather than Me.UseDefaultCredentials, so the
                    ' explicit flag stays False and this automatic change is not recorded as the
                    ' caller's choice.
                    MyBase.UseDefaultCredentials = false
                End If
                ' The new URL is stored only after the check, because the check compares the old
                ' MyBase.Url with the incoming value.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Shadowed so that any assignment made through this class is recorded as the caller's
        ''' explicit choice, which the Url setter then respects.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                ' The value goes straight to the base property. The new value itself does not
                ' matter to the flag: setting either True or False counts as explicit.
                MyBase.UseDefaultCredentials = value
                ' After construction, nothing in this class sets the flag back to False. One
                ' assignment here permanently stops the Url setter from changing credentials.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        '''<remarks/>
        Public Event MarkDocumentosAsExportedCompleted As MarkDocumentosAsExportedCompletedEventHandler
        
        '''<remarks/>
        Public Event GetImagemProdutoCompleted As GetImagemProdutoCompletedEventHandler
        
        '''<remarks/>
        Public Event GetProdutoIOByProdutoDatasCompleted As GetProdutoIOByProdutoDatasCompletedEventHandler
        
        '''<remarks/>
        Public Event ActualizarChaveUtilizadorCompleted As ActualizarChaveUtilizadorCompletedEventHandler
        
        '''<remarks/>
        Public Event SalvarAnoCompleted As SalvarAnoCompletedEventHandler
        
        '''<remarks/>
        Public Event SalvarDisciplinaCompleted As SalvarDisciplinaCompletedEventHandler
        
        '''<remarks/>
        Public Event AlterarFotoCompleted As AlterarFotoCompletedEventHandler
        
        '''<remarks/>
        Public Event SalvarEscalaoCompleted As SalvarEscalaoCompletedEventHandler
        
        '''<remarks/>
        Public Event SalvarHorarioCompleted As SalvarHorarioCompletedEventHandler
        
        '''<remarks/>
        Public Event SalvarHorarioMultiUtilizadorCompleted As SalvarHorarioMultiUtilizadorCompletedEventHandler
        
        '''<remarks/>
        Public Event SalvarTurmaCompleted As SalvarTurmaCompletedEventHandler
        
        '''<remarks/>
        Public Event SalvarProdutoCompleted As SalvarProdutoCompletedEventHandler
        
        '''<remarks/>
        Public Event SalvarUtilzadorCompleted As SalvarUtilzadorCompletedEventHandler
        
        '''<remarks/>
        Public Event SalvarGrupoCompleted As SalvarGrupoCompletedEventHandler
        
        '''<remarks/>
        Public Event GetAllAnoCompleted As GetAllAnoCompletedEventHandler
        
        '''<remarks/>
        Public Event GetAllProdutoCompleted As GetAllProdutoCompletedEventHandler
        
        '''<remarks/>
        Public Event GetAllCicloCompleted As GetAllCicloCompletedEventHandler
        
        '''<remarks/>
        Public Event GetAllRegimeEnsinoCompleted As GetAllRegimeEnsinoCompletedEventHandler
        
        '''<remarks/>
        Public Event GetAllDisciplinaCompleted As GetAllDisciplinaCompletedEventHandler
        
        '''<remarks/>
        Public Event GetAllEscalaoCompleted As GetAllEscalaoCompletedEventHandler
        
        '''<remarks/>
        Public Event GetAllHorarioCompleted As GetAllHorarioCompletedEventHandler
        
        '''<remarks/>
        Public Event GetAllTurmaCompleted As GetAllTurmaCompletedEventHandler
        
        '''<remarks/>
        Public Event GetAllUtilizadorCompleted As GetAllUtilizadorCompletedEventHandler
        
        '''<remarks/>
        Public Event GetAllUtilizadorInfoCompleted As GetAllUtilizadorInfoCompletedEventHandler
        
        '''<remarks/>
        Public Event GetAllGrupoCompleted As GetAllGrupoCompletedEventHandler
        
        '''<remarks/>
        Public Event DsGetAllAnoCompleted As DsGetAllAnoCompletedEventHandler
        
        '''<remarks/>
        Public Event DsGetAllCicloCompleted As DsGetAllCicloCompletedEventHandler
        
    End Class
    
End Namespace
