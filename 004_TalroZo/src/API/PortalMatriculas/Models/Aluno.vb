Namespace API.PortalMatriculas.Models
''' <summary>
''' The student of a portal entry, as the portal sends it (dates and codes as text).
''' </summary>
Public Class Aluno

    Public Property Apelido As String

    Public Property ConcelhoMorada As String

    Public Property ContactoEmergencia As String

    ''' <summary>
    ''' Cp4, Cp3 and LocalPostal arrive as separate strings; nothing in this model joins or checks
    ''' them.
    ''' </summary>
    Public Property Cp3 As String

    Public Property Cp4 As String

    Public Property DataNascimento As String

    ''' <summary>
    ''' Goes with TipoDoc and NumDoc; the model does not relate or validate the three.
    ''' </summary>
    Public Property DataValidadeDoc As String

    Public Property Email As String

    Public Property Foto As String

    Public Property LocalPostal As String

    Public Property Morada As String

    Public Property Nacionalidade As String

    Public Property Naturalidade As String

    ''' <summary>
    ''' NomeProprio and Apelido are kept apart; the model has no full-name field.
    ''' </summary>
    Public Property NomeProprio As String

    Public Property NumDoc As String

    Public Property NumNif As String

    Public Property NumNiss As String

    Public Property NumSns As String

    Public Property Pei As String

    Public Property Sexo As String

    Public Property Telefone As String

    Public Property TipoDoc As String

    Public Property TipoRelacaoEE As String

End Class
End Namespace
