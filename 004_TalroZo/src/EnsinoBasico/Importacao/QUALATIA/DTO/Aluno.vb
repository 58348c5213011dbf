' Describes one row of a student import spreadsheet: each property with a DescricaoColuna
' attribute is a column. The attribute's first argument groups the column as student, father,
' mother or guardian data, and its text gives the header and an optional format hint.
' DaListaColunas turns those attributes into an ordered column list. CriaAlunoAPartirDaLinha uses
' that order to read a row of cell strings into a new Aluno, and GetValuesWithEmptyProcesso walks
' the same order to write an instance back out as a row. No column index is kept between calls;
' each method works the order out again from reflection, so the three stay aligned only through
' that shared ordering.
Imports MilaLia.Core.Extensions.Reflection
Imports MilaLia.Core.Extensions.Data

Namespace EnsinoBasico.Importacao.QUALATIA.DTO
Public Class Aluno

    ''' <summary>
    ''' Header text of the process number column. GetValuesWithEmptyProcesso compares column names
    ''' against this constant to replace that value, so the attribute below must keep using it
    ''' rather than a copy of the text.
    ''' </summary>
    Public Const NProcesso As String = "Nº de Processo"
    <DescricaoColuna(0, "Dados aluno", NProcesso)>
    Public Property NumeroProcesso As Integer = 0

    <DescricaoColuna(0, "Dados aluno", "Tipo de documento de identificação")>
    Public Property TipoDocumento As String = ""

    <DescricaoColuna(0, "Dados aluno", "Nº do documento de identificação")>
    Public Property NumeroDocIdent As String = ""

    ''' <summary>
    ''' Nullable, so the value can stay Nothing. The fourth attribute argument is only a hint
    ''' carried in the column list; no format is checked in this class.
    ''' </summary>
    <DescricaoColuna(0, "Dados aluno", "Validade BI", "Formato: DD-MM-AAAA")>
    Public Property ValidadeBI As Date? = Nothing

    <DescricaoColuna(0, "Dados aluno", "Nome")>
    Public Property Nome As String = ""

    <DescricaoColuna(0, "Dados aluno", "Data de nascimento", "Formato: DD-MM-AAAA")>
    Public Property DataNascimento As Date? = Nothing

    <DescricaoColuna(0, "Dados aluno", "Nacionalidade - País")>
    Public Property Nacionalidade As String = ""

    <DescricaoColuna(0, "Dados aluno", "Naturalidade - País")>
    Public Property NaturalidadePais As String = ""

    <DescricaoColuna(0, "Dados aluno", "Naturalidade - Distrito")>
    Public Property NaturalidadeDistrito As String = ""

    <DescricaoColuna(0, "Dados aluno", "Naturalidade - Concelho")>
    Public Property NaturalidadeConcelho As String = ""

    <DescricaoColuna(0, "Dados aluno", "Naturalidade - Freguesia")>
    Public Property NaturalidadeFreguesia As String = ""

    <DescricaoColuna(0, "Dados aluno", "Morada")>
    Public Property Morada As String = ""

    <DescricaoColuna(0, "Dados aluno", "Código Postal", "Formato: ####-### Localidade")>
    Public Property CodigoPostal As String = ""

    <DescricaoColuna(0, "Dados aluno", "Residência - Distrito")>
    Public Property ResidenciaDistrito As String = ""

    <DescricaoColuna(0, "Dados aluno", "Residência - Concelho")>
    Public Property ResidenciaConcelho As String = ""

    <DescricaoColuna(0, "Dados aluno", "Residência - Freguesia")>
    Public Property ResidenciaFreguesia As String = ""

    <DescricaoColuna(0, "Dados aluno", "Sexo", "Valores aceites: M, F")>
    Public Property Sexo As String = ""

    ''' <summary>
    ''' Converted through UtilService.CInteger on import, unlike NISS and the document numbers,
    ''' which are kept as the trimmed cell text.
    ''' </summary>
    <DescricaoColuna(0, "Dados aluno", "NIF")>
    Public Property NIF As Integer = 0

    <DescricaoColuna(0, "Dados aluno", "NISS")>
    Public Property NISS As String = ""

    <DescricaoColuna(0, "Dados aluno", "Email")>
    Public Property Email As String = ""

    <DescricaoColuna(0, "Dados aluno", "Email Institucional")>
    Public Property EmailInstitucional As String = ""

    <DescricaoColuna(0, "Dados aluno", "Telefone")>
    Public Property Telefone As String = ""

    <DescricaoColuna(0, "Dados aluno", "Telemóvel")>
    Public Property Telemovel As String = ""

    ''' <summary>
    ''' Starts as False rather than Nothing. A blank cell leaves it False, and any text other than
    ''' 1, true or sim, in any letter case, also gives False.
    ''' </summary>
    <DescricaoColuna(0, "Dados aluno", "Computador", "Valores aceites: 1, true ou sim")>
    Public Property TemComputador As Boolean? = False

    <DescricaoColuna(0, "Dados aluno", "Internet", "Valores aceites: 1, true ou sim")>
    Public Property TemInternet As Boolean? = False

    ''' <summary>
    ''' Has no initializer, so it stays Nothing rather than an empty string when a row is too short
    ''' to reach its column. The same holds for the other uninitialised text properties, such as the
    ''' document types, NISS and SNS fields of the parents and guardian.
    ''' </summary>
    <DescricaoColuna(0, "Dados aluno", "Nº SIGO")>
    Public Property NumSigo As String

    <DescricaoColuna(0, "Dados aluno", "Número Único do Aluno", "Código alfanumérico de 11 caracteres (composto por 8 algarismos, seguidos de uma letra, seguida de 2 algarismos), atribuído pelo Ministério da Educação (DGEEC) e exportado para a MISI.")>
    Public Property NumUnicoAluno As String

    <DescricaoColuna(0, "Dados aluno", "NIB")>
    Public Property NIB As String = ""

    <DescricaoColuna(0, "Dados aluno", "IBAN")>
    Public Property IBAN As String = ""

    <DescricaoColuna(0, "Dados aluno", "Swift/Bic")>
    Public Property Swift_Bic As String = ""

    <DescricaoColuna(0, "Dados aluno", "N.º beneficiário")>
    Public Property N_Benef As String = ""

    ''' <summary>
    ''' Group 1 marks the father's block, and 2 and 3 mark the mother and the guardian. Each column
    ''' name carries a person prefix, which keeps names distinct; CriaAlunoAPartirDaLinha relies on
    ''' that when it matches properties to columns by name.
    ''' </summary>
    <DescricaoColuna(1, "Dados Pai", "Pai - Tipo de documento de identificação")>
    Public Property PaiTipoDocumento As String

    <DescricaoColuna(1, "Dados pai", "Pai - Nº do documento de identificação")>
    Public Property PaiNumeroDocIdent As String = ""

    <DescricaoColuna(1, "Dados pai", "Pai - Nome")>
    Public Property PaiNome As String = ""

    <DescricaoColuna(1, "Dados pai", "Pai - Data de nascimento", "Formato: DD-MM-AAAA")>
    Public Property PaiDataNascimento As Date? = Nothing

    <DescricaoColuna(1, "Dados pai", "Pai - Nacionalidade - País")>
    Public Property PaiNacionalidade As String = ""

    <DescricaoColuna(1, "Dados pai", "Pai - Naturalidade - País")>
    Public Property PaiNaturalidade As String = ""

    <DescricaoColuna(1, "Dados pai", "Pai - Morada")>
    Public Property PaiMorada As String = ""

    <DescricaoColuna(1, "Dados pai", "Pai - Código Postal", "Formato: ####-### Localidade")>
    Public Property PaiCodigoPostal As String = ""

    <DescricaoColuna(1, "Dados pai", "Pai - Email")>
    Public Property PaiEmail As String = ""

    <DescricaoColuna(1, "Dados pai", "Pai - Email Institucional")>
    Public Property PaiEmailInstitucional As String = ""

    <DescricaoColuna(1, "Dados pai", "Pai - Telefone")>
    Public Property PaiTelefone As String = ""

    <DescricaoColuna(1, "Dados pai", "Pai - Telemóvel")>
    Public Property PaiTelemovel As String = ""

    <DescricaoColuna(1, "Dados pai", "Pai - Habilitações Literárias")>
    Public Property PaiHabilitacoes As String = ""

    <DescricaoColuna(1, "Dados pai", "Pai - Profissão")>
    Public Property PaiProfissao As String = ""

    <DescricaoColuna(1, "Dados pai", "Pai - NIF")>
    Public Property PaiNIF As Integer = 0

    <DescricaoColuna(1, "Dados pai", "Pai - NISS")>
    Public Property PaiNISS As String

    <DescricaoColuna(1, "Dados pai", "Pai - N.º SNS")>
    Public Property PaiSNS As String

    <DescricaoColuna(2, "Dados mãe", "Mãe - Tipo de documento de identificação")>
    Public Property MaeTipoDocumento As String

    <DescricaoColuna(2, "Dados mãe", "Mãe - Nº do documento de identificação")>
    Public Property MaeNumeroDocIdent As String = ""

    <DescricaoColuna(2, "Dados mãe", "Mãe - Nome")>
    Public Property MaeNome As String = ""

    <DescricaoColuna(2, "Dados mãe", "Mãe - Data de nascimento", "Formato: DD-MM-AAAA")>
    Public Property MaeDataNascimento As Date? = Nothing

    <DescricaoColuna(2, "Dados mãe", "Mãe - Nacionalidade - País")>
    Public Property MaeNacionalidade As String = ""

    <DescricaoColuna(2, "Dados mãe", "Mãe - Naturalidade - País")>
    Public Property MaeNaturalidade As String = ""

    <DescricaoColuna(2, "Dados mãe", "Mãe - Morada")>
    Public Property MaeMorada As String = ""

    <DescricaoColuna(2, "Dados mãe", "Mãe - Código Postal", "Formato: ####-### Localidade")>
    Public Property MaeCodigoPostal As String = ""

    <DescricaoColuna(2, "Dados mãe", "Mãe - Email")>
    Public Property MaeEmail As String = ""

    <DescricaoColuna(2, "Dados mãe", "Mãe - Email Institucional")>
    Public Property MaeEmailInstitucional As String = ""

    <DescricaoColuna(2, "Dados mãe", "Mãe - Telefone")>
    Public Property MaeTelefone As String = ""

    <DescricaoColuna(2, "Dados mãe", "Mãe - Telemóvel")>
    Public Property MaeTelemovel As String = ""

    <DescricaoColuna(2, "Dados mãe", "Mãe - Habilitações Literárias")>
    Public Property MaeHabilitacoes As String = ""

    <DescricaoColuna(2, "Dados mãe", "Mãe - Profissão")>
    Public Property MaeProfissao As String = ""

    <DescricaoColuna(2, "Dados mãe", "Mãe - NIF")>
    Public Property MaeNIF As Integer = 0

    <DescricaoColuna(2, "Dados mãe", "Mãe - NISS")>
    Public Property MaeNISS As String

    <DescricaoColuna(2, "Dados mãe", "Mãe - N.º SNS")>
    Public Property MaeSNS As String

    <DescricaoColuna(3, "Dados enc.educação", "Enc.Educação - Tipo de documento de identificação")>
    Public Property EETipoDocumento As String

    <DescricaoColuna(3, "Dados enc.educação", "Enc.Educação - Nº do documento de identificação")>
    Public Property EENumeroDocIdent As String = ""

    <DescricaoColuna(3, "Dados enc.educação", "Enc.Educação - Nome")>
    Public Property EENome As String = ""

    <DescricaoColuna(3, "Dados enc.educação", "Enc.Educação - Data de nascimento", "Formato: DD-MM-AAAA")>
    Public Property EEDataNascimento As Date? = Nothing

    <DescricaoColuna(3, "Dados enc.educação", "Enc.Educação - Nacionalidade - País")>
    Public Property EENacionalidade As String = ""

    <DescricaoColuna(3, "Dados enc.educação", "Enc.Educação - Naturalidade - País")>
    Public Property EENaturalidade As String = ""

    <DescricaoColuna(3, "Dados enc.educação", "Enc.Educação - Morada")>
    Public Property EEMorada As String = ""

    <DescricaoColuna(3, "Dados enc.educação", "Enc.Educação - Código Postal", "Formato: ####-### Localidade")>
    Public Property EECodigoPostal As String = ""

    <DescricaoColuna(3, "Dados enc.educação", "Enc.Educação - Residência - Distrito")>
    Public Property EEResidenciaDistrito As String = ""

    <DescricaoColuna(3, "Dados enc.educação", "Enc.Educação - Residência - Concelho")>
    Public Property EEResidenciaConcelho As String = ""

    <DescricaoColuna(3, "Dados enc.educação", "Enc.Educação - Residência - Freguesia")>
    Public Property EEResidenciaFreguesia As String = ""

    <DescricaoColuna(3, "Dados enc.educação", "Enc.Educação - Email")>
    Public Property EEEmail As String = ""

    <DescricaoColuna(3, "Dados enc.educação", "Enc.Educação - Email Institucional")>
    Public Property EEEmailInstitucional As String = ""

    <DescricaoColuna(3, "Dados enc.educação", "Enc.Educação - Telefone")>
    Public Property EETelefone As String = ""

    <DescricaoColuna(3, "Dados enc.educação", "Enc.Educação - Telemóvel")>
    Public Property EETelemovel As String = ""

    <DescricaoColuna(3, "Dados enc.educação", "Enc.Educação - Habilitações Literárias")>
    Public Property EEHabilitacoes As String = ""

    <DescricaoColuna(3, "Dados enc.educação", "Enc.Educação - Profissão")>
    Public Property EEProfissao As String = ""

    <DescricaoColuna(3, "Dados enc.educação", "Enc.Educação - NIF")>
    Public Property EENIF As Integer = 0

    <DescricaoColuna(3, "Dados enc.educação", "Enc.Educação - NISS")>
    Public Property EENISS As String

    <DescricaoColuna(3, "Dados enc.educação", "Enc.Educação - N.º SNS")>
    Public Property EESNS As String

    <DescricaoColuna(3, "Dados enc.educação", "Enc.Educação - Parentesco")>
    Public Property EEParentesco As String

    ''' <summary>
    ''' From here down the properties carry no DescricaoColuna attribute. None of this class's
    ''' methods reads or writes them: they are not columns, not filled from a row and not output by
    ''' GetValuesWithEmptyProcesso. They keep their defaults unless assigned from outside.
    ''' </summary>
    Public Property idPaiNacionalidade As Integer = 0
    Public Property idPaiNaturalidade As Integer = 0
    Public Property idPaiHabilitacao As Integer = 0
    Public Property idPaiProfissao As Integer = 0
    Public Property idMaeNacionalidade As Integer = 0
    Public Property idMaeNaturalidade As Integer = 0
    Public Property idMaeHabilitacao As Integer = 0
    Public Property idMaeProfissao As Integer = 0
    Public Property idEENacionalidade As Integer = 0
    Public Property idEENaturalidade As Integer = 0
    Public Property idEEHabilitacao As Integer = 0
    Public Property idEEProfissao As Integer = 0
    Public Property idEECodigoPostal As Integer
    Public Property idAluno As Integer = 0
    Public Property idCodigoPostal As Integer = 0
    Public Property idNacionalidade As Integer = 0
    Public Property idNaturalidade As Integer = 0
    Public Property idNaturalidadePais As Integer = 0
    ''' <summary>
    ''' Defaults to Outro, while the parent and guardian document type ids below start at the enum's
    ''' zero value.
    ''' </summary>
    Public Property idTipoDocumento As TipoIdentificacaoEnum = TipoIdentificacaoEnum.Outro
    Public Property IdEEParentesco As Integer
    Public Property IdPaiTipoDocumento As TipoIdentificacaoEnum
    Public Property IdMaeTipoDocumento As TipoIdentificacaoEnum
    Public Property IdEETipoDocumento As TipoIdentificacaoEnum
    ''' <summary>
    ''' Each Aluno gets its own empty lists, because the New initializer runs per instance.
    ''' </summary>
    Public Property CP3Partes As New List(Of String)
    Public Property PaiCP3Partes As New List(Of String)
    Public Property MaeCP3Partes As New List(Of String)
    Public Property EECP3Partes As New List(Of String)

    Public Property IdFreguesiaResidencia As Integer
    Public Property IdEEDistritoResidencia As Integer
    Public Property IdEEConcelhoResidencia As Integer
    Public Property IdEEFreguesiaResidencia As Integer


    ''' <summary>
    ''' Builds the column list that defines the spreadsheet layout. Each attribute object gets its
    ''' property name and a zero-based index. With preencheTipoDocs set, the student's document type
    ''' column also gets the accepted values as its hint.
    ''' </summary>
    Public Shared Function DaListaColunas(Optional preencheTipoDocs As Boolean = False) As List(Of DescricaoColuna)
        Dim result As New List(Of DescricaoColuna)
        For Each prop As Reflection.PropertyInfo In GetType(Aluno).GetProperties()
            ' Passing False means only attributes declared directly on the property are found, not
            ' inherited ones.
            Dim objs = prop.GetCustomAttributes(GetType(DescricaoColuna), False)
            ' Properties without the attribute are skipped, which is how the id and CP3Partes
            ' properties stay out of the layout.
            If objs.HasItems AndAlso objs.FirstOrDefault IsNot Nothing AndAlso objs(0).GetType Is GetType(DescricaoColuna) Then
                Dim des = DirectCast(objs(0), DescricaoColuna)
                ' GetValuesWithEmptyProcesso later uses PropName to read the property back by
                ' name.
                des.PropName = prop.Name
                result.Add(des)
            End If
        Next
        ' The index is the position in this list, so it follows the order in which GetProperties
        ' returned the properties. For example, if the first three attributed properties come back
        ' as NumeroProcesso, TipoDocumento and NumeroDocIdent, they get 0, 1 and 2, and a row's
        ' third cell then fills NumeroDocIdent.
        Dim ord As Integer = 0
        For Each x In result
            x.SetOrdem(ord)
            ord += 1
        Next
        ' Only the student's own column matches this exact name. The father's, mother's and
        ' guardian's document type columns have prefixed names and get no list of values.
        If preencheTipoDocs AndAlso result.Any(Function(x) x.Coluna = "Tipo de documento de identificação") Then
            ' Reaching the service only happens in this branch. The other two methods call without
            ' the flag, so they need nothing but reflection.
            Dim util As New TalroZo.GLOBAL_.UtilService()
            Dim tipos = util.DaTipoIdentificacao(True).Distinct(Of String)("Abrev")
            ' Replaces any hint the attribute had with the values returned by the service, joined
            ' with commas.
            result.Find(Function(x) x.Coluna = "Tipo de documento de identificação").Exemplo = "Valores aceites: " & String.Join(", ", tipos)
        End If
        Return result
    End Function

    ''' <summary>
    ''' Retorna uma instancia de Aluno a partir de uma linha do Excel
    ''' </summary>
    ''' <param name="linha"></param>
    ''' <returns></returns>
    Public Shared Function CriaAlunoAPartirDaLinha(ParamArray linha() As String) As Aluno
        ' Same attribute filter as DaListaColunas, but it keeps the PropertyInfo objects so values
        ' can be set on them.
        Dim props = (From prop In GetType(Aluno).GetProperties()
                Let objAttr = prop.GetCustomAttributes(GetType(DescricaoColuna), False)
                Where objAttr.HasItems AndAlso objAttr(0) IsNot Nothing AndAlso objAttr(0).GetType Is GetType(DescricaoColuna)
                Select prop).ToList()
        ' Rebuilt on every call, so importing many rows repeats the reflection work for each row.
        Dim colunas = DaListaColunas()
        Dim a As New Aluno
        For Each prop In props
            ' The property is linked to its column by header text, not by PropName, which works
            ' because every column name in this class is distinct. A match must exist for every
            ' attributed property, since col is used below without a Nothing check.
            Dim col As DescricaoColuna = colunas.FirstOrDefault(Function(x) x.Coluna = (DirectCast(prop.GetCustomAttributes(GetType(DescricaoColuna), False).FirstOrDefault, DescricaoColuna)).Coluna)
            ' A row with fewer cells than the layout leaves the remaining properties at their
            ' defaults instead of failing. For example, with 10 cells, every column with an index
            ' above 9 is skipped.
            If col.OrdemColuna > linha.Length - 1 Then Continue For
            ' Values are trimmed before conversion, so a cell that holds only spaces reaches the
            ' converters as an empty string.
            Dim str As String = linha(col.OrdemColuna).Trim
            ' Conversion is chosen by the property's declared type. Attributed properties use only
            ' String, Integer, nullable Date and nullable Boolean, and any other type would be
            ' left unset.
            If prop.PropertyType Is GetType(String) Then
                prop.SetValue(a, str)
            ElseIf prop.PropertyType Is GetType(Integer) Then
                prop.SetValue(a, UtilService.CInteger(str))
            ElseIf prop.PropertyType Is GetType(Date?) Then
                prop.SetValue(a, TalroZo.GLOBAL_.UtilService.CDateMinhaNullable(str))
            ElseIf (prop.PropertyType Is GetType(Boolean?) AndAlso Not String.IsNullOrWhiteSpace(str)) OrElse prop.PropertyType Is GetType(Boolean) Then
                ' The test is on the lower-cased text, so "Sim" and "TRUE" give True, while "yes",
                ' "2" or "s" give False.
                prop.SetValue(a, (New String() {"1", "true", "sim"}).Contains(str.ToLowerInvariant))
            End If
        Next
        Return a
    End Function

    ''' <summary>
    ''' Produces one value per column in layout order, ready to be written as a row under the
    ''' headers from DaListaColunas. The process number is replaced so the exported row carries no
    ''' real number.
    ''' </summary>
    Public Function GetValuesWithEmptyProcesso() As List(Of Object)
        Dim colunas = DaListaColunas()
        Dim values As New List(Of Object)
        ' Sorting by OrdemColuna keeps the values in step with the header order, because both come
        ' from the same index assignment.
        For Each col As DescricaoColuna In colunas.OrderBy(Function(x) x.OrdemColuna)
            If col.Coluna = NProcesso Then
                ' Adds the text "0" rather than the integer 0, so this cell's value has a
                ' different type from other integer columns such as NIF.
                values.Add("0")
                Continue For
            End If
            ' Reads each property through its stored PropName. Uninitialised text properties come
            ' out as Nothing and Integer values come out boxed.
            values.Add(Me.GetType.GetProperty(col.PropName).GetValue(Me))
        Next
        Return values
    End Function

End Class
End Namespace
