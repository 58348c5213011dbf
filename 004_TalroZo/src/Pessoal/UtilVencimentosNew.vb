Imports InovarDal
Imports InovarDal.DALPESSOAL
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs

Namespace Pessoal
''' <summary>The payroll's newer helpers: the minimum wage, overtime hourly values, and the sheets' corrections.</summary>
Partial Public Class UtilVencimentosNew

    ''' <summary>
    ''' The national minimum monthly wage of a year (the official values: 485 euros from 2011, 505 from
    ''' October 2014, then 530, 557, 580, 600, 635, 665, 705, 760, 820, 870 and 920 in 2016 to 2026).
    ''' </summary>
    Public Function GetValorSalarioMinimoNacional(ByVal Ano As Integer) As Double
        Select Case Ano
            Case Is <= 2008 : Return 426
            Case 2009 : Return 450
            Case 2010 : Return 475
            Case 2011 To 2014 : Return 485
            Case 2015 : Return 505
            Case 2016 : Return 530
            Case 2017 : Return 557
            Case 2018 : Return 580
            Case 2019 : Return 600
            Case 2020 : Return 635
            Case 2021 : Return 665
            Case 2022 : Return 705
            Case 2023 : Return 760
            Case 2024 : Return 820
            Case 2025 : Return 870
            Case Else : Return 920
        End Select
    End Function

    ''' <summary>
    ''' The hourly value of teaching overtime: the monthly base pay times 12 over 52 weeks of the full-time
    ''' weekly hours (the public service's hourly pay, Law 35/2014, art. 155), rounded to cents.
    ''' </summary>
    Public Function GetValorHora_HorasExtras_Let(ByVal Docente1Ciclo As Boolean, ByVal VencimentoBase As Double, ByVal Ano As Integer, ByVal HorarioCompleto As Double) As Double
        If HorarioCompleto <= 0 Then Return 0
        Return GLOBAL_.UtilService.Arredonda(VencimentoBase * 12 / (52 * HorarioCompleto), 2)
    End Function

    ''' <summary>The hourly value of non-teaching overtime: the same rule on the person's weekly hours (the full-time ones when none).</summary>
    Public Function GetValorHora_HorasExtras_NaoLet(ByVal HorarioSemanal As Double, ByVal HorarioCompleto As Double, ByVal VencimentoBase As Double) As Double
        Dim N As Double = If(HorarioSemanal > 0, HorarioSemanal, HorarioCompleto)
        If N <= 0 Then Return 0
        Return GLOBAL_.UtilService.Arredonda(VencimentoBase * 12 / (52 * N), 2)
    End Function

    ''' <summary>
    ''' The allowances of the extra-processing payslips (VencimentosOperacoesExtra) that a sheet's rubric line
    ''' sums: their payslips' allowances of that rubric in the sheet's month and funding source.
    ''' </summary>
    Public Function GetValoresFolhaVencDescrRubrVencimentosExtra(ByVal PKFolhaVencDescrRubrica As Integer, ByVal Ano As Integer, ByVal NIFEscola As String) As List(Of DTOVencimentoAbono)
        Dim Linha As New FolhasVencimentosDescricaoRubrica(PKFolhaVencDescrRubrica)
        If Linha.IsNew Then Return New List(Of DTOVencimentoAbono)
        Dim Folha As New FolhasVencimento(New FolhasVencimentosDescricao(Linha.Fk_FolhaVencimentosDescricao).Fk_FolhaVencimentos)
        Dim VA As String = Tables.VencimentosAbono, V As String = Tables.Vencimento, OE As String = Tables.VencimentosOperacoesExtra
        Dim S As String = "SELECT " & VA & "." & VencimentosAbono.Columns.Pk_VencimentoAbono & " AS PK, " & VA & "." & VencimentosAbono.Columns.Fk_Vencimento & " AS FKV, " & VA & "." & VencimentosAbono.Columns.Valor & " AS Valor" &
                          " FROM " & VA & " INNER JOIN " & V & " ON " & V & "." & Vencimento.Columns.Pk_Vencimento & " = " & VA & "." & VencimentosAbono.Columns.Fk_Vencimento &
                          " INNER JOIN " & OE & " ON " & OE & "." & VencimentosOperacoesExtra.Columns.Fk_Vencimento & " = " & V & "." & Vencimento.Columns.Pk_Vencimento &
                          " WHERE (" & V & "." & Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (" & V & "." & Vencimento.Columns.Ano & " = @Ano) AND (" & V & "." & Vencimento.Columns.Mes & " = @Mes) AND (" &
                          V & "." & Vencimento.Columns.FonteFinanciamento & " = @FF) AND (" & VA & "." & VencimentosAbono.Columns.Fk_Abono & " = @FKRubrica)"
        Dim T As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, S, SQL.Parameter("IDEscola", Folha.Fk_Escola), SQL.Parameter("Ano", Folha.Ano), SQL.Parameter("Mes", Folha.Mes),
                                   SQL.Parameter("FF", CInt(Val(Folha.FonteFinanciamento))), SQL.Parameter("FKRubrica", Linha.Fk_Rubrica))
        Dim R As New TabelaRubrica(Linha.Fk_Rubrica)
        Return T.Rows.Cast(Of DataRow).Select(Function(x) New DTOVencimentoAbono(x.Try("PK", 0), x.Try("FKV", 0), Linha.Fk_Rubrica, R.CodigoInterno, R.Designacao, R.ClassificacaoEconomica, CInt(R.TipoAbono),
                                                                                R.Retroactivo, x.Try(Of Double)("Valor", 0), x.Try(Of Double)("Valor", 0), 0)).ToList()
    End Function

    ''' <summary>
    ''' Moves a negative activity value of an employer CGA sheet rubric onto the other rubrics of the same staff
    ''' kind that have a positive value in that activity (current first, then back pay), as far as they go;
    ''' the list keeps its rubrics (none added or removed), their totals follow.
    ''' </summary>
    Public Sub updateFolhasEntPatronalCGANegativa(ByVal Lista As List(Of DTOFolhaVencDescrRubricas), ByVal Rubrica As DTOFolhaVencDescrRubricas, ByVal FKRubrica As Integer,
                                                  ByVal Actividade As Integer, ByVal ValorNegativo As Double, ByVal Ano As Integer, ByVal NIFEscola As String)
        Dim Coluna As Integer = ColunaActividade(Actividade, Ano, NIFEscola)
        If Coluna < 0 OrElse ValorNegativo >= 0 Then Exit Sub
        Dim Falta As Double = -ValorNegativo
        For Each Outra In Lista.Where(Function(x) x IsNot Rubrica AndAlso x.Rubrica_Docente = Rubrica.Rubrica_Docente).OrderBy(Function(x) x.Rubrica_Retroactivo)
            If Falta <= 0 Then Exit For
            Dim Disponivel As Double = Valor(Outra, Coluna)
            If Disponivel <= 0 Then Continue For
            Dim Passa As Double = Math.Min(Disponivel, Falta)
            Acerta(Outra, Coluna, -Passa)
            Acerta(Rubrica, Coluna, Passa)
            Falta -= Passa
        Next
    End Sub

    Private Shared Function ColunaActividade(ByVal Actividade As Integer, ByVal Ano As Integer, ByVal NIFEscola As String) As Integer
        Select Case Actividade
            Case GLOBAL_.ActivService.GetAtiv_190(Ano) : Return 0
            Case GLOBAL_.ActivService.GetAtiv_191(Ano, NIFEscola), 191 : Return 1
            Case GLOBAL_.ActivService.GetAtiv_192(Ano, NIFEscola), 192 : Return 2
            Case GLOBAL_.ActivService.GetAtiv_197(Ano) : Return 3
            Case GLOBAL_.ActivService.GetAtiv_198(Ano) : Return 4
            Case GLOBAL_.ActivService.GetAtiv_199(Ano) : Return 5
            Case 957 : Return 6
            Case GLOBAL_.ActivService.GetAtiv_519(Ano) : Return 7
        End Select
        Return -1
    End Function

    Private Shared Function Valor(ByVal R As DTOFolhaVencDescrRubricas, ByVal Coluna As Integer) As Double
        Select Case Coluna
            Case 0 : Return R.Activ190_Valor
            Case 1 : Return R.Activ191_Valor
            Case 2 : Return R.Activ192_Valor
            Case 3 : Return R.Activ197_Valor
            Case 4 : Return R.Activ198_Valor
            Case 5 : Return R.Activ199_Valor
            Case 6 : Return R.Activ957_Valor
            Case Else : Return R.Activ519_Valor
        End Select
    End Function

    Private Shared Sub Acerta(ByVal R As DTOFolhaVencDescrRubricas, ByVal Coluna As Integer, ByVal Delta As Double)
        Select Case Coluna
            Case 0 : R.Activ190_Valor = GLOBAL_.UtilService.Arredonda(R.Activ190_Valor + Delta, 2)
            Case 1 : R.Activ191_Valor = GLOBAL_.UtilService.Arredonda(R.Activ191_Valor + Delta, 2)
            Case 2 : R.Activ192_Valor = GLOBAL_.UtilService.Arredonda(R.Activ192_Valor + Delta, 2)
            Case 3 : R.Activ197_Valor = GLOBAL_.UtilService.Arredonda(R.Activ197_Valor + Delta, 2)
            Case 4 : R.Activ198_Valor = GLOBAL_.UtilService.Arredonda(R.Activ198_Valor + Delta, 2)
            Case 5 : R.Activ199_Valor = GLOBAL_.UtilService.Arredonda(R.Activ199_Valor + Delta, 2)
            Case 6 : R.Activ957_Valor = GLOBAL_.UtilService.Arredonda(R.Activ957_Valor + Delta, 2)
            Case Else : R.Activ519_Valor = GLOBAL_.UtilService.Arredonda(R.Activ519_Valor + Delta, 2)
        End Select
        R.Valor_Total = GLOBAL_.UtilService.Arredonda(R.Valor_Total + Delta, 2)
    End Sub

End Class
End Namespace
