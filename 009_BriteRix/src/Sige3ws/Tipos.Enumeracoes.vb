Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Sige3ws
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.18408"),  _
     System.Serializable(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Enum ProdutoTipos
        
        '''<remarks/>
        Produto
        
        '''<remarks/>
        Serviço
        
        '''<remarks/>
        Refeição
        
        '''<remarks/>
        Prolongamento
        
        '''<remarks/>
        Prolongamento_Avulso
        
        '''<remarks/>
        Bus_Ticket
        
        '''<remarks/>
        Bus_Passe
        
        '''<remarks/>
        Bilhete
        
        '''<remarks/>
        Transportes
        
        '''<remarks/>
        Parque_PrePago
        
        '''<remarks/>
        Parque_PosPago
        
        '''<remarks/>
        Outros
        
        '''<remarks/>
        Seleccionar
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.18408"),  _
     System.Serializable(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Enum ProdutoIOTipo
        
        '''<remarks/>
        Entrada
        
        '''<remarks/>
        Saida
        
        '''<remarks/>
        RegularizacaoEntrada
        
        '''<remarks/>
        RegularizacaoSaida
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.18408"),  _
     System.Serializable(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Enum TerceiroTipos
        
        '''<remarks/>
        Seleccionar
        
        '''<remarks/>
        Cliente
        
        '''<remarks/>
        Fornecedor
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub GetAllDisciplinaCompletedEventHandler(ByVal sender As Object, ByVal e As GetAllDisciplinaCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub GetAllDisciplinaWithExternalIDCompletedEventHandler(ByVal sender As Object, ByVal e As GetAllDisciplinaWithExternalIDCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub GetAllDisciplinaWithoutExternalIDCompletedEventHandler(ByVal sender As Object, ByVal e As GetAllDisciplinaWithoutExternalIDCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub GetAllDocumentosNotExportedCompletedEventHandler(ByVal sender As Object, ByVal e As GetAllDocumentosNotExportedCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub GetAllEscalaoCompletedEventHandler(ByVal sender As Object, ByVal e As GetAllEscalaoCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub GetAllEscalaoWithExternalIDCompletedEventHandler(ByVal sender As Object, ByVal e As GetAllEscalaoWithExternalIDCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub GetAllEscalaoWithoutExternalIDCompletedEventHandler(ByVal sender As Object, ByVal e As GetAllEscalaoWithoutExternalIDCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub GetAllGrupoCompletedEventHandler(ByVal sender As Object, ByVal e As GetAllGrupoCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub GetAllHorarioCompletedEventHandler(ByVal sender As Object, ByVal e As GetAllHorarioCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub GetAllHorarioWithExternalIDCompletedEventHandler(ByVal sender As Object, ByVal e As GetAllHorarioWithExternalIDCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub GetAllHorarioWithoutExternalIDCompletedEventHandler(ByVal sender As Object, ByVal e As GetAllHorarioWithoutExternalIDCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub GetAllProdutoCompletedEventHandler(ByVal sender As Object, ByVal e As GetAllProdutoCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub GetAllRegimeEnsinoCompletedEventHandler(ByVal sender As Object, ByVal e As GetAllRegimeEnsinoCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub GetAllTurmaCompletedEventHandler(ByVal sender As Object, ByVal e As GetAllTurmaCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub GetAllTurmaWithExternalIDCompletedEventHandler(ByVal sender As Object, ByVal e As GetAllTurmaWithExternalIDCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub GetAllTurmaWithoutExternalIDCompletedEventHandler(ByVal sender As Object, ByVal e As GetAllTurmaWithoutExternalIDCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub GetAllUtilizadorCompletedEventHandler(ByVal sender As Object, ByVal e As GetAllUtilizadorCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub GetAllUtilizadorGrupoWithExternalIDCompletedEventHandler(ByVal sender As Object, ByVal e As GetAllUtilizadorGrupoWithExternalIDCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub GetAllUtilizadorGrupoWithoutExternalIDCompletedEventHandler(ByVal sender As Object, ByVal e As GetAllUtilizadorGrupoWithoutExternalIDCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub GetAllUtilizadorInfoCompletedEventHandler(ByVal sender As Object, ByVal e As GetAllUtilizadorInfoCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub GetAllUtilizadorWithExternalIDCompletedEventHandler(ByVal sender As Object, ByVal e As GetAllUtilizadorWithExternalIDCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub GetAllUtilizadorWithoutExternalIDCompletedEventHandler(ByVal sender As Object, ByVal e As GetAllUtilizadorWithoutExternalIDCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub GetByCodigoCompletedEventHandler(ByVal sender As Object, ByVal e As GetByCodigoCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub GetByExternalIDCompletedEventHandler(ByVal sender As Object, ByVal e As GetByExternalIDCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub GetCicloCompletedEventHandler(ByVal sender As Object, ByVal e As GetCicloCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub GetCodeVersionCompletedEventHandler(ByVal sender As Object, ByVal e As GetCodeVersionCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub GetDatabaseVersionCompletedEventHandler(ByVal sender As Object, ByVal e As GetDatabaseVersionCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub GetDisciplinaCompletedEventHandler(ByVal sender As Object, ByVal e As GetDisciplinaCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub GetEscalaoCompletedEventHandler(ByVal sender As Object, ByVal e As GetEscalaoCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub GetHorarioByExternalIDCompletedEventHandler(ByVal sender As Object, ByVal e As GetHorarioByExternalIDCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub GetHorarioByUtilizadorIDCompletedEventHandler(ByVal sender As Object, ByVal e As GetHorarioByUtilizadorIDCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub GetHorarioCompletedEventHandler(ByVal sender As Object, ByVal e As GetHorarioCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub GetImagemProdutoCompletedEventHandler(ByVal sender As Object, ByVal e As GetImagemProdutoCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub GetListaEscaloesCompletedEventHandler(ByVal sender As Object, ByVal e As GetListaEscaloesCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub GetMovimentosCompletedEventHandler(ByVal sender As Object, ByVal e As GetMovimentosCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub GetProdutoCompletedEventHandler(ByVal sender As Object, ByVal e As GetProdutoCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub GetProdutoIOByProdutoDatasCompletedEventHandler(ByVal sender As Object, ByVal e As GetProdutoIOByProdutoDatasCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub GetRefeicoes2CompletedEventHandler(ByVal sender As Object, ByVal e As GetRefeicoes2CompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub GetRefeicoesCompletedEventHandler(ByVal sender As Object, ByVal e As GetRefeicoesCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub GetTurmaCompletedEventHandler(ByVal sender As Object, ByVal e As GetTurmaCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub GetUtilizadorByExternalIDCompletedEventHandler(ByVal sender As Object, ByVal e As GetUtilizadorByExternalIDCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub GetUtilizadorCompletedEventHandler(ByVal sender As Object, ByVal e As GetUtilizadorCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub GetUtilizadorGrupoCompletedEventHandler(ByVal sender As Object, ByVal e As GetUtilizadorGrupoCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub MarkDocumentosAsExportedCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub MultaCompletedEventHandler(ByVal sender As Object, ByVal e As MultaCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub PassarTodasParaSemTurmaCompletedEventHandler(ByVal sender As Object, ByVal e As PassarTodasParaSemTurmaCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub QuemEstaNaEscolaCompletedEventHandler(ByVal sender As Object, ByVal e As QuemEstaNaEscolaCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub RemoveGroupFromUserCompletedEventHandler(ByVal sender As Object, ByVal e As RemoveGroupFromUserCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub RetornarSaldoManuaisCompletedEventHandler(ByVal sender As Object, ByVal e As RetornarSaldoManuaisCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub RetornarSaldoSubsidioCompletedEventHandler(ByVal sender As Object, ByVal e As RetornarSaldoSubsidioCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub SalvarAnoCompletedEventHandler(ByVal sender As Object, ByVal e As SalvarAnoCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub SalvarDisciplinaCompletedEventHandler(ByVal sender As Object, ByVal e As SalvarDisciplinaCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub SalvarEscalaoCompletedEventHandler(ByVal sender As Object, ByVal e As SalvarEscalaoCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub SalvarGrupoCompletedEventHandler(ByVal sender As Object, ByVal e As SalvarGrupoCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub SalvarHorarioCompletedEventHandler(ByVal sender As Object, ByVal e As SalvarHorarioCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub SalvarHorarioMultiUtilizadorCompletedEventHandler(ByVal sender As Object, ByVal e As SalvarHorarioMultiUtilizadorCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub SalvarProdutoCompletedEventHandler(ByVal sender As Object, ByVal e As SalvarProdutoCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub SalvarTurmaCompletedEventHandler(ByVal sender As Object, ByVal e As SalvarTurmaCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub SalvarUtilzador2CompletedEventHandler(ByVal sender As Object, ByVal e As SalvarUtilzador2CompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub SalvarUtilzadorCompletedEventHandler(ByVal sender As Object, ByVal e As SalvarUtilzadorCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub SetEscalaoCompletedEventHandler(ByVal sender As Object, ByVal e As SetEscalaoCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub SetSaldoManuaisCompletedEventHandler(ByVal sender As Object, ByVal e As SetSaldoManuaisCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub SetSaldoSubsidioCompletedEventHandler(ByVal sender As Object, ByVal e As SetSaldoSubsidioCompletedEventArgs)
    
End Namespace
