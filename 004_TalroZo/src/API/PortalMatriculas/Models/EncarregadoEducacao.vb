Namespace API.PortalMatriculas.Models
''' <summary>
''' The guardian of a portal entry.
''' </summary>
Public Class EncarregadoEducacao

    Public Property Apelido As String

    Public Property ConcelhoMorada As String

    ''' <summary>
    ''' The address fields here carry a Residencia suffix (Cp4Residencia, MoradaResidencia) where
    ''' Aluno's do not, so the two models cannot be mapped onto each other by property name.
    ''' </summary>
    Public Property Cp3Residencia As String

    Public Property Cp4Residencia As String

    Public Property DataNascimento As String

    Public Property DistritoMorada As String

    Public Property Email As String

    Public Property LocalPostalResidencia As String

    Public Property MoradaResidencia As String

    Public Property Nacionalidade As String

    Public Property Naturalidade As String

    Public Property NomeProprio As String

    Public Property NumCga As String

    Public Property NumDoc As String

    Public Property NumNif As String

    Public Property NumNiss As String

    Public Property Sexo As String

    ''' <summary>
    ''' The phone field is Telemovel here but Telefone on Aluno.
    ''' </summary>
    Public Property Telemovel As String

    Public Property TipoDoc As String

End Class
End Namespace
