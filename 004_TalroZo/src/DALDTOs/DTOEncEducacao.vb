' Holds one guardian record whose fields default to zero or empty text, so TemDados can tell an
' unfilled record from one with content. TemDados requires a positive key unless IgnoraPK is
' passed. It then accepts the record if any listed contact, address, identifier or lookup field is
' set, or if IgnoraSincronizacao is true.
Namespace DALDTOs
Public Class DTOEncEducacao

    Public Property PK_EncarregadoEducacao As Integer = 0
    Public Property Tipo As Integer = 0
    Public Property Nome As String = ""
    Public Property Residencia As String = ""
    Public Property Fk_CodigoPostal As Integer = 0
    Public Property CP4 As String = ""
    Public Property CP3 As String = ""
    Public Property Localidade As String = ""
    Public Property Telefone As String = ""
    Public Property Telemovel As String = ""
    Public Property Fax As String = ""
    Public Property Email As String = ""
    Public Property Nif As Integer = 0
    Public Property Fk_Nacionalidade As Integer = 0
    Public Property Fk_Naturalidade As Integer = 0
    Public Property Fk_Distrito As Integer = 0
    Public Property Fk_Concelho As Integer = 0
    Public Property Fk_Freguesia As Integer = 0
    Public Property Fk_FormacaoProfissional As Integer = 0
    Public Property Fk_Profissao As Integer = 0
    Public Property Fk_SituacaoEmprego As Integer = 0
    Public Property Fk_Provincia As Integer = 0
    Public Property Fk_Municipio As Integer = 0
    Public Property Fk_Comuna As Integer = 0
    ''' <summary>
    ''' Parentesco and DocIdent have no initializer, so they start as Nothing rather than empty
    ''' text, unlike the other strings.
    ''' </summary>
    Public Property Parentesco As String
    Public Property DocIdent As String
    Public Property DataNascimento As Date
    Public Property Sexo As String = ""
    Public Property IdTipoDoc As Integer = 0
    Public Property EmailInstitucional As String = ""
    Public Property Niss As String = ""
    Public Property Sns As String = ""
    Public Property IgnoraSincronizacao As Boolean = False
    Public Property CodigoEnquadramento As String = ""
    Public Property PlataformaConsentimento As String = ""
    ''' <summary>
    ''' ValidadeDocIdent is nullable, so a missing validity date stays Nothing. DataNascimento is
    ''' not nullable, so an unset birth date holds Date's default value.
    ''' </summary>
    Public Property ValidadeDocIdent As Nullable(Of DateTime) = Nothing

    Public Property EntidadeEmpregadora As String = ""

    Public Property Fk_PaisEmissorDoc As Nullable(Of Integer)

    ''' <summary>
    ''' Whitespace-only strings count as empty. TemDados does not read Parentesco, DocIdent,
    ''' DataNascimento, Sexo, IdTipoDoc, CodigoEnquadramento, PlataformaConsentimento,
    ''' ValidadeDocIdent, EntidadeEmpregadora or Fk_PaisEmissorDoc. For example, PK 0 with Nome "X"
    ''' returns False, but the same record with IgnoraPK True returns True. With PK 5 and every
    ''' field at its default, the result is False unless IgnoraSincronizacao is True. The key check
    ''' still applies in that case, because the IgnoraSincronizacao test sits inside the AndAlso
    ''' group.
    ''' </summary>
    Public Function TemDados(Optional IgnoraPK As Boolean = False) As Boolean
        Return (IgnoraPK OrElse PK_EncarregadoEducacao > 0) AndAlso ((Tipo <> 0 OrElse
               Not String.IsNullOrWhiteSpace(Nome) OrElse
               Not String.IsNullOrWhiteSpace(Residencia) OrElse
                Fk_CodigoPostal <> 0 OrElse
                Not String.IsNullOrWhiteSpace(CP4) OrElse
               Not String.IsNullOrWhiteSpace(CP3) OrElse
               Not String.IsNullOrWhiteSpace(Localidade) OrElse
               Not String.IsNullOrWhiteSpace(Telefone) OrElse
               Not String.IsNullOrWhiteSpace(Telemovel) OrElse
               Not String.IsNullOrWhiteSpace(Fax) OrElse
               Not String.IsNullOrWhiteSpace(Email) OrElse
               Not String.IsNullOrWhiteSpace(EmailInstitucional) OrElse
               Nif <> 0 OrElse
                Fk_Nacionalidade <> 0 OrElse
                Fk_Naturalidade <> 0 OrElse
                Fk_Distrito <> 0 OrElse
                Fk_Concelho <> 0 OrElse
                Fk_Freguesia <> 0 OrElse
                Fk_FormacaoProfissional <> 0 OrElse
                Fk_Profissao <> 0 OrElse
                Fk_SituacaoEmprego <> 0 OrElse
                Fk_Provincia <> 0 OrElse
                Fk_Municipio <> 0 OrElse
                Fk_Comuna <> 0 OrElse
               Not String.IsNullOrWhiteSpace(Niss) OrElse
               Not String.IsNullOrWhiteSpace(Sns)) OrElse IgnoraSincronizacao)
    End Function

End Class
End Namespace
