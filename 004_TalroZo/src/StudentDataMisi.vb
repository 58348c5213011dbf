' Reads one student's record from an XML element into read-only fields, all set once in the
' constructor. Each value comes from the first matching element found at any depth under the given
' element, so a missing element leaves its string as Nothing. A few fields are derived rather than
' copied: presence flags, an identification number with optional control digits, and a
' family-allowance number with its type code.
Imports MilaLia.Core.Extensions.Collections

Public Class StudentDataMisi
    ''' <summary>
    ''' Each flag is True when its element exists anywhere under the record, even if it is empty,
    ''' because the value of an existing element is never Nothing.
    ''' </summary>
    Public ReadOnly AlunoProfissional, AlunoRecorrente, AlunoEFA As Boolean
    Public ReadOnly Processo As Integer
    Public ReadOnly Nome, Sexo, DataNascimento, Nacionalidade, Naturalidade As String
    Public ReadOnly TipoIdentificacao, NumeroIdentificacao As String
    Public ReadOnly TipoAbonoFamilia, NumeroAbonoFamilia As String
    Public ReadOnly Morada, CodigoPostal, Freguesia, Telefone, Email, TemComputador, TemInternet, EscalaoAse, TrabalhadorEstudante As String
    Public ReadOnly Despacho50, NecessidadesEspeciais, CurriculoAlternativo As String
    Public ReadOnly Pai_Parentesco, Pai_Nacionalidade, Pai_Naturalidade, Pai_FormacaoAcademica, Pai_Profissao, Pai_SituacaoEmprego As String
    Public ReadOnly Mae_Parentesco, Mae_Nacionalidade, Mae_Naturalidade, Mae_FormacaoAcademica, Mae_Profissao, Mae_SituacaoEmprego As String
    Public ReadOnly EncEdu_Parentesco, EncEdu_Nacionalidade, EncEdu_Naturalidade, EncEdu_FormacaoAcademica, EncEdu_Profissao, EncEdu_SituacaoEmprego As String

    Public Sub New(X As XElement)
        AlunoProfissional = X...<Profissional>.Value IsNot Nothing
        AlunoRecorrente = X...<Recorrente>.Value IsNot Nothing
        AlunoEFA = X...<EFAEB>.Value IsNot Nothing OrElse X...<EFA>.Value IsNot Nothing

        ' These lookups take the first match in document order at any depth, so a same-named
        ' element nested elsewhere is returned if it comes first.
        Nome = X...<Nome>.Value
        Sexo = X...<Sexo>.Value
        DataNascimento = X...<DataNascimento>.Value
        Nacionalidade = X...<Nacionalidade>.Value
        Naturalidade = X...<Naturalidade>.Value

        TipoIdentificacao = X...<BI>.@Tipo
        NumeroIdentificacao = X...<BI>.Value
        ' Control digits are appended only when IsIn accepts the type against "1" or "5" and the
        ' DigitosControlo attribute exists; otherwise the number is the element text alone.
        If TipoIdentificacao.IsIn({"1", "5"}) AndAlso X...<BI>.@DigitosControlo IsNot Nothing Then
            NumeroIdentificacao &= X...<BI>.@DigitosControlo
        End If
        Dim AbonoFamiliaNiss = X...<NISS>.Value
        Dim AbonoFamiliaNcga = X...<NCGA>.Value
        ' VB compares Nothing as equal to "", so a missing or empty NCGA falls back to NISS.
        NumeroAbonoFamilia = If(AbonoFamiliaNcga = "", AbonoFamiliaNiss, AbonoFamiliaNcga)
        ' The type starts at "1", becomes "2" with a NISS and "3" with an NCGA. For example, NISS
        ' "123" with no NCGA gives number "123" and type "2"; when both are present, the NCGA
        ' number is used with type "3".
        TipoAbonoFamilia = "1"
        If AbonoFamiliaNiss <> "" Then TipoAbonoFamilia = "2"
        If AbonoFamiliaNcga <> "" Then TipoAbonoFamilia = "3"

        Morada = X...<Morada>.Value
        CodigoPostal = X...<CodigoPostal>.Value
        Freguesia = X...<Freguesia>.Value
        Telefone = X...<Telefone>.Value
        Email = X...<Email>.Value
        TemComputador = X...<Computador>.Value
        TemInternet = X...<Internet>.Value

        TrabalhadorEstudante = X...<TrabEstudante>.Value
        EscalaoAse = X...<BeneficiarioSASE>.Value

        Despacho50 = X...<PlanosDespacho50>.Value
        NecessidadesEspeciais = X...<NecessidadesEspeciais>.Value
        CurriculoAlternativo = X...<CurriculoAlternativo>.Value

        ' These read only direct children of a Pai or Mae element.
        Pai_Parentesco = X...<Pai>.<Parentesco>.Value
        Pai_Nacionalidade = X...<Pai>.<Nacionalidade>.Value
        Pai_Naturalidade = X...<Pai>.<Naturalidade>.Value
        Pai_FormacaoAcademica = X...<Pai>.<FormacaoAcademica>.Value
        Pai_Profissao = X...<Pai>.<Profissao>.Value
        Pai_SituacaoEmprego = X...<Pai>.<SituacaoEmprego>.Value

        Mae_Parentesco = X...<Mae>.<Parentesco>.Value
        Mae_Nacionalidade = X...<Mae>.<Nacionalidade>.Value
        Mae_Naturalidade = X...<Mae>.<Naturalidade>.Value
        Mae_FormacaoAcademica = X...<Mae>.<FormacaoAcademica>.Value
        Mae_Profissao = X...<Mae>.<Profissao>.Value
        Mae_SituacaoEmprego = X...<Mae>.<SituacaoEmprego>.Value

        EncEdu_Parentesco = X...<EncarregadoEducacao>.<Parentesco>.Value
        ' From here the guardian's fields use the descendant axis, so they are found at any depth
        ' inside EncarregadoEducacao, unlike Parentesco above.
        EncEdu_Nacionalidade = X...<EncarregadoEducacao>...<Nacionalidade>.Value
        EncEdu_Naturalidade = X...<EncarregadoEducacao>...<Naturalidade>.Value
        EncEdu_FormacaoAcademica = X...<EncarregadoEducacao>...<FormacaoAcademica>.Value
        EncEdu_Profissao = X...<EncarregadoEducacao>...<Profissao>.Value
        EncEdu_SituacaoEmprego = X...<EncarregadoEducacao>...<SituacaoEmprego>.Value
    End Sub

End Class
