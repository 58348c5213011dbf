Imports System.ServiceModel
Imports SubSonic
Imports TalroZo.Enumeradores
Imports System.ServiceModel.Activation
Imports TalroZo.Parametros.Common

Namespace Pessoal
    ''' <summary>
    ''' Serviço de Gestão de Pessoal
    ''' </summary>
    Partial Public Class PessoalServiceNew

    End Class

End Namespace
