' Represents one transfer entry, implementing the same IEntradaMatricula members as Matricula so
' both can be read through the interface.
Namespace API.PortalMatriculas.Models
Public Class Transferencia
    Implements IEntradaMatricula

    Public Property IdMatricula As String Implements IEntradaMatricula.IdMatricula

    ''' <summary>
    ''' CodAgrupamento is a String here, unlike the Long on Matricula. It is not an interface
    ''' member, so it can only be read from the concrete type.
    ''' </summary>
    Public Property CodAgrupamento As String

    Public Property Aluno As Aluno Implements IEntradaMatricula.Aluno

    Public Property EncarregadoEducacao As EncarregadoEducacao Implements IEntradaMatricula.EncarregadoEducacao

    Public Property Escola As Escola Implements IEntradaMatricula.Escola

    Public Property AnoAnterior As AnoAnterior Implements IEntradaMatricula.AnoAnterior

    ''' <summary>
    ''' AnoDeMatricula and InformacaoMedica are likewise absent from IEntradaMatricula.
    ''' </summary>
    Public Property AnoDeMatricula As AnoDeMatricula

    Public Property InformacaoMedica As InformacaoMedica

    Public Property InformacaoAdicional As InformacaoAdicional Implements IEntradaMatricula.InformacaoAdicional

    Public Property Consentimentos As Consentimentos Implements IEntradaMatricula.Consentimentos

    Public Property Estado As String Implements IEntradaMatricula.Estado

End Class
End Namespace
