' Declares one enrolment entry: string IdMatricula and Estado plus six settable properties, each
' typed by its own model class.
Namespace API.PortalMatriculas.Models
    Public Interface IEntradaMatricula

        Property IdMatricula As String
        Property Aluno As Aluno
        Property EncarregadoEducacao As EncarregadoEducacao
        Property Escola As Escola
        Property AnoAnterior As AnoAnterior
        Property InformacaoAdicional As InformacaoAdicional
        Property Consentimentos As Consentimentos
        Property Estado As String

    End Interface

End Namespace
