Namespace API.PortalMatriculas.Models
''' <summary>
''' Same as Matricula but without InformacaoMedica. AnoDeMatricula and CodAgrupamento are reachable
''' only through this concrete type.
''' </summary>
Public Class MatriculasEAE
    Implements IEntradaMatricula

    ''' <summary>
    ''' IdMatricula is a plain String with no format check here, so code that reads it through
    ''' IEntradaMatricula gets whatever value was assigned.
    ''' </summary>
    Public Property IdMatricula As String Implements IEntradaMatricula.IdMatricula

    ''' <summary>
    ''' As a Long value type, CodAgrupamento reads 0 when never set, so 0 cannot be told apart from
    ''' an unassigned code.
    ''' </summary>
    Public Property CodAgrupamento As Long

    Public Property Aluno As Aluno Implements IEntradaMatricula.Aluno

    Public Property EncarregadoEducacao As EncarregadoEducacao Implements IEntradaMatricula.EncarregadoEducacao

    Public Property Escola As Escola Implements IEntradaMatricula.Escola

    Public Property AnoAnterior As AnoAnterior Implements IEntradaMatricula.AnoAnterior

    ''' <summary>
    ''' AnoDeMatricula stays Nothing unless it is assigned.
    ''' </summary>
    Public Property AnoDeMatricula As AnoDeMatricula

    Public Property InformacaoAdicional As InformacaoAdicional Implements IEntradaMatricula.InformacaoAdicional

    Public Property Consentimentos As Consentimentos Implements IEntradaMatricula.Consentimentos

    ''' <summary>
    ''' Estado is an unrestricted String; this class enforces no set of allowed states.
    ''' </summary>
    Public Property Estado As String Implements IEntradaMatricula.Estado

End Class
End Namespace
