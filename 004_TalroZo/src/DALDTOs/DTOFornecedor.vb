Namespace DALDTOs
    ''' <summary>
    ''' A supplier of the Ident database as the suppliers' and social services' screens show it: its kind
    ''' (e.g. "A" a pupil, "F" a supplier, "M" the manual products' supplier), contacts, bank data, the
    ''' validity dates of its social security and tax declarations (dd-mm-yyyy text, "" when unset) and the
    ''' pupil it stands for. CP4, CP3 and Localidade are display texts that some callers fill with other
    ''' values (a pupil's process number, year and class).
    ''' </summary>
    Public Class DTOFornecedor

        Public Sub New(pkFornecedor As Integer, tipoFornecedor As String, fornecedorActivo As Boolean, nomeFornecedor As String, nifFornecedor As String,
                       moradaFornecedor As String, fkCodigoPostal As Integer, cp4 As String, cp3 As String, localidade As String, nibFornecedor As String,
                       numeroTelemovel As String, numeroTelefone As String, numeroFax As String, emailFornecedor As String, validadeSS As String,
                       validadeFinancas As String, observacoesFornecedor As String, nissFornecedor As String, iban As String, swiftBic As String,
                       fkAluno As Integer, codigoFornecedor As String)
            Me.PK_Fornecedor = pkFornecedor
            Me.Tipo_Fornecedor = tipoFornecedor
            Me.Fornecedor_Activo = fornecedorActivo
            Me.Nome_Fornecedor = nomeFornecedor
            Me.NIF_Fornecedor = nifFornecedor
            Me.Morada_Fornecedor = moradaFornecedor
            Me.FK_CodigoPostal = fkCodigoPostal
            Me.CP4 = cp4
            Me.CP3 = cp3
            Me.Localidade = localidade
            Me.NIB_Fornecedor = nibFornecedor
            Me.Numero_Telemovel = numeroTelemovel
            Me.Numero_Telefone = numeroTelefone
            Me.Numero_Fax = numeroFax
            Me.Email_Fornecedor = emailFornecedor
            Me.Validade_SS = validadeSS
            Me.Validade_Financas = validadeFinancas
            Me.Observacoes_Fornecedor = observacoesFornecedor
            Me.NISS_Fornecedor = nissFornecedor
            Me.IBAN = iban
            Me.SWIFT_BIC = swiftBic
            Me.FkAluno = fkAluno
            Me.CodigoFornecedor = codigoFornecedor
        End Sub

        Public Property PK_Fornecedor As Integer
        Public Property Tipo_Fornecedor As String
        Public Property Fornecedor_Activo As Boolean
        Public Property Nome_Fornecedor As String
        Public Property NIF_Fornecedor As String
        Public Property Morada_Fornecedor As String
        Public Property FK_CodigoPostal As Integer
        Public Property CP4 As String
        Public Property CP3 As String
        Public Property Localidade As String
        Public Property NIB_Fornecedor As String
        Public Property Numero_Telemovel As String
        Public Property Numero_Telefone As String
        Public Property Numero_Fax As String
        Public Property Email_Fornecedor As String
        Public Property Validade_SS As String
        Public Property Validade_Financas As String
        Public Property Observacoes_Fornecedor As String
        Public Property NISS_Fornecedor As String
        Public Property IBAN As String
        Public Property SWIFT_BIC As String
        Public Property FkAluno As Integer
        Public Property CodigoFornecedor As String

    End Class
End Namespace
