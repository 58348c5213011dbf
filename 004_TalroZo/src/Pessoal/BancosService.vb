Imports InovarDal
Imports InovarDal.DALPESSOAL
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports SubSonic

Namespace Pessoal
''' <summary>
''' The banks the staff are paid through (Bp_Bancoes), the checks on their account codes, and the
''' school's monthly bank transfer file (FicheiroBancoes with its FicheiroBancoValores lines).
''' </summary>
Partial Public Class BancosService

    ''' <summary>The banks by their code ("0035"): code and name.</summary>
    Public Function DaListaBancos() As Dictionary(Of String, String)
        Dim Lista As New Dictionary(Of String, String)
        Dim DS As DataSet = DB.Select(Bp_Banco.Columns.Codigo, Bp_Banco.Columns.Designacao).From(Bp_Banco.Schema).ExecuteDataSet()
        For Each R As DataRow In DS.Tables(0).Rows
            Dim Codigo As String = Trim(DataRows.Try(R, Bp_Banco.Columns.Codigo, ""))
            If Codigo <> "" AndAlso Not Lista.ContainsKey(Codigo) Then Lista.Add(Codigo, DataRows.Try(R, Bp_Banco.Columns.Designacao, ""))
        Next
        Return Lista
    End Function

    ''' <summary>The letters in an IBAN ("PT50..." has 2); a Portuguese account number has none after the country.</summary>
    Public Function GetTotalLetrasDoIBAN(ByVal IBAN As String) As Integer
        If IBAN Is Nothing Then Return 0
        Return IBAN.Count(Function(c) Char.IsLetter(c))
    End Function

    ''' <summary>
    ''' True when the text is a BIC/SWIFT code: 4 letters of the bank, 2 of the country, 2 letters or
    ''' digits of the place and, optionally, 3 of the branch ("CGDIPTPL", "BESCPTPLXXX"). Spaces
    ''' around it are ignored; an empty code is not valid.
    ''' </summary>
    Public Function CheckBicSwiftValido(ByVal BICSWIFT As String) As Boolean
        If BICSWIFT Is Nothing Then Return False
        Return Text.RegularExpressions.Regex.IsMatch(BICSWIFT.Trim().ToUpperInvariant(), "^[A-Z]{6}[A-Z0-9]{2}([A-Z0-9]{3})?$")
    End Function

    ''' <summary>The school's bank file of the month; 0 when it was not made.</summary>
    Public Function DaIDFicheiroBanco(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer) As Integer
        Dim DS As DataSet = DB.Select(FicheiroBanco.Columns.Pk_FicheiroBanco).From(FicheiroBanco.Schema) _
            .Where(FicheiroBanco.Columns.Fk_Escola).IsEqualTo(IDEscola) _
            .And(FicheiroBanco.Columns.Ano).IsEqualTo(Ano) _
            .And(FicheiroBanco.Columns.Mes).IsEqualTo(Mes) _
            .ExecuteDataSet()
        If DS.Tables(0).Rows.Count = 0 Then Return 0
        Return DataRows.Try(DS.Tables(0).Rows(0), FicheiroBanco.Columns.Pk_FicheiroBanco, 0)
    End Function

    ''' <summary>Deletes a bank file, its lines first, so that the next one is worked out again.</summary>
    Public Sub ApagaFicheiroBanco(ByVal IDFicheiroBanco As Integer, ByVal Utilizador As String)
        If IDFicheiroBanco = 0 Then Exit Sub
        FicheiroBancoValore.Delete(FicheiroBancoValore.Columns.Fk_FicheiroBanco, IDFicheiroBanco)
        FicheiroBanco.Delete(IDFicheiroBanco)
    End Sub

    ''' <summary>
    ''' Writes the school's bank reference, NIB and transfer date, read from the month's bank file
    ''' before ApagaFicheiroBanco, back onto the file CalculaValoresFicheiroBanco made again.
    ''' </summary>
    Public Sub RepoeDadosFicheiroBanco(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer, ByVal ReferenciaEscolaBanco As String, ByVal NIBEscola As String, ByVal DataTransferencia As Date, ByVal Utilizador As String)
        Dim FBNovo As New FicheiroBanco(DaIDFicheiroBanco(IDEscola, Ano, Mes))
        If FBNovo.IsNew Then Exit Sub
        FBNovo.ReferenciaEscolaBanco = ReferenciaEscolaBanco
        FBNovo.NIBEscola = NIBEscola
        FBNovo.DataTransferencia = DataTransferencia
        FBNovo.Save(Utilizador)
    End Sub

End Class
End Namespace
