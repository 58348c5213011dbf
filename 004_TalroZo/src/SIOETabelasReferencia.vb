Imports System.Collections.Concurrent
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions

''' <summary>
''' Tabelas de referência do SIOE, carregadas dos ficheiros de texto embebidos como recursos.
''' </summary>
Public Class SIOETabelasReferencia

    ''' <summary>
    ''' Data a partir da qual se usa a nova tabela de freguesias.
    ''' </summary>
    Private Shared ReadOnly InicioFreguesias2025 As DateTime = New DateTime(2025, 10, 1)

    ''' <summary>
    ''' Índices lazy por tabela: {codigoPai|designacaoNormalizada} --> código.
    ''' </summary>
    Private Shared ReadOnly Indices As New ConcurrentDictionary(Of String, Dictionary(Of String, String))

    ''' <summary>
    ''' Normaliza uma designação para fins de comparação (sem acentos, maiúsculas e espaços colapsados).
    ''' </summary>
    Public Shared Function Normaliza(texto As String) As String
        ' FormD splits accented letters into a base letter plus combining marks, and the next
        ' line drops the marks. Example: "  São  Pedro " gives "SAO PEDRO". Null gives "".
        Dim s As String = If(texto, "").Normalize(NormalizationForm.FormD)
        Dim s2 As String = New String(s.Where(Function(ch) CharUnicodeInfo.GetUnicodeCategory(ch) <> UnicodeCategory.NonSpacingMark).ToArray())
        Return Regex.Replace(s2, "\s+", " ").Trim().ToUpperInvariant()
    End Function

    ''' <summary>
    ''' Procura o código de uma designação nas coletâneas de referência do SIOE.
    ''' </summary>
    Public Shared Function Codigo(tabela As SIOETabela, designacao As String) As String
        ' Key column 1, code from column 0, no parent. The lookup key is "|" plus the
        ' normalized name.
        Return Procura(NomeFicheiro(tabela), 1, "", designacao)
    End Function

    ''' <summary>
    ''' Verifica se um código existe nas coletâneas de referência do SIOE.
    ''' </summary>
    Public Shared Function ExisteCodigo(tabela As SIOETabela, codigo As String) As Boolean
        ' Indexes column 0 against itself with no parent. The code is normalized, so case and
        ' accents are ignored.
        Return Indice(NomeFicheiro(tabela), 0, -1).ContainsKey("|" + Normaliza(codigo))
    End Function

    ''' <summary>
    ''' Procura o código de uma designação de distrito.
    ''' </summary>
    Public Shared Function CodigoDistrito(designacao As String) As String
        ' If there is no exact match, a second lookup drops only a trailing parenthesised
        ' part. Example: "Lisboa (Portugal)" is retried as "Lisboa".
        Dim c As String = Procura("02A", 1, "", designacao)

        'Procura sem o país (entre parêntesis) no final
        If c Is Nothing Then c = Procura("02A", 1, "", Regex.Replace(If(designacao, ""), "\s*\([^)]*\)\s*$", ""))

        Return c
    End Function

    ''' <summary>
    ''' Procura o código de uma designação de município.
    ''' </summary>
    Public Shared Function CodigoMunicipio(codigoDistrito As String, designacao As String) As String
        Return Procura("02B", 1, codigoDistrito, designacao, 2)
    End Function

    ''' <summary>
    ''' Procura o código de uma designação de freguesia, num dado município e data de referência.
    ''' </summary>
    Public Shared Function CodigoFreguesia(codigoMunicipio As String, designacao As String, dataReferencia As DateTime) As String
        ' Dates on or after InicioFreguesias2025 use table 02C, and earlier dates use
        ' 02C_JanSet.
        Dim fich As String = If(dataReferencia >= InicioFreguesias2025, "02C", "02C_JanSet")
        ' If there is no match, the lookup is retried without a leading "União das freguesias
        ' de " (case-insensitive, with or without the tilde).
        Dim c As String = Procura(fich, 1, codigoMunicipio, designacao, 2)

        'Uniões de freguesias: nome fica após o prefixo "União das freguesias de "
        If c Is Nothing Then c = Procura(fich, 1, codigoMunicipio, Regex.Replace(If(designacao, ""), "^\s*Uni[aã]o das freguesias de\s+", "", RegexOptions.IgnoreCase), 2)

        Return c
    End Function

    ''' <summary>
    ''' Procura o código de uma designação de carreira, num dado tipo de cargo/carreira.
    ''' </summary>
    Public Shared Function CodigoCarreira(codigoTipo As String, designacao As String) As String
        ' File 43 is indexed two ways. Careers use key column 3 under parent column 4, with
        ' the code in column 2. Categories use key column 1 under parent column 2, with the
        ' code in column 0. Each combination is cached separately.
        Return Procura("43", 3, codigoTipo, designacao, 4, 2)
    End Function

    ''' <summary>
    ''' Procura o código de uma designação de categoria, numa dada carreira.
    ''' </summary>
    Public Shared Function CodigoCategoria(codigoCarreira As String, designacao As String) As String
        Return Procura("43", 1, codigoCarreira, designacao, 2)
    End Function

    Private Shared Function NomeFicheiro(tabela As SIOETabela) As String
        ' Other values are padded to two digits. Example: 9 gives "09".
        Return If(tabela = SIOETabela.TipoCargoCarreira, "43A", CInt(tabela).ToString("00"))
    End Function

    Private Shared Function Procura(ficheiro As String, colunaChave As Integer, codigoPai As String, designacao As String, Optional colunaPai As Integer = -1, Optional colunaCodigo As Integer = 0) As String
        Dim c As String = Nothing

        ' Returns Nothing when nothing matches. The parent code is not normalized, so it must
        ' match the file text exactly.
        Indice(ficheiro, colunaChave, colunaPai, colunaCodigo).TryGetValue(codigoPai + "|" + Normaliza(designacao), c)

        Return c
    End Function

    Private Shared Function Indice(ficheiro As String, colunaChave As Integer, colunaPai As Integer, Optional colunaCodigo As Integer = 0) As Dictionary(Of String, String)
        ' The cache key includes every column argument. GetOrAdd may run the factory more than
        ' once under concurrency, but only one dictionary is kept. A factory that throws
        ' caches nothing, so the next call tries again.
        Return Indices.GetOrAdd($"{ficheiro}|{colunaChave}|{colunaPai}|{colunaCodigo}", Function(k)
                                                                                            Dim txt As String

                                                                                            With GetType(SIOETabelasReferencia).Assembly
                                                                                                ' Example: "02A" loads resource
                                                                                                ' "TalroZo.SIOE_Tab02A.txt".
                                                                                                Using s As Stream = .GetManifestResourceStream($"TalroZo.SIOE_Tab{ficheiro}.txt")
                                                                                                    If s Is Nothing Then Throw New InvalidOperationException($"Tabela SIOE {ficheiro} não encontrada nos recursos")

                                                                                                    Using r As New StreamReader(s, Encoding.UTF8)
                                                                                                        txt = r.ReadToEnd()
                                                                                                    End Using
                                                                                                End Using
                                                                                            End With

                                                                                            Dim d As New Dictionary(Of String, String)

                                                                                            ' Tab-separated lines, with blank lines skipped. A
                                                                                            ' line with fewer columns than requested throws.
                                                                                            For Each l As String In txt.Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
                                                                                                Dim col() As String = l.Split(ControlChars.Tab)
                                                                                                Dim ch2 As String = If(colunaPai >= 0, col(colunaPai), "") + "|" + Normaliza(col(colunaChave))

                                                                                                'Várias linhas podem partilhar a chave: fica a primeira
                                                                                                If Not d.ContainsKey(ch2) Then d(ch2) = col(colunaCodigo)
                                                                                            Next

                                                                                            Return d
                                                                                        End Function)
    End Function

End Class
