Imports InovarDal
Imports InovarDal.DALPESSOAL
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs

Namespace Pessoal
''' <summary>The staff records' data the payroll reads: deductions, numbers, IRS exemption.</summary>
Partial Public Class PessoalService

    ''' <summary>
    ''' The six deduction-type codes that GetListaPessoalDescontos_NaoNormais filters out; any code
    ''' not listed here is treated as a non-standard deduction.
    ''' </summary>
    Private Shared ReadOnly TiposDescontoNormais As Integer() = {3, 4, 5, 12, 33, 555}

    ''' <summary>The person's deductions other than the statutory ones (ADSE, CGA, IRS, Social Security, supplementary IRS).</summary>
    Public Function GetListaPessoalDescontos_NaoNormais(ByVal FKPessoal As Integer) As List(Of DTOPessoalDescontos)
        ' Loads the person's whole deduction list and keeps records whose Tipo_Desconto is not in
        ' TiposDescontoNormais. Example: records of types 4, 12 and 20 return only the type 20
        ' record; an empty list stays empty.
        Return DaListaPessoalDescontos(FKPessoal, True).Where(Function(d) Not TiposDescontoNormais.Contains(d.Tipo_Desconto)).ToList()
    End Function

    ''' <summary>The people exempt from IRS (key, name).</summary>
    Public Function GetListaPessoalIsentoIRS() As Dictionary(Of Integer, String)
        ' Only IsentoIRS = 1 is filtered, so deleted and inactive staff records are included.
        Dim T As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal,
                                   "SELECT " & InovarDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & InovarDal.DALPESSOAL.Pessoal.Columns.Nome & " FROM " & Tables.Pessoal &
                                   " WHERE (" & InovarDal.DALPESSOAL.Pessoal.Columns.IsentoIRS & " = 1)")
        Dim D As New Dictionary(Of Integer, String)
        For Each R As DataRow In T.Rows
            ' Assigning through the indexer overwrites a repeated key instead of throwing. A null
            ' key becomes 0 and a null name becomes an empty string.
            D(R.Try(InovarDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal, 0)) = R.Try(InovarDal.DALPESSOAL.Pessoal.Columns.Nome, "")
        Next
        Return D
    End Function

    ''' <summary>The person's beneficiary number of a deduction (Social Security 12, CGA 4, ADSE 3).</summary>
    Public Function DaNumeroSS_CGA_ADSE(ByVal FKPessoal As Integer, ByVal TipoDesconto As Integer) As String
        ' Passes the type code straight through; the number comes entirely from DescontosService.
        Return DescontosService.DaNumeroDescontoPessoal(FKPessoal, TipoDesconto)
    End Function

    ''' <summary>Whether another staff record (teacher or not as given) has the tax number: (found, its process number, its key).</summary>
    Public Function VerificaNIFJaExiste(ByVal NIF As String, ByVal Docente As String) As Tuple(Of Boolean, Integer, Integer)
        Dim N As Double
        ' A tax number that does not parse as a number after trimming, including an empty one,
        ' returns (False, 0, 0) without querying. Example: " 123 " is searched as 123.
        If Not Double.TryParse(Trim(NIF), N) Then Return Tuple.Create(False, 0, 0)
        ' TOP 1 has no ORDER BY, so when several records share the tax number and Docente value,
        ' which one is returned is not defined. Deleted records are not excluded.
        Dim T As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal,
                                   "SELECT TOP 1 " & InovarDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & InovarDal.DALPESSOAL.Pessoal.Columns.Numproc & " FROM " & Tables.Pessoal &
                                   " WHERE (" & InovarDal.DALPESSOAL.Pessoal.Columns.Cf & " = @NIF) AND (" & InovarDal.DALPESSOAL.Pessoal.Columns.Docente & " = @Docente)",
                                   SQL.Parameter("NIF", N), SQL.Parameter("Docente", Trim(Docente)))
        If T.Rows.Count = 0 Then Return Tuple.Create(False, 0, 0)
        ' A null process number or key in the found row comes back as 0, even though the flag is
        ' True.
        Return Tuple.Create(True, T.Rows(0).Try(InovarDal.DALPESSOAL.Pessoal.Columns.Numproc, 0), T.Rows(0).Try(InovarDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal, 0))
    End Function

    ''' <summary>Every person's Social Security deduction record (by the person's key).</summary>
    Public Function DevDcInformacaoDescontosSegSocialPessoal() As Dictionary(Of Integer, DTOPessoalDescontos)
        ' Lists each person with at least one type-12 deduction once; the record itself is loaded
        ' per person below.
        Dim T As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal,
                                   "SELECT DISTINCT " & Tables.PessoalDesconto & "." & PessoalDesconto.Columns.Fk_Pessoal & " AS FK FROM " & Tables.PessoalDesconto & " INNER JOIN " & Tables.Desconto & " ON " &
                                   Tables.Desconto & "." & Desconto.Columns.Pk_Desconto & " = " & Tables.PessoalDesconto & "." & PessoalDesconto.Columns.Fk_Desconto & " WHERE (" & Tables.Desconto & "." & Desconto.Columns.TipoDesconto & " = 12)")
        Dim D As New Dictionary(Of Integer, DTOPessoalDescontos)
        For Each R As DataRow In T.Rows
            Dim FK As Integer = R.Try("FK", 0)
            ' Runs one DaListaPessoalDescontos call per person and keeps the first type-12 record,
            ' so a person with several keeps only one.
            Dim SS As DTOPessoalDescontos = DaListaPessoalDescontos(FK, False).FirstOrDefault(Function(x) x.Tipo_Desconto = 12)
            ' A person whose loaded list has no type-12 record is left out of the dictionary.
            If SS IsNot Nothing Then D(FK) = SS
        Next
        Return D
    End Function

    ''' <summary>Every person's process number (by the person's key).</summary>
    Public Function DevDicNumerosProcessosPessoal() As Dictionary(Of Integer, Integer)
        ' Reads every staff record, with no Deleted or Activo filter.
        Dim T As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal,
                                   "SELECT " & InovarDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & InovarDal.DALPESSOAL.Pessoal.Columns.Numproc & " FROM " & Tables.Pessoal)
        ' A null process number maps to 0.
        Return T.Rows.Cast(Of DataRow).ToDictionary(Function(r) r.Try(InovarDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal, 0), Function(r) r.Try(InovarDal.DALPESSOAL.Pessoal.Columns.Numproc, 0))
    End Function

    ''' <summary>Every person's Social Security number (by the person's key), as the Social Security deduction records it.</summary>
    Public Function DevDcNumSegSocPessoal() As Dictionary(Of Integer, String)
        ' Grouping by person with MAX keeps one number per person even when several type-12
        ' records exist; the highest value wins.
        Dim T As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal,
                                   "SELECT " & Tables.PessoalDesconto & "." & PessoalDesconto.Columns.Fk_Pessoal & " AS FK, MAX(" & Tables.PessoalDesconto & "." & PessoalDesconto.Columns.NumBeneficiario & ") AS Numero FROM " &
                                   Tables.PessoalDesconto & " INNER JOIN " & Tables.Desconto & " ON " & Tables.Desconto & "." & Desconto.Columns.Pk_Desconto & " = " & Tables.PessoalDesconto & "." & PessoalDesconto.Columns.Fk_Desconto &
                                   " WHERE (" & Tables.Desconto & "." & Desconto.Columns.TipoDesconto & " = 12) GROUP BY " & Tables.PessoalDesconto & "." & PessoalDesconto.Columns.Fk_Pessoal)
        ' A null number becomes an empty string.
        Return T.Rows.Cast(Of DataRow).ToDictionary(Function(r) r.Try("FK", 0), Function(r) r.Try("Numero", ""))
    End Function

End Class
End Namespace
