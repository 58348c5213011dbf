''' <summary>
''' A person responsible for a student's payments (parent or guardian), as the billing keeps them.
''' </summary>
Public Class Responsavel
    Public Property ID As Integer
    Public Property IDAluno As Integer
    Public Property Nome As String
    Public Property Nif As String
    Public Property IDEntidade As Integer
    Public Property Ativo As Boolean
    Public Property Parentesco As String
    Public Property Morada As String
    Public Property Email As String
    Public Property CodigoPostal As String
    Public Property Localidade As String
    Public Property Telefone As String
    Public Property Iban As String
    Public Property Pagador As Boolean
    ''' <summary>
    ''' Nif and NifFaturacao are separate properties that the constructor fills from separate
    ''' arguments, and nothing here copies one to the other.
    ''' </summary>
    Public Property NifFaturacao As String
    Public Property Observacoes As String

    ''' <summary>
    ''' The parameterless constructor lets object initializers and serializers build a Responsavel;
    ''' its properties then start as Nothing, 0 or False.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Assigns each of the sixteen arguments to the property of the same name; most are Strings
    ''' passed by position, so swapping, say, morada and email still compiles.
    ''' </summary>
    Public Sub New(id As Integer, idAluno As Integer, nome As String, nif As String, idEntidade As Integer, ativo As Boolean,
                   parentesco As String, morada As String, email As String, codigoPostal As String, localidade As String,
                   telefone As String, iban As String, pagador As Boolean, nifFaturacao As String, observacoes As String)
        Me.ID = id
        Me.IDAluno = idAluno
        Me.Nome = nome
        Me.Nif = nif
        Me.IDEntidade = idEntidade
        Me.Ativo = ativo
        Me.Parentesco = parentesco
        Me.Morada = morada
        Me.Email = email
        Me.CodigoPostal = codigoPostal
        Me.Localidade = localidade
        Me.Telefone = telefone
        Me.Iban = iban
        Me.Pagador = pagador
        Me.NifFaturacao = nifFaturacao
        Me.Observacoes = observacoes
    End Sub
End Class

Namespace ExternalServices.Domain

    ''' <summary>The reply of a billing operation: whether it succeeded, its message and its data.</summary>
    Public Class APIResponse(Of T)
        ''' <summary>
        ''' FaturacaoService always replies with Success False and a Message and leaves Dados at its
        ''' default (Nothing for the class types it uses), so callers must check Success before
        ''' reading Dados.
        ''' </summary>
        Public Property Success As Boolean
        Public Property Message As String
        Public Property Dados As T
    End Class

    ''' <summary>A billing document (invoice, receipt).</summary>
    Public Class Documento
        Public Property IDdoc As String
        Public Property Numero As String
        Public Property Data As Date
        ''' <summary>
        ''' The amount is a Decimal, which avoids the binary rounding a Double would add to money
        ''' values.
        ''' </summary>
        Public Property Valor As Decimal
    End Class

    ''' <summary>The candidate billed for a pre-enrolment.</summary>
    Public Class CandidaturasDadosFaturar
        Public Property ID As Integer
        Public Property Nome As String
        Public Property Nif As String
        Public Property Morada As String
        Public Property CodigoPostal As String
        Public Property Localidade As String
        Public Property Email As String

        ''' <summary>
        ''' There is no parameterless constructor, so every instance goes through this one; its
        ''' address order (morada, codigoPostal, localidade) differs from the order in DadosAluno
        ''' (morada, localidade, codigoPostal).
        ''' </summary>
        Public Sub New(id As Integer, nome As String, nif As String, morada As String, codigoPostal As String, localidade As String, email As String)
            Me.ID = id
            Me.Nome = nome
            Me.Nif = nif
            Me.Morada = morada
            Me.CodigoPostal = codigoPostal
            Me.Localidade = localidade
            Me.Email = email
        End Sub
    End Class

    ''' <summary>A student as the billing identifies the customer.</summary>
    Public Class DadosAluno
        Public Property ID As Integer
        Public Property Nome As String
        Public Property Morada As String
        Public Property Localidade As String
        Public Property CodigoPostal As String
        Public Property Email As String
        Public Property Nif As String
        ''' <summary>
        ''' NumeroProcesso is an Integer here, while the warehouse's Apoio keeps it as a String, so
        ''' matching the two needs a conversion.
        ''' </summary>
        Public Property NumeroProcesso As Integer
        Public Property Turma As String
        Public Property Ano As String
        Public Property AnoAbreviado As String
        Public Property Observacoes As String
        Public Property TipoDocIdent As String
        Public Property Sexo As String
        Public Property SubsidioNumero As String
        Public Property Nascimento As Date
        Public Property DocIdent As String
        Public Property ServicoSaude As String
        Public Property Nacionalidade As String
        Public Property AnoLetivo As Integer
        Public Property NifFaturacao As String
        ''' <summary>
        ''' Mae, Pai, DataSituacao, SituacaoAbr and UltimoAnoLetivoMatricula are not constructor
        ''' arguments, so they stay Nothing until they are set after construction.
        ''' </summary>
        Public Property Mae As String
        Public Property Pai As String
        ''' <summary>
        ''' Because this date is nullable, a missing value stays Nothing instead of becoming
        ''' Date.MinValue, unlike Nascimento, which the constructor always sets.
        ''' </summary>
        Public Property DataSituacao As Date?
        Public Property SituacaoAbr As String
        Public Property UltimoAnoLetivoMatricula As Integer?

        ''' <summary>
        ''' Takes 21 arguments, mostly Strings, matched by position to the properties of the same
        ''' name; the compiler does not catch a swap between adjacent Strings such as localidade and
        ''' codigoPostal.
        ''' </summary>
        Public Sub New(id As Integer, nome As String, morada As String, localidade As String, codigoPostal As String, email As String,
                       nif As String, numeroProcesso As Integer, turma As String, ano As String, anoAbreviado As String,
                       observacoes As String, tipoDocIdent As String, sexo As String, subsidioNumero As String, nascimento As Date,
                       docIdent As String, servicoSaude As String, nacionalidade As String, anoLetivo As Integer, nifFaturacao As String)
            Me.ID = id
            Me.Nome = nome
            Me.Morada = morada
            Me.Localidade = localidade
            Me.CodigoPostal = codigoPostal
            Me.Email = email
            Me.Nif = nif
            Me.NumeroProcesso = numeroProcesso
            Me.Turma = turma
            Me.Ano = ano
            Me.AnoAbreviado = anoAbreviado
            Me.Observacoes = observacoes
            Me.TipoDocIdent = tipoDocIdent
            Me.Sexo = sexo
            Me.SubsidioNumero = subsidioNumero
            Me.Nascimento = nascimento
            Me.DocIdent = docIdent
            Me.ServicoSaude = servicoSaude
            Me.Nacionalidade = nacionalidade
            Me.AnoLetivo = anoLetivo
            Me.NifFaturacao = nifFaturacao
        End Sub
    End Class

End Namespace

Namespace ExternalServices.Multibanco

    ''' <summary>A Multibanco payment reference.</summary>
    Public Class GenericMBConfig
        Public Property Entidade As String
        Public Property Referencia As String
        ''' <summary>
        ''' Valor is nullable, so a reference with no amount set holds Nothing here rather than 0.
        ''' </summary>
        Public Property Valor As Decimal?
    End Class

End Namespace
