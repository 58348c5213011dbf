' Holds one parent's personal, contact, identity-document and address data, with location given
' both as code strings and as integer keys. The parameterless constructor sets most text fields to
' an empty string and most numeric keys to zero, so callers can read them without null checks.
' Several members are left at their type defaults.
Namespace DALDTOs
    Public Class DTODadosPaiOuMae
        Property Nome As String
        Property Telemovel As String
        Property Email As String
        Property EmailInstitucional As String

        Property NFiscal As Integer

        Property Id_Nacionalidade As Integer

        Property Id_Naturalidade As Integer

        Property Id_Freguesia_Residencia As Integer

        Property Cod_Distrito As String

        Property Cod_Concelho As String

        Property Cod_Freg As String

        Property Codigo_Nivel As Integer

        Property Codigo_Socio As Integer

        Property Id_SituacaoEmp As Integer

        Property Id_Codigo_Postal As Integer

        Property FK_Concelho As Integer

        Property FK_Distrito As Integer

        Property FK_Freguesia As Integer

        Property Residencia As String

        Property Telefone As String

        Property CP4 As String

        Property CP3 As String

        Property CPLocalidade As String

        Property FK_Provincia As Integer

        Property FK_Municipio As Integer

        Property FK_Comuna As Integer

        Property DocIdent As String

        Property DataNascimento As Date

        Property Sexo As String

        Property IdTipoDoc As Integer

        Property Niss As String

        Property Sns As String

        Property IgnoraSincronizacao As Boolean

        Property ValidadeDocIdent As Date?

        Property EntidadeEmpregadora As String

        Property Id_PaisEmissorDoc As Integer

        ''' <summary>
        ''' Residencia, CP4, CP3, CPLocalidade, DocIdent and Sexo are not set here and stay Nothing,
        ''' and DataNascimento keeps the default Date value.
        ''' </summary>
        Public Sub New()
            Nome = ""
            Telemovel = ""
            Email = ""
            EmailInstitucional = ""
            NFiscal = 0
            Id_Nacionalidade = 0
            Id_Naturalidade = 0
            Id_Freguesia_Residencia = 0
            ' The three location code strings default to the text "0" rather than an empty string,
            ' matching the zero used for the numeric keys.
            Cod_Distrito = "0"
            Cod_Concelho = "0"
            Cod_Freg = "0"
            Codigo_Nivel = 0
            Codigo_Socio = 0
            Id_SituacaoEmp = 0
            Id_Codigo_Postal = 0
            Telefone = ""
            Niss = ""
            Sns = ""
            IgnoraSincronizacao = False
            ' Nothing means no expiry date is known, and the nullable type keeps that apart from a
            ' real date.
            ValidadeDocIdent = Nothing
            EntidadeEmpregadora = ""
        End Sub

    End Class
End Namespace
