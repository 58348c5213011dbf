' Declares one completion event per SOAP operation on the SIGE3WebService client proxy, a partial
' class whose other parts share these declarations. Each event is typed by its own completed-event
' delegate, which fixes the handler signature and the arguments a subscriber receives. A Visual
' Basic event can be raised only from inside its declaring class, so any partial part of
' SIGE3WebService may raise these, while outside code can only attach or detach handlers. Option
' Strict Off applies to this file alone and allows late binding and implicit narrowing conversions
' here.
Option Strict Off
Option Explicit On

Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Sige3ws
    
    Partial Public Class SIGE3WebService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' RaiseEvent on an event with no attached handler does nothing, so a completion that
        ''' nobody subscribed to is dropped without an error.
        ''' </summary>
        Public Event DsGetAllDisciplinaCompleted As DsGetAllDisciplinaCompletedEventHandler
        
        Public Event DsGetAllEscalaoCompleted As DsGetAllEscalaoCompletedEventHandler
        
        Public Event DsGetAllHorarioCompleted As DsGetAllHorarioCompletedEventHandler
        
        Public Event DsGetAllTurmaCompleted As DsGetAllTurmaCompletedEventHandler
        
        Public Event DsGetAllUtilizadorCompleted As DsGetAllUtilizadorCompletedEventHandler
        
        Public Event DsGetListaEscaloesCompleted As DsGetListaEscaloesCompletedEventHandler
        
        Public Event DsGetRefeicoesCompleted As DsGetRefeicoesCompletedEventHandler
        
        ''' <summary>
        ''' DsGetMovimentosCompleted and GetMovimentosCompleted have separate delegate types, so a
        ''' handler attached to one is not called when the other is raised; the same holds for the
        ''' other Ds-prefixed events and their plain counterparts.
        ''' </summary>
        Public Event DsGetMovimentosCompleted As DsGetMovimentosCompletedEventHandler
        
        Public Event GetUtilizadorByExternalIDCompleted As GetUtilizadorByExternalIDCompletedEventHandler
        
        Public Event GetCicloCompleted As GetCicloCompletedEventHandler
        
        Public Event GetDisciplinaCompleted As GetDisciplinaCompletedEventHandler
        
        Public Event GetEscalaoCompleted As GetEscalaoCompletedEventHandler
        
        Public Event GetHorarioCompleted As GetHorarioCompletedEventHandler
        
        Public Event GetUtilizadorGrupoCompleted As GetUtilizadorGrupoCompletedEventHandler
        
        Public Event GetTurmaCompleted As GetTurmaCompletedEventHandler
        
        Public Event GetProdutoCompleted As GetProdutoCompletedEventHandler
        
        Public Event GetByCodigoCompleted As GetByCodigoCompletedEventHandler
        
        Public Event GetByExternalIDCompleted As GetByExternalIDCompletedEventHandler
        
        Public Event GetUtilizadorCompleted As GetUtilizadorCompletedEventHandler
        
        Public Event SetEscalaoCompleted As SetEscalaoCompletedEventHandler
        
        Public Event UtilizadorAdicionarTurmaCompleted As UtilizadorAdicionarTurmaCompletedEventHandler
        
        Public Event UtilizadorRemoverTurmaCompleted As UtilizadorRemoverTurmaCompletedEventHandler
        
        Public Event GetListaEscaloesCompleted As GetListaEscaloesCompletedEventHandler
        
        Public Event ApagarHorarioCompleted As ApagarHorarioCompletedEventHandler
        
        Public Event DesapagarHorarioCompleted As DesapagarHorarioCompletedEventHandler
        
        Public Event GetMovimentosCompleted As GetMovimentosCompletedEventHandler
        
        Public Event GetRefeicoesCompleted As GetRefeicoesCompletedEventHandler
        
        ''' <summary>
        ''' GetRefeicoes2Completed is a separate event from GetRefeicoesCompleted, so a subscriber
        ''' must attach to the one that matches the operation it calls.
        ''' </summary>
        Public Event GetRefeicoes2Completed As GetRefeicoes2CompletedEventHandler
        
        Public Event SetSaldoSubsidioCompleted As SetSaldoSubsidioCompletedEventHandler
        
        Public Event RetornarSaldoSubsidioCompleted As RetornarSaldoSubsidioCompletedEventHandler
        
        Public Event SetSaldoManuaisCompleted As SetSaldoManuaisCompletedEventHandler
        
        Public Event RetornarSaldoManuaisCompleted As RetornarSaldoManuaisCompletedEventHandler
        
        Public Event QuemEstaNaEscolaCompleted As QuemEstaNaEscolaCompletedEventHandler
        
        Public Event MultaCompleted As MultaCompletedEventHandler
        
        Public Event VendaCompleted As VendaCompletedEventHandler
        
        Public Event AddGroupToUserCompleted As AddGroupToUserCompletedEventHandler
        
        Public Event RemoveGroupFromUserCompleted As RemoveGroupFromUserCompletedEventHandler
        
        ''' <summary>
        ''' The WithExternalID and WithoutExternalID events come in pairs, each with its own
        ''' delegate; subscribing to one member of a pair does not deliver the other's results.
        ''' </summary>
        Public Event GetAllAnoWithExternalIDCompleted As GetAllAnoWithExternalIDCompletedEventHandler
        
        Public Event GetAllAnoWithoutExternalIDCompleted As GetAllAnoWithoutExternalIDCompletedEventHandler
        
        Public Event GetAllCicloWithExternalIDCompleted As GetAllCicloWithExternalIDCompletedEventHandler
        
        Public Event GetAllCicloWithoutExternalIDCompleted As GetAllCicloWithoutExternalIDCompletedEventHandler
        
        Public Event GetAllDisciplinaWithExternalIDCompleted As GetAllDisciplinaWithExternalIDCompletedEventHandler
        
        Public Event GetAllDisciplinaWithoutExternalIDCompleted As GetAllDisciplinaWithoutExternalIDCompletedEventHandler
        
        Public Event PassarTodasParaSemTurmaCompleted As PassarTodasParaSemTurmaCompletedEventHandler
        
        ''' <summary>
        ''' SalvarUtilzador2Completed keeps that exact spelling, and any handler wiring by name must
        ''' match it.
        ''' </summary>
        Public Event SalvarUtilzador2Completed As SalvarUtilzador2CompletedEventHandler
        
        Public Event GetAllEscalaoWithExternalIDCompleted As GetAllEscalaoWithExternalIDCompletedEventHandler
        
        Public Event GetAllEscalaoWithoutExternalIDCompleted As GetAllEscalaoWithoutExternalIDCompletedEventHandler
        
        Public Event GetAllTurmaWithExternalIDCompleted As GetAllTurmaWithExternalIDCompletedEventHandler
        
        Public Event GetAllTurmaWithoutExternalIDCompleted As GetAllTurmaWithoutExternalIDCompletedEventHandler
        
        Public Event GetAllUtilizadorWithExternalIDCompleted As GetAllUtilizadorWithExternalIDCompletedEventHandler
        
        Public Event GetAllUtilizadorWithoutExternalIDCompleted As GetAllUtilizadorWithoutExternalIDCompletedEventHandler
        
        ''' <summary>
        ''' Handlers attach through AddHandler or through a WithEvents field with a Handles clause;
        ''' a handler added twice runs twice on each raise, and RemoveHandler detaches one
        ''' registration at a time.
        ''' </summary>
        Public Event GetAllUtilizadorGrupoWithExternalIDCompleted As GetAllUtilizadorGrupoWithExternalIDCompletedEventHandler
        
    End Class
    
End Namespace
