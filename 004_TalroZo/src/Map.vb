' Converts codes that arrive as strings into this system's integer or string codes, with one
' shared function per kind of field. Each function first handles empty input, then does one of
' three things: checks the value against a fixed set, remaps it through a Select Case, or looks it
' up in the database. The three lookup functions each keep a shared dictionary, so a key is
' queried once and later calls reuse the stored result. Input that matches nothing gets a fixed
' fallback: False, an empty string, 0 or one of the named constants.
Imports System.Collections.Generic
Imports System.Data.SqlClient
Imports System.Linq
Imports InovarDal.SubSonicHelper
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.GalmelioServiceInclude
Imports MilaLia.Core

Class Map
    ''' <summary>
    ''' Fallback codes that the functions below return when the input cannot be mapped.
    ''' </summary>
    Const TIPO_IDENTIFICACAO_OUTRA = 9
    Const SITUACAO_EMPREGO_DESCONHECIDA = 8
    Const PROFISSAO_DESCONHECIDA = 9998
    Const PARENTESCO_OUTRO = 11
    Const FORMACAO_ACADEMICA_OUTRA = 13

    ''' <summary>
    ''' Shared caches kept for the life of the class, keyed by the input string (for postal codes,
    ''' by its first token). Keys are compared case-sensitively, so "pt" and "PT" are queried and
    ''' stored separately.
    ''' </summary>
    Private Shared cps As New Dictionary(Of String, Integer)
    Private Shared profissoes As New Dictionary(Of String, Integer)
    Private Shared paises As New Dictionary(Of String, Integer)

    ''' <summary>
    ''' The listed words are matched after ToLowerInvariant, so "YES" gives True. Anything else,
    ''' such as "2", "no" or " yes" with a leading space, gives False.
    ''' </summary>
    Public Shared Function Bool(ByVal idMisi As String) As Boolean
        If idMisi.NullOrEmpty() Then
            Return False
        ElseIf {"true", "1", "sim", "verdade", "yes"}.Contains(idMisi.ToLowerInvariant()) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' IsNumeric accepts decimals and CInt rounds them before the set check, so 2.6 is taken as 3.
    ''' A number beyond Integer range makes CInt throw OverflowException.
    ''' </summary>
    Public Shared Function TipoIdentificacao(ByVal idMisi As String) As Integer
        If idMisi.NullOrEmpty() Then
            Return TIPO_IDENTIFICACAO_OUTRA
        ElseIf Not IsNumeric(idMisi) Then
            Return TIPO_IDENTIFICACAO_OUTRA
        ElseIf Not {1, 2, 3, 4, 5, TIPO_IDENTIFICACAO_OUTRA}.Contains(CInt(idMisi)) Then
            Return TIPO_IDENTIFICACAO_OUTRA
        Else
            Return CInt(idMisi)
        End If
    End Function

    ''' <summary>
    ''' Follows the same pattern as TipoIdentificacao. Code 9 is accepted as itself, even though the
    ''' fallback for unmatched input is 8.
    ''' </summary>
    Public Shared Function SituacaoEmprego(ByVal idMisi As String) As Integer
        If idMisi.NullOrEmpty() Then
            Return SITUACAO_EMPREGO_DESCONHECIDA
        ElseIf Not IsNumeric(idMisi) Then
            Return SITUACAO_EMPREGO_DESCONHECIDA
        ElseIf Not {1, 2, 3, 4, 5, 6, 7, 8, 9}.Contains(CInt(idMisi)) Then
            Return SITUACAO_EMPREGO_DESCONHECIDA
        Else
            Return CInt(idMisi)
        End If
    End Function

    ''' <summary>
    ''' The input is upper-cased, so "f" returns "F". Anything other than a lone M or F, such as
    ''' "MF", returns an empty string.
    ''' </summary>
    Public Shared Function Sexo(ByVal idMisi As String) As String
        If idMisi.NullOrEmpty() Then
            Return ""
        ElseIf Not {"M", "F"}.Contains(idMisi.ToUpper()) Then
            Return ""
        Else
            Return idMisi.ToUpper()
        End If
    End Function

    ''' <summary>
    ''' There is no range check: any numeric string is converted, so "-3" returns -3. Empty or
    ''' non-numeric input returns 0.
    ''' </summary>
    Public Shared Function Freguesia(ByVal idMisi As String) As Integer
        If idMisi.NullOrEmpty() Then
            Return 0
        ElseIf Not IsNumeric(idMisi) Then
            Return 0
        Else
            Return CInt(idMisi)
        End If
    End Function

    Public Shared Function CodigoPostal(ByVal idMisi As String) As Integer
        If idMisi.NullOrEmpty() Then Return 0

        ' Only the text before the first space is used, so anything written after the code is
        ' dropped.
        Dim cp = idMisi.Trim().Split(" ").First()

        ' Tokens shorter than 8 characters return 0 without touching the cache or the database.
        ' Longer tokens still pass, but only their first four and last three characters are used.
        If cp.Length < 8 Then Return 0

        If cps.ContainsKey(cp) Then
            Return cps(cp)
        End If

        ' Example: the token "1234-567" gives "1234" for @cp4 and "567" for @cp3.
        Dim cp1 = Left(cp, 4)
        Dim cp2 = Right(cp, 3)

        Dim dt = SQL.Q(ConnString.SubsonicProviderHelpers.Misi, "select top 1 ID from T_CODIGOS_POSTAIS where Codigo = @cp4 and CP3 = @cp3 ", _
                       SQL.Parameter("cp4", cp1), SQL.Parameter("cp3", cp2))

        ' The result is cached whatever FirstCell yields, so later calls with the same token skip
        ' the query.
        cps(cp) = dt.FirstCell(0)
        Return cps(cp)
    End Function

    Public Shared Function Profissao(ByVal idMisi As String) As Integer
        If idMisi.NullOrEmpty() Then
            Return PROFISSAO_DESCONHECIDA
        End If


        ' The cache is keyed by the raw code as given, untrimmed.
        If profissoes.ContainsKey(idMisi) Then
            Return profissoes(idMisi)
        End If

        Dim dt = SQL.Q(ConnString.SubsonicProviderHelpers.Misi, "select top 1 PK_ProfissaoMISI from Profissao_MISI where CodProf = @idMisi ", _
                        SQL.Parameter("idMisi", idMisi))

        ' The result is stored whatever FirstCell returns, with PROFISSAO_DESCONHECIDA passed as
        ' its argument, so repeated codes skip the query.
        profissoes(idMisi) = dt.FirstCell(PROFISSAO_DESCONHECIDA)
        Return profissoes(idMisi)
    End Function

    ''' <summary>
    ''' Codes 1 to 4, 9 and 10 pass through unchanged. Codes 5 and 7 swap, as do 6 and 8. Code 99
    ''' and any other value, including Nothing, map to PARENTESCO_OUTRO.
    ''' </summary>
    Public Shared Function Parentesco(ByVal idMisi As String) As Integer
        Select Case idMisi
            Case "1", "2", "3", "4", "9", "10"
                Return CInt(idMisi)
            Case "7"
                Return 5
            Case "8"
                Return 6
            Case "5"
                Return 7
            Case "6"
                Return 8
            Case "99"
                Return PARENTESCO_OUTRO
        End Select

        Return PARENTESCO_OUTRO
    End Function

    ''' <summary>
    ''' Reverses the scale: "10" gives 0 and "7" gives 3, then "6" to "1" give 5 to 10. No input
    ''' yields 4 or 11. Code "99" gives 12, and every other value gives FORMACAO_ACADEMICA_OUTRA.
    ''' </summary>
    Public Shared Function FormacaoAcademica(ByVal idMisi As String) As Integer
        Select Case idMisi
            Case "10"
                Return 0
            Case "9"
                Return 1
            Case "8"
                Return 2
            Case "7"
                Return 3
            Case "6"
                Return 5
            Case "5"
                Return 6
            Case "4"
                Return 7
            Case "3"
                Return 8
            Case "2"
                Return 9
            Case "1"
                Return 10
            Case "99"
                Return 12
            Case "98"
                Return FORMACAO_ACADEMICA_OUTRA
        End Select

        Return FORMACAO_ACADEMICA_OUTRA
    End Function

    ''' <summary>
    ''' Recebe um código de nacionalidade MISI e devolve o seu ID no nosso sistema.
    ''' </summary>
    ''' <param name="idMisi">Código da nacionalidade na MISI.</param>
    Public Shared Function Pais(ByVal idMisi As String) As Integer
        If idMisi.NullOrEmpty() Then
            Return 0
        End If

        ' Cached by the code exactly as given, so differences in case or whitespace make separate
        ' entries.
        If paises.ContainsKey(idMisi) Then
            Return paises(idMisi)
        End If

        Dim dt = SQL.Q(ConnString.SubsonicProviderHelpers.Misi, "select top 1 PK_NacionalidadeMISI from Nacionalidade_MISI where Sigla = @idMisi", _
                        SQL.Parameter("idMisi", idMisi))

        ' As with postal codes, the result is cached whatever it is.
        paises(idMisi) = dt.FirstCell(0)
        Return paises(idMisi)
    End Function


End Class
