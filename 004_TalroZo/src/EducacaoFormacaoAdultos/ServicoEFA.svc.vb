' Declares the EFA WCF service contract in the TalroZo namespace, adding nothing beyond IEFA.
Imports System.ServiceModel
Imports i9.Services

Imports i9.Services.Common
Imports MilaLia.Core.Services
Imports InovarDal.EFAOrmModel

Namespace EducacaoFormacaoAdultos

    <ServiceContract(Namespace:="TalroZo")>
    Public Interface IServicoEFA
        Inherits IEFA
    End Interface

End Namespace
