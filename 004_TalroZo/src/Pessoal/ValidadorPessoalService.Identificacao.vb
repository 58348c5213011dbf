' Runs validation checks over active, non-deleted staff records and returns the records that fail
' each one. The checks cover identity documents expiring within a week, malformed BI or CC
' numbers, invalid supervisor NIFs for trainee teachers, missing marital status, inconsistent
' NIB/IBAN data, and teachers whose only qualifications fall in a fixed set of codes. Each check
' builds a SQL string, runs it through MilaLia.Core.SQL.Q on the Pessoal connection, and maps each
' returned row into a DTOValidadorPessoalDadosFunc. That DTO carries the id, process number, name,
' teacher flag and an extra text describing the problem. The public helpers BIValido, ENumero,
' VerificarSeBIValidoECalculaDigito and ValidaCC do the per-number checks that the BI/CC check
' calls.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports InovarDal
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data

Namespace Pessoal
Partial Public Class ValidadorPessoalService

#Region "Questões datas - Mobilidade"

    ''' <summary>
    ''' Lists active staff whose Data_Val is already past or falls within the next seven days,
    ''' earliest first, with the stored date as the DTO's extra text.
    ''' </summary>
    Private Function Check_BICaducados(IDEscola As Integer) As List(Of DALDTOsPESSOAL.DTOValidadorPessoalDadosFunc)

        Dim Result As New List(Of DALDTOsPESSOAL.DTOValidadorPessoalDadosFunc)
        Dim tUtil As New GLOBAL_.UtilService()

        ' Limit date is today plus seven days as zero-padded day-month-year text, which matches
        ' style 105 (dd-mm-yyyy) in the CONVERT below.
        Dim vData_SP As String = DateAdd(DateInterval.Day, 7, Date.Now).To_ddmmyyyy_ZeroPadded
        Dim sSQL As String = ""

        sSQL = "SELECT " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Data_Val & " "
        sSQL += "FROM " & DALPESSOAL.Tables.Pessoal & " "
        sSQL += "WHERE ("
        ' The comparison is <=, so documents that have already expired are listed along with those
        ' about to expire. Rows with a NULL Data_Val never satisfy the comparison and are left
        ' out.
        sSQL += DALPESSOAL.Pessoal.Columns.Data_Val & " <= CONVERT(datetime, @DataFim, 105)) AND "
        sSQL += "(" & DALPESSOAL.Pessoal.Columns.Deleted & " = 0) AND "
        sSQL += "(" & DALPESSOAL.Pessoal.Columns.Activo & " <> 0)  "
        ' Grouping by every selected column with no aggregate only removes duplicate rows, like a
        ' DISTINCT.
        sSQL += "GROUP BY " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Data_Val & " "
        sSQL += "ORDER BY " & DALPESSOAL.Pessoal.Data_ValColumn.QualifiedName & " ASC "

        ' The limit travels as the string parameter @DataFim and is turned into a datetime on the
        ' server, so the day-month order must match style 105.
        Dim dt As DataTable = MilaLia.Core.SQL.Q(InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, sSQL, MilaLia.Core.SQL.Parameter("DataFim", vData_SP))
        For Each dr As DataRow In dt.Rows

            Dim PK_Pessoal As Integer = 0
            Dim Numproc As Integer = 0
            Dim Nome As String = ""
            Dim Docente As Boolean = False
            Dim DataCadBI As String = ""

            ' Each column is read only when it is not DBNull, so missing values leave the defaults
            ' 0, "" or False in the DTO.
            If Not dr.Item("Pk_Pessoal") Is DBNull.Value Then
                PK_Pessoal = dr.Item("Pk_Pessoal")
            End If
            If Not dr.Item("Numproc") Is DBNull.Value Then
                Numproc = dr.Item("Numproc")
            End If
            If Not dr.Item("Nome") Is DBNull.Value Then
                Nome = dr.Item("Nome")
            End If
            If Not dr.Item("Docente") Is DBNull.Value Then
                ' A teacher is recognised only by the value "S" once surrounding spaces are
                ' trimmed; any other value keeps Docente False.
                If Trim(dr.Item("Docente")) = "S" Then Docente = True
            End If
            If Not dr.Item("Data_Val") Is DBNull.Value Then
                ' The date is passed as text through CStr, so its layout follows the current
                ' culture's date format.
                DataCadBI = CStr(dr.Item("Data_Val"))
            End If

            Result.Add(New DALDTOsPESSOAL.DTOValidadorPessoalDadosFunc(PK_Pessoal, Numproc, Nome, Docente, DataCadBI))
        Next
        Return Result
    End Function


#End Region


    ''' <summary>
    ''' Checks identification numbers only for document types 1 and 6. Type 1 is validated as BI and
    ''' type 6 as CC, and only failing records are returned, each with a message naming the document
    ''' type.
    ''' </summary>
    Private Function Check_BICC_Invalidos(IDEscola As Integer) As List(Of DALDTOsPESSOAL.DTOValidadorPessoalDadosFunc)

        Dim Result As New List(Of DALDTOsPESSOAL.DTOValidadorPessoalDadosFunc)
        Dim tUtil As New GLOBAL_.UtilService()

        Dim sSQL As String = ""

        sSQL = "SELECT " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & ", "
        sSQL += DALPESSOAL.Pessoal.Fk_TipoIdentificacaoColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NumeroIdentificacaoColumn.QualifiedName & " "
        sSQL += "FROM " & DALPESSOAL.Tables.Pessoal & " "
        sSQL += "WHERE (" & DALPESSOAL.Pessoal.Fk_TipoIdentificacaoColumn.QualifiedName & " IN (1, 6)) AND "
        sSQL += "(" & DALPESSOAL.Pessoal.Columns.Deleted & " = 0) AND "
        sSQL += "(" & DALPESSOAL.Pessoal.Columns.Activo & " <> 0)  "
        sSQL += "GROUP BY " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.Fk_TipoIdentificacaoColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NumeroIdentificacaoColumn.QualifiedName & " "
        sSQL += "ORDER BY " & DALPESSOAL.Pessoal.NomeColumn.QualifiedName & " ASC "

        Dim dt As DataTable = MilaLia.Core.SQL.Q(InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, sSQL, MilaLia.Core.SQL.EmptyParam)
        For Each dr As DataRow In dt.Rows

            ' dr.Try reads the column with the given default as its fallback, replacing the
            ' explicit DBNull checks used in the other methods.
            Dim PK_Pessoal As Integer = dr.Try("PK_Pessoal", 0)
            Dim Numproc As Integer = dr.Try("NumProc", 0)
            Dim Nome As String = dr.Try(Of String)("Nome", "")
            Dim Docente As Boolean = Trim(dr.Try(Of String)("Docente", "")) = "S"

            Dim Fk_TipoIdentificacao As Integer = dr.Try("Fk_TipoIdentificacao", 0)
            Dim NumeroIdentificacao As String = dr.Try(Of String)("NumeroIdentificacao", "")


            ' Any type other than 1 or 6 cannot reach this point because of the SQL filter. Valid
            ' numbers add nothing to Result.
            If Fk_TipoIdentificacao = 1 Then
                'BI
                If Not VerificarSeBIValidoECalculaDigito(NumeroIdentificacao) Then
                    Result.Add(New DALDTOsPESSOAL.DTOValidadorPessoalDadosFunc(PK_Pessoal, Numproc, Nome, Docente, "Número de Identificação inválido (BI)"))
                End If
            ElseIf Fk_TipoIdentificacao = 6 Then
                If Not ValidaCC(NumeroIdentificacao) Then
                    'Cartao do cidadao
                    Result.Add(New DALDTOsPESSOAL.DTOValidadorPessoalDadosFunc(PK_Pessoal, Numproc, Nome, Docente, "Número de Identificação inválido (CC)"))
                End If
            End If

        Next
        Return Result
    End Function


    ''' <summary>
    ''' Passes only if BIValido accepts the format and UtilService.DaDigitoBI then yields a check
    ''' digit in the 0–9 range tested by IsBetween. Any value outside that range fails the number.
    ''' </summary>
    Public Function VerificarSeBIValidoECalculaDigito(Numero As String) As Boolean
        Dim Result As Boolean = False

        If BIValido(Numero) Then
            Dim tUtil As New GLOBAL_.UtilService()

            Dim digito As Integer = tUtil.DaDigitoBI(Numero)
            If digito.IsBetween(0, 9) Then
                Result = True
            End If
        End If

        Return Result
    End Function
    ''' <summary>
    ''' Delegates entirely to UtilService.VerificaCCValido; the result is whatever that method
    ''' decides for the given text.
    ''' </summary>
    Public Function ValidaCC(Numero As String) As Boolean
        Dim tUtil As New GLOBAL_.UtilService()
        Return tUtil.VerificaCCValido(Numero)
    End Function
    ''' <summary>
    ''' Accepts a BI number of 8 or 9 characters after trimming that parses as an Integer. For
    ''' example, "12345678" passes, "1234567" fails on length, and "1234567A" fails on parsing. A
    ''' digit is compared only when validarDigito is True.
    ''' </summary>
    Public Function BIValido(bi As String, Optional digito As Integer = 0, Optional validarDigito As Boolean = False) As Boolean
        Dim tUtil As New GLOBAL_.UtilService()

        Const NumContactoOpcional As String = ""

        Dim biAux As String = Trim(bi)

        ' Nine digits at most means 999,999,999, which is below Int32's 2,147,483,647, so any
        ' length-valid all-digit text parses without overflow in ENumero.
        If Not ((biAux.Length >= 8 AndAlso biAux.Length <= 9) AndAlso biAux <> NumContactoOpcional) OrElse (Not ENumero(biAux)) Then
            Return False
        End If

        ' The check digit is computed from the untrimmed argument bi and must equal the supplied
        ' digit. When validarDigito is False, the digit argument is ignored.
        If validarDigito Then Return tUtil.DaDigitoBI(bi) = digito

        Return True
    End Function

    ''' <summary>
    ''' True only when Integer.TryParse succeeds. Both other branches return False, so blank text,
    ''' non-integer text and values beyond Int32 (for example "2147483648") all fail.
    ''' </summary>
    Public Function ENumero(texto As String) As Boolean
        Dim intValue As Integer
        If Integer.TryParse(texto, intValue) Then
            Return True
        ElseIf Trim(texto) = "" Then
            Return False
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' Checks the supervisor NIF of every non-deleted trainee-teacher link (DeletedOn IS NULL) for
    ''' active staff and reports the raw value in the extra text when it fails.
    ''' </summary>
    Private Function Check_NIF_ProfEstagiario_Invalidos(IDEscola As Integer) As List(Of DALDTOsPESSOAL.DTOValidadorPessoalDadosFunc)

        Dim Result As New List(Of DALDTOsPESSOAL.DTOValidadorPessoalDadosFunc)
        Dim tUtil As New GLOBAL_.UtilService()

        Dim sSQL As String = ""

        sSQL = "SELECT " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & ", " & DALPESSOAL.PessoalProfessorEstagiario.NifOrientadorColumn.QualifiedName & " "
        ' The join condition uses unqualified PK_Pessoal and FK_Pessoal, so it relies on those
        ' names being unique across the two tables.
        sSQL += "FROM " & DALPESSOAL.Tables.Pessoal & " INNER JOIN PessoalProfessorEstagiario ON PK_Pessoal = FK_Pessoal "
        sSQL += "WHERE (" & DALPESSOAL.PessoalProfessorEstagiario.DeletedOnColumn.QualifiedName & " IS NULL) AND "
        sSQL += "(" & DALPESSOAL.Pessoal.Columns.Deleted & " = 0) AND "
        sSQL += "(" & DALPESSOAL.Pessoal.Columns.Activo & " <> 0)  "
        sSQL += "GROUP BY " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & ", " & DALPESSOAL.PessoalProfessorEstagiario.NifOrientadorColumn.QualifiedName & " "
        sSQL += "ORDER BY " & DALPESSOAL.Pessoal.NomeColumn.QualifiedName & " ASC "

        Dim dt As DataTable = MilaLia.Core.SQL.Q(InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, sSQL, MilaLia.Core.SQL.EmptyParam)
        For Each dr As DataRow In dt.Rows

            Dim PK_Pessoal As Integer = dr.Try("PK_Pessoal", 0)
            Dim Numproc As Integer = dr.Try("NumProc", 0)
            Dim Nome As String = dr.Try(Of String)("Nome", "")
            Dim Docente As Boolean = Trim(dr.Try(Of String)("Docente", "")) = "S"
            ' A NULL NifOrientador becomes "", which IsNumeric rejects, so a link without a
            ' supervisor NIF is reported with an empty value.
            Dim NifOrientador As String = dr.Try(Of String)("NifOrientador", "")

            ' The order of tests matters. IsNumeric keeps CInt from throwing on text, and the
            ' length test keeps CInt within Int32: nine digits peak at 999,999,999, while ten
            ' could reach 9,999,999,999 and overflow.
            If Not IsNumeric(NifOrientador) Then
                Result.Add(New DALDTOsPESSOAL.DTOValidadorPessoalDadosFunc(PK_Pessoal, Numproc, Nome, Docente, "NIF Orientador: " & NifOrientador & ""))
            ElseIf NifOrientador.Length > 9 Then
                Result.Add(New DALDTOsPESSOAL.DTOValidadorPessoalDadosFunc(PK_Pessoal, Numproc, Nome, Docente, "NIF Orientador: " & NifOrientador & ""))
            ElseIf Not GLOBAL_.UtilService.ValidaNIF(CInt(NifOrientador)) Then
                Result.Add(New DALDTOsPESSOAL.DTOValidadorPessoalDadosFunc(PK_Pessoal, Numproc, Nome, Docente, "NIF Orientador: " & NifOrientador & ""))
            End If

        Next
        Return Result
    End Function


    ''' <summary>
    ''' Lists active staff whose Id_EstadoCivil is NULL or 0, with an empty extra text. Data_Val is
    ''' selected only to order the results.
    ''' </summary>
    Private Function Check_SemEstadoCivil(IDEscola As Integer) As List(Of DALDTOsPESSOAL.DTOValidadorPessoalDadosFunc)

        Dim Result As New List(Of DALDTOsPESSOAL.DTOValidadorPessoalDadosFunc)
        Dim tUtil As New GLOBAL_.UtilService()

        Dim sSQL As String = ""

        sSQL = "SELECT " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Data_Val & " "
        sSQL += "FROM " & DALPESSOAL.Tables.Pessoal & " "
        ' ISNULL folds NULL into 0, so a missing value and an explicit 0 are both treated as
        ' having no marital status.
        sSQL += "WHERE (ISNULL(" & DALPESSOAL.Pessoal.Id_EstadoCivilColumn.QualifiedName & ",0) = 0) AND "
        sSQL += "(" & DALPESSOAL.Pessoal.Columns.Deleted & " = 0) AND "
        sSQL += "(" & DALPESSOAL.Pessoal.Columns.Activo & " <> 0)  "
        sSQL += "GROUP BY " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Data_Val & " "
        sSQL += "ORDER BY " & DALPESSOAL.Pessoal.Data_ValColumn.QualifiedName & " ASC "

        Dim dt As DataTable = MilaLia.Core.SQL.Q(InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, sSQL, MilaLia.Core.SQL.EmptyParam)
        For Each dr As DataRow In dt.Rows

            Dim PK_Pessoal As Integer = dr.Try("Pk_Pessoal", 0)
            Dim Numproc As Integer = dr.Try("Numproc", 0)
            Dim Nome As String = dr.Try(Of String)("Nome", "")
            Dim Docente As Boolean = dr.Try(Of String)("Docente", "") = "S"

            Result.Add(New DALDTOsPESSOAL.DTOValidadorPessoalDadosFunc(PK_Pessoal, Numproc, Nome, Docente, ""))
        Next

        Return Result
    End Function


    ''' <summary>
    ''' Flags active staff whose bank data looks wrong and puts both NIB and IBAN in the extra text.
    ''' One person can appear twice when both the NIB character test and the IBAN letter test fail.
    ''' </summary>
    Private Function Check_NIBsInvalidos(IDEscola As Integer) As List(Of DALDTOsPESSOAL.DTOValidadorPessoalDadosFunc)

        Dim Result As New List(Of DALDTOsPESSOAL.DTOValidadorPessoalDadosFunc)
        Dim tUtil As New GLOBAL_.UtilService()
        Dim sSQL As String = ""

        sSQL = "SELECT " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & ", " & DALPESSOAL.Pessoal.NibColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.IbanColumn.QualifiedName & " "
        sSQL += "FROM " & DALPESSOAL.Tables.Pessoal & " "
        sSQL += "WHERE (" & DALPESSOAL.Pessoal.Columns.Deleted & " = 0) AND "
        sSQL += "(" & DALPESSOAL.Pessoal.Columns.Activo & " <> 0)  "
        sSQL += "GROUP BY " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & ", " & DALPESSOAL.Pessoal.NibColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.IbanColumn.QualifiedName & " "
        sSQL += "ORDER BY " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & " "

        Dim dt As DataTable = MilaLia.Core.SQL.Q(InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, sSQL, MilaLia.Core.SQL.EmptyParam)
        For Each dr As DataRow In dt.Rows

            Dim PK_Pessoal As Integer = 0
            Dim Numproc As Integer = 0
            Dim Nome As String = ""
            Dim Docente As Boolean = False
            Dim NIB As String = ""

            If Not dr.Item("Pk_Pessoal") Is DBNull.Value Then
                PK_Pessoal = dr.Item("Pk_Pessoal")
            End If
            If Not dr.Item("Numproc") Is DBNull.Value Then
                Numproc = dr.Item("Numproc")
            End If
            If Not dr.Item("Nome") Is DBNull.Value Then
                Nome = dr.Item("Nome")
            End If
            If Not dr.Item("Docente") Is DBNull.Value Then
                If Trim(dr.Item("Docente")) = "S" Then Docente = True
            End If
            If Not dr.Item("Nib") Is DBNull.Value Then
                ' Dots are removed before trimming, so "1234.5678.12345678901.23" becomes the
                ' 21-digit "123456781234567890123" used by the length and digit tests.
                NIB = Trim(Replace(CStr(dr.Item("Nib")), ".", ""))
            End If

            Dim IBAN As String = dr.Try(Of String)("Iban", "")
            Dim strExtra = "NIB: " & NIB & "; IBAN:" & IBAN

            ' A short NIB with no IBAN is flagged here. The Else branch flags any other record
            ' with a blank IBAN as well, so a blank IBAN is always reported whatever the NIB
            ' holds.
            If Len(NIB) < 21 AndAlso Trim(IBAN) = "" Then
                Result.Add(New DALDTOsPESSOAL.DTOValidadorPessoalDadosFunc(PK_Pessoal, Numproc, Nome, Docente, strExtra))
            Else

                If Trim(IBAN) = "" Then
                    Result.Add(New DALDTOsPESSOAL.DTOValidadorPessoalDadosFunc(PK_Pessoal, Numproc, Nome, Docente, strExtra))
                Else

                    ' Mid is 1-based, so the loop visits each NIB character once. Exit For keeps a
                    ' NIB with several non-digits down to a single entry. An empty NIB skips the
                    ' loop entirely.
                    For Ind As Integer = 1 To Len(NIB)
                        If Not IsNumeric(Mid(NIB, Ind, 1)) Then
                            Result.Add(New DALDTOsPESSOAL.DTOValidadorPessoalDadosFunc(PK_Pessoal, Numproc, Nome, Docente, strExtra))
                            Exit For
                        End If
                    Next

                    'Se IBAN TEM mais que 3 letras extra
                    Dim letrasCounter As Integer = (New BancosService()).GetTotalLetrasDoIBAN(IBAN)
                    ' The count comes from BancosService.GetTotalLetrasDoIBAN. A count of 6 or
                    ' more adds a separate entry with a hint to check for extra letters.
                    If letrasCounter > 5 Then
                        Result.Add(New DALDTOsPESSOAL.DTOValidadorPessoalDadosFunc(PK_Pessoal, Numproc, Nome, Docente, strExtra & " (verifique se não existem letras a mais)"))
                    End If
                End If

            End If
        Next

        Return Result
    End Function


    ''' <summary>
    ''' Lists teachers whose recorded qualifications all have CodFormacao among 99, 12 and 22. Only
    ''' Deleted and Docente are filtered here, so inactive staff are included, unlike in the other
    ''' checks.
    ''' </summary>
    Private Function Check_DocentesHabilitacaoOutra() As List(Of DALDTOsPESSOAL.DTOValidadorPessoalDadosFunc)

        Dim Result As New List(Of DALDTOsPESSOAL.DTOValidadorPessoalDadosFunc)
        Dim tUtil As New GLOBAL_.UtilService()

        Dim sSQL As String = ""
        Dim sSQLa As String = ""
        ' Inner query returning the ids of teachers holding at least one qualification whose code
        ' lies outside 99, 12 and 22.
        sSQLa = "SELECT " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " "
        sSQLa += "FROM  " & DALPESSOAL.Tables.PessoalHabilitaco & " RIGHT OUTER JOIN " & DALPESSOAL.Tables.Pessoal & "  ON  " & DALPESSOAL.Tables.PessoalHabilitaco & "." & DALPESSOAL.PessoalHabilitaco.Columns.Fk_Pessoal & " = " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " RIGHT OUTER JOIN "
        sSQLa += DALPESSOAL.Tables.Me_FormacaoAcademica & " ON " & DALPESSOAL.PessoalHabilitaco.HabilitacaoColumn.QualifiedName & " = " & DALPESSOAL.Me_FormacaoAcademica.Pk_FormacaoAcademicaColumn.QualifiedName & " "
        sSQLa += "WHERE (" & DALPESSOAL.Pessoal.Columns.Deleted & " = 0) AND (" & DALPESSOAL.Pessoal.Columns.Docente & " = 'S') AND (" & DALPESSOAL.Me_FormacaoAcademica.CodFormacaoColumn.QualifiedName & " NOT IN (99, 12, 22)) "
        sSQLa += "GROUP BY " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " "

        ' Outer query takes teachers with at least one qualification among those codes and removes
        ' every id from the inner query. For example, a teacher with codes 12 and 22 is listed,
        ' while one with 12 and any other code is not.
        sSQL = "SELECT " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & " "
        sSQL += "FROM  " & DALPESSOAL.Tables.PessoalHabilitaco & " RIGHT OUTER JOIN " & DALPESSOAL.Tables.Pessoal & "  ON  " & DALPESSOAL.Tables.PessoalHabilitaco & "." & DALPESSOAL.PessoalHabilitaco.Columns.Fk_Pessoal & " = " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " RIGHT OUTER JOIN "
        sSQL += DALPESSOAL.Tables.Me_FormacaoAcademica & " ON " & DALPESSOAL.PessoalHabilitaco.HabilitacaoColumn.QualifiedName & " = " & DALPESSOAL.Me_FormacaoAcademica.Pk_FormacaoAcademicaColumn.QualifiedName & " "
        sSQL += "WHERE (" & DALPESSOAL.Pessoal.Columns.Deleted & " = 0) AND (" & DALPESSOAL.Pessoal.Columns.Docente & " = 'S') AND (" & DALPESSOAL.Me_FormacaoAcademica.CodFormacaoColumn.QualifiedName & " IN (99, 12, 22)) "
        ' The inner query is embedded as plain text inside NOT IN, so both queries must keep the
        ' same join shape for the exclusion to match the same people.
        sSQL += "AND (" & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " NOT IN (" & sSQLa & ")) "
        sSQL += "GROUP BY " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & " "
        sSQL += "ORDER BY " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & " "

        Dim dt As DataTable = MilaLia.Core.SQL.Q(InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, sSQL, MilaLia.Core.SQL.EmptyParam)
        For Each dr As DataRow In dt.Rows

            Dim PK_Pessoal As Integer = 0
            Dim Numproc As Integer = 0
            Dim Nome As String = ""
            Dim Docente As Boolean = False

            If Not dr.Item("Pk_Pessoal") Is DBNull.Value Then
                PK_Pessoal = dr.Item("Pk_Pessoal")
            End If
            If Not dr.Item("Numproc") Is DBNull.Value Then
                Numproc = dr.Item("Numproc")
            End If
            If Not dr.Item("Nome") Is DBNull.Value Then
                Nome = dr.Item("Nome")
            End If
            If Not dr.Item("Docente") Is DBNull.Value Then
                If Trim(dr.Item("Docente")) = "S" Then Docente = True
            End If

            ' No extra text is attached; being in this list is itself the finding.
            Result.Add(New DALDTOsPESSOAL.DTOValidadorPessoalDadosFunc(PK_Pessoal, Numproc, Nome, Docente, ""))
        Next

        Return Result
    End Function


End Class
End Namespace
