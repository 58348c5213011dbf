' Reads and corrects pay-sheet records. It finds the newest creation date among a set of payment
' guides, and follows one rubric line up to its sheet key or into a description DTO. It also
' applies a correction amount to the TipoAbono 15 rubric line of a school's monthly sheet.
' UpdateValorFolhasEntidadeSS marks both records it saves with the literal "CORRIGIU SS FICHEIRO",
' and checkFolhaSSCorrigidaPeloFicheiroSS reads that same literal back, so the two must stay in
' step. The checkFolhaSSTemOutroMes_Adicional overloads look for SS sheets under month codes built
' by prefixing 2, 3 and 4 to the month number. Queries use the SubSonic query builder or raw SQL
' through SQL.Q and SQL.X with named parameters.
Imports InovarDal.DALPESSOAL
Imports InovarDal.SubSonicHelper
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Namespace Pessoal
Partial Public Class UtilVencimentosFolhas
    ''' <summary>
    ''' Descending order with the first row taken gives the latest CreatedOn among the given keys.
    ''' </summary>
    Function DaUltimaDataCriacaoGuiasVencimentos(LPKS As List(Of Integer)) As String
        ' Stays empty when no key matches or the newest CreatedOn is null, so callers get an empty
        ' string rather than Nothing.
        Dim SRet = ""
        Dim DTRes = DB.Select(GuiasVencimento.Columns.CreatedOn).From(GalmelioDal.DALPESSOAL.GuiasVencimento.Schema).Where(GuiasVencimento.Columns.Pk_GuiaVencimento).In(LPKS).OrderDesc(GuiasVencimento.Columns.CreatedOn).ExecuteDataSet()

        If DTRes.Tables(0).Rows.Count <> 0 Then
            If DTRes.Tables(0).Rows(0)(0) IsNot System.DBNull.Value Then
                ' The date value is assigned to a String, so the text comes from the runtime's
                ' default date-to-string conversion in the current culture, not from a fixed
                ' format.
                SRet = DTRes.Tables(0).Rows(0)(0)
            End If
        End If
        Return SRet
    End Function
    ''' <summary>
    ''' Follows two parent links: the rubric line gives its description, and the description gives
    ''' its sheet key. Each record is loaded by key through its generated constructor.
    ''' </summary>
    Function GetPKFolhaVencimento(IDFolhasVencimentosDescricaoRubricas As Integer) As Integer
        Dim FolhasVencimentosDescricaoRubrica = New FolhasVencimentosDescricaoRubrica(IDFolhasVencimentosDescricaoRubricas)
        Dim FolhasVencimentosDescricao = New FolhasVencimentosDescricao(FolhasVencimentosDescricaoRubrica.Fk_FolhaVencimentosDescricao)
        Return FolhasVencimentosDescricao.Fk_FolhaVencimentos
    End Function
    ''' <summary>
    ''' Builds the DTO for the description that owns the given rubric line. Its rubric list holds
    ''' only that line, because the inner query filters on the same rubric key and not on the
    ''' description. Returns Nothing when no description row is found.
    ''' </summary>
    Function GetDadosFolhasVencimentosDescricao(IDFolhasVencimentosDescricaoRubricas As Integer) As DALDTOs.DTOFolhaVencimentosDescricao
        Dim FolhasVencimentosDescricaoRubrica = New FolhasVencimentosDescricaoRubrica(IDFolhasVencimentosDescricaoRubricas)
        Dim DTOFolhaVencimentosDescricao As DALDTOs.DTOFolhaVencimentosDescricao = Nothing
        ' Filtering on the description's primary key yields one row or none, so the loop below
        ' sets the result at most once.
        Dim DT = DB.Select().From(FolhasVencimentosDescricao.Schema).Where(FolhasVencimentosDescricao.Columns.Pk_FolhasVencimentosDescricao).
            IsEqualTo(FolhasVencimentosDescricaoRubrica.Fk_FolhaVencimentosDescricao).ExecuteDataSet

        For Each R As DataRow In DT.Tables(0).Rows
            Dim ListDTO As New List(Of DALDTOs.DTOFolhaVencDescrRubricas)
            ' The inner join to TabelaRubrica supplies Designacao, Abreviatura, Docente and
            ' Retroactivo. A line whose rubric is absent from TabelaRubrica is dropped. The
            ' OrderAsc clauses only matter if the filter returns several rows.
            Dim DTsFiltradas = DB.Select(FolhasVencimentosDescricaoRubrica.Columns.Pk_FolhasVencimentosDescricaoRubricas,
                                         FolhasVencimentosDescricaoRubrica.Columns.Fk_Rubrica,
                                         FolhasVencimentosDescricaoRubrica.Columns.Descricao,
                                         FolhasVencimentosDescricaoRubrica.Columns.Activ190Valor,
                                         FolhasVencimentosDescricaoRubrica.Columns.Activ191Valor,
                                         FolhasVencimentosDescricaoRubrica.Columns.Activ192Valor,
                                         FolhasVencimentosDescricaoRubrica.Columns.Activ197Valor,
                                         FolhasVencimentosDescricaoRubrica.Columns.Activ198Valor,
                                         FolhasVencimentosDescricaoRubrica.Columns.Activ199Valor,
                                         FolhasVencimentosDescricaoRubrica.Columns.Activ957Valor,
                                         FolhasVencimentosDescricaoRubrica.Columns.Activ519Valor,
                                         TabelaRubrica.Columns.Designacao,
                                         TabelaRubrica.Columns.Abreviatura,
                                         TabelaRubrica.Columns.Docente,
                                         TabelaRubrica.Columns.Retroactivo).
                From(FolhasVencimentosDescricaoRubrica.Schema).
                InnerJoin(TabelaRubrica.Pk_TabelaRubricaColumn, FolhasVencimentosDescricaoRubrica.Fk_RubricaColumn).
                Where(FolhasVencimentosDescricaoRubrica.Columns.Pk_FolhasVencimentosDescricaoRubricas).IsEqualTo(IDFolhasVencimentosDescricaoRubricas).
                OrderAsc(TabelaRubrica.Columns.Entidade).OrderAsc(TabelaRubrica.Columns.ClassificacaoEconomica).
                ExecuteDataSet
            For Each r1 As DataRow In DTsFiltradas.Tables(0).Rows
                ' Docente and Retroactivo go through CBool without a DBNull check, so these
                ' columns must be filled in TabelaRubrica.
                Dim D = CBool(r1("Docente"))
                Dim Re = CBool(r1("Retroactivo"))
                ' Total is the sum of the eight activity columns, each read with 0.0 as default,
                ' then passed to Arredonda with 2 decimals. For example, 100.5 and 20.25 with the
                ' rest at 0 give 120.75.
                Dim Total As Double = TalroZo.GLOBAL_.UtilService.Arredonda(MilaLia.Core.Extensions.Data.DataRows.Try(Of Double)(r1, "Activ190Valor", 0.0) +
                                                     MilaLia.Core.Extensions.Data.DataRows.Try(Of Double)(r1, "Activ191Valor", 0.0) +
                                                     MilaLia.Core.Extensions.Data.DataRows.Try(Of Double)(r1, "Activ192Valor", 0.0) +
                                                     MilaLia.Core.Extensions.Data.DataRows.Try(Of Double)(r1, "Activ197Valor", 0.0) +
                                                     MilaLia.Core.Extensions.Data.DataRows.Try(Of Double)(r1, "Activ198Valor", 0.0) +
                                                     MilaLia.Core.Extensions.Data.DataRows.Try(Of Double)(r1, "Activ199Valor", 0.0) +
                                                     MilaLia.Core.Extensions.Data.DataRows.Try(Of Double)(r1, "Activ957Valor", 0.0) +
                                                     MilaLia.Core.Extensions.Data.DataRows.Try(Of Double)(r1, "Activ519Valor", 0.0), 2)
                ' Abreviatura is the one optional text column handled here; it stays an empty
                ' string when null.
                Dim Abreviatura = ""
                If r1("Abreviatura") IsNot System.DBNull.Value Then
                    Abreviatura = r1("Abreviatura")
                End If
                ' Argument order matters. Seven values go first in the order 190, 191, 192, 197,
                ' 198, 199, 957, then Total, and Activ519Valor comes last, after Total.
                ListDTO.Add(
                    New DALDTOs.DTOFolhaVencDescrRubricas(r1("Pk_FolhasVencimentosDescricaoRubricas"), CInt(r1("FK_Rubrica")), CStr(r1("Descricao")), CStr(r1("Designacao")), Abreviatura, D, Re,
                        MilaLia.Core.Extensions.Data.DataRows.Try(Of Double)(r1, "Activ190Valor", 0.0), MilaLia.Core.Extensions.Data.DataRows.Try(Of Double)(r1, "Activ191Valor", 0.0), MilaLia.Core.Extensions.Data.DataRows.Try(Of Double)(r1, "Activ192Valor", 0.0), MilaLia.Core.Extensions.Data.DataRows.Try(Of Double)(r1, "Activ197Valor", 0.0), MilaLia.Core.Extensions.Data.DataRows.Try(Of Double)(r1, "Activ198Valor", 0.0), MilaLia.Core.Extensions.Data.DataRows.Try(Of Double)(r1, "Activ199Valor", 0.0),
                        MilaLia.Core.Extensions.Data.DataRows.Try(Of Double)(r1, "Activ957Valor", 0.0),
                Total, MilaLia.Core.Extensions.Data.DataRows.Try(Of Double)(r1, "Activ519Valor", 0.0)))


            Next
            ' Empty string when there is no payment date. Otherwise the text is parsed by
            ' CDateMinha and formatted with To_ddmmyyyy_ZeroPadded.
            Dim DataPagamento = ""
            If R("DataPagamento") IsNot System.DBNull.Value Then
                DataPagamento = TalroZo.GLOBAL_.UtilService.CDateMinha(CStr(R("DataPagamento"))).To_ddmmyyyy_ZeroPadded
            End If
            ' The other columns are passed as raw row objects and converted to the DTO
            ' constructor's parameter types. RegistoCriadoManual defaults to False.
            DTOFolhaVencimentosDescricao = New DALDTOs.DTOFolhaVencimentosDescricao(R("PK_FolhasVencimentosDescricao"),
                                                                         R("FK_Vinculo"),
                                                                         R("Descricao"),
                                                                         R("EntidadePatronalADSE"),
                                                                         R("EntidadePatronalCGA"),
                                                                         R("EntidadePatronalSS"),
                                                                         R("NumeroFolha"),
                                                                         R("ValorFolha"),
                                                                         DataPagamento, ListDTO, MilaLia.Core.Extensions.Data.DataRows.Try(Of Boolean)(R, "RegistoCriadoManual", False))
        Next

        Return DTOFolhaVencimentosDescricao
    End Function
    ''' <summary>
    ''' Adds ValorAcerto to one rubric line with TipoAbono 15 on the school's sheet for Ano, Mes and
    ''' FF, and to its description's ValorFolha. Both records are then saved with the marker
    ''' "CORRIGIU SS FICHEIRO".
    ''' </summary>
    Sub UpdateValorFolhasEntidadeSS(IDEscola As Integer, Ano As Integer, Mes As Integer, ValorAcerto As Double, FF As Integer)
        ' True from November 2017 onward. For Ano 2017 with Mes 10, the date is 1 Oct 2017, before
        ' 25 Oct, so the flag stays false; Mes 11 gives true. Only these sheets spread the
        ' correction across items; earlier sheets put it on Activ192Valor.
        Dim FolhaAposFicheiro As Boolean = False
        If Ano >= 2018 Then
            FolhaAposFicheiro = True
        Else
            ' Reached only when Ano is below 2018; a Mes outside 1 to 12 makes the DateTime
            ' constructor throw here.
            If New DateTime(Ano, Mes, 1).Date >= New Date(2017, 10, 25).Date Then
                FolhaAposFicheiro = True
            End If
        End If

        ' Only descriptions with ValorFolha above 0 are candidates. The joins reach
        ' FolhasVencimento so school, year, month and funding source can be filtered.
        Dim DT = DB.Select(FolhasVencimentosDescricao.Columns.Pk_FolhasVencimentosDescricao,
                        FolhasVencimentosDescricao.Columns.ValorFolha,
                                             FolhasVencimentosDescricaoRubrica.Columns.Activ190Valor,
                                             FolhasVencimentosDescricaoRubrica.Columns.Activ191Valor,
                                             FolhasVencimentosDescricaoRubrica.Columns.Activ192Valor,
                                             FolhasVencimentosDescricaoRubrica.Columns.Activ197Valor,
                                            FolhasVencimentosDescricaoRubrica.Columns.Activ198Valor,
                                            FolhasVencimentosDescricaoRubrica.Columns.Activ199Valor,
                                             FolhasVencimentosDescricaoRubrica.Columns.Activ957Valor,
                                             FolhasVencimentosDescricaoRubrica.Columns.Activ519Valor,
                                             FolhasVencimentosDescricaoRubrica.Columns.Pk_FolhasVencimentosDescricaoRubricas).
                                             From(FolhasVencimentosDescricaoRubrica.Schema).
                               InnerJoin(TabelaRubrica.Pk_TabelaRubricaColumn, FolhasVencimentosDescricaoRubrica.Fk_RubricaColumn).
                               InnerJoin(FolhasVencimentosDescricao.Pk_FolhasVencimentosDescricaoColumn, FolhasVencimentosDescricaoRubrica.Fk_FolhaVencimentosDescricaoColumn).
                               InnerJoin(FolhasVencimento.Pk_FolhasVencimentosColumn, FolhasVencimentosDescricao.Fk_FolhaVencimentosColumn).
               Where(FolhasVencimento.Columns.Fk_Escola).IsEqualTo(IDEscola).
                        And(FolhasVencimento.Columns.Ano).IsEqualTo(Ano).
                   And(FolhasVencimento.Columns.Mes).IsEqualTo(Mes).
                     And(FolhasVencimento.Columns.FonteFinanciamento).IsEqualTo(FF).
                  And(TabelaRubrica.Columns.TipoAbono).IsEqualTo(15).And(FolhasVencimentosDescricao.Columns.ValorFolha).IsGreaterThan(0).ExecuteDataSet

        ' One row at most is changed: the first whose keys are both set, since the loop exits
        ' after handling it. The query sets no order, so which row that is follows the database's
        ' return order.
        For Each R As DataRow In DT.Tables(0).Rows
            Dim PkFolhaDescricao As Integer = 0
            Dim PkFolhaDescricaoRubrica As Integer = 0
            If R("Pk_FolhasVencimentosDescricao") IsNot System.DBNull.Value Then
                PkFolhaDescricao = R("Pk_FolhasVencimentosDescricao")
            End If
            If R("Pk_FolhasVencimentosDescricaoRubricas") IsNot System.DBNull.Value Then
                PkFolhaDescricaoRubrica = R("Pk_FolhasVencimentosDescricaoRubricas")
            End If
            Dim Activ190Valor As Double = MilaLia.Core.Extensions.Data.DataRows.Try(Of Double)(R, "Activ190Valor", 0.0)
            Dim Activ191Valor As Double = MilaLia.Core.Extensions.Data.DataRows.Try(Of Double)(R, "Activ191Valor", 0.0)
            Dim Activ192Valor As Double = MilaLia.Core.Extensions.Data.DataRows.Try(Of Double)(R, "Activ192Valor", 0.0)
            Dim Activ197Valor As Double = MilaLia.Core.Extensions.Data.DataRows.Try(Of Double)(R, "Activ197Valor", 0.0)
            Dim Activ198Valor As Double = MilaLia.Core.Extensions.Data.DataRows.Try(Of Double)(R, "Activ198Valor", 0.0)
            Dim Activ199Valor As Double = MilaLia.Core.Extensions.Data.DataRows.Try(Of Double)(R, "Activ199Valor", 0.0)
            Dim Activ957Valor As Double = MilaLia.Core.Extensions.Data.DataRows.Try(Of Double)(R, "Activ957Valor", 0.0)
            Dim Activ519Valor As Double = MilaLia.Core.Extensions.Data.DataRows.Try(Of Double)(R, "Activ519Valor", 0.0)
            Dim ValorFolha As Double = MilaLia.Core.Extensions.Data.DataRows.Try(Of Double)(R, "ValorFolha", 0.0)
            ' Rows missing either key are skipped before anything is written, which lets the next
            ' row be used instead.
            If PkFolhaDescricao = 0 Or PkFolhaDescricaoRubrica = 0 Then
                Continue For
            End If
            ' The sheet total takes the full correction; when no item below can take it, Activ192Valor
            ' does, as before the cutoff, so the total and the items agree.
            ValorFolha = ValorFolha + ValorAcerto
            ' A negative correction goes to the first item, in fixed order, that is positive and
            ' stays at or above zero after the subtraction.
            If ValorAcerto < 0.0 Then
                If FolhaAposFicheiro Then
                    'Se o valor a acertar vier negativo, tira ao valor da primeira rubrica com valor. Ordem: Activ190Valor, Activ191Valor, Activ192Valor, Activ197Valor, Activ198Valor, Activ199Valor            
                    If Activ190Valor > 0.0 AndAlso (Activ190Valor + ValorAcerto) >= 0.0 Then
                        Activ190Valor = Activ190Valor + ValorAcerto
                    ElseIf Activ191Valor > 0.0 AndAlso (Activ191Valor + ValorAcerto) >= 0.0 Then
                        Activ191Valor = Activ191Valor + ValorAcerto
                    ElseIf Activ192Valor > 0.0 AndAlso (Activ192Valor + ValorAcerto) >= 0.0 Then
                        Activ192Valor = Activ192Valor + ValorAcerto
                    ElseIf Activ197Valor > 0.0 AndAlso (Activ197Valor + ValorAcerto) >= 0.0 Then
                        Activ197Valor = Activ197Valor + ValorAcerto
                    ElseIf Activ198Valor > 0.0 AndAlso (Activ198Valor + ValorAcerto) >= 0.0 Then
                        Activ198Valor = Activ198Valor + ValorAcerto
                    ElseIf Activ199Valor > 0.0 AndAlso (Activ199Valor + ValorAcerto) >= 0.0 Then
                        Activ199Valor = Activ199Valor + ValorAcerto
                    ElseIf Activ957Valor > 0.0 AndAlso (Activ957Valor + ValorAcerto) >= 0.0 Then
                        Activ957Valor = Activ957Valor + ValorAcerto
                    ElseIf Activ519Valor > 0.0 AndAlso (Activ519Valor + ValorAcerto) >= 0.0 Then
                        Activ519Valor = Activ519Valor + ValorAcerto
                    Else
                        ' No single item can absorb the reduction, so Activ192Valor takes all of
                        ' it and may go below zero.
                        Activ192Valor = Activ192Valor + ValorAcerto
                    End If

                Else
                    ' Before the cutoff the whole correction always lands on Activ192Valor.
                    Activ192Valor = Activ192Valor + ValorAcerto
                End If

            Else
                ' A positive or zero correction goes to the first item whose value exceeds it.
                ' Example: correction 3 with 190 = 2 and 191 = 10 skips 190 and makes 191 = 13. A
                ' zero correction lands on the first positive item and changes nothing.
                If FolhaAposFicheiro Then
                    If Activ190Valor > ValorAcerto Then
                        Activ190Valor = Activ190Valor + ValorAcerto
                    ElseIf Activ191Valor > ValorAcerto Then
                        Activ191Valor = Activ191Valor + ValorAcerto
                    ElseIf Activ192Valor > ValorAcerto Then
                        Activ192Valor = Activ192Valor + ValorAcerto
                    ElseIf Activ197Valor > ValorAcerto Then
                        Activ197Valor = Activ197Valor + ValorAcerto
                    ElseIf Activ198Valor > ValorAcerto Then
                        Activ198Valor = Activ198Valor + ValorAcerto
                    ElseIf Activ199Valor > ValorAcerto Then
                        Activ199Valor = Activ199Valor + ValorAcerto
                    ElseIf Activ957Valor > ValorAcerto Then
                        Activ957Valor = Activ957Valor + ValorAcerto
                    ElseIf Activ519Valor > ValorAcerto Then
                        Activ519Valor = Activ519Valor + ValorAcerto
                    Else
                        ' When no item exceeds the correction, Activ192Valor receives it.
                        Activ192Valor = Activ192Valor + ValorAcerto
                    End If
                Else
                    Activ192Valor = Activ192Valor + ValorAcerto

                End If
            End If



            ' IsNew false means the row was found by key. When it is not found, the sheet update
            ' is skipped but the rubric line below is still handled.
            Dim FDescricao = New FolhasVencimentosDescricao(PkFolhaDescricao)
            If FDescricao.IsNew = False Then
                FDescricao.ValorFolha = TalroZo.GLOBAL_.UtilService.Arredonda(ValorFolha, 2)
                ' Save receives the marker, and the raw UPDATE also writes it into CreatedBy.
                ' checkFolhaSSCorrigidaPeloFicheiroSS matches on either column.
                FDescricao.Save("CORRIGIU SS FICHEIRO")
                Dim StrSql = "UPDATE FolhasVencimentosDescricao SET CreatedBy = 'CORRIGIU SS FICHEIRO' WHERE (PK_FolhasVencimentosDescricao = @PKFolhaDescricao)"
                ' Runs on the Pessoal connection, with the key passed as the @PKFolhaDescricao
                ' parameter.
                SQL.X(ConnString.SubsonicProviderHelpers.Pessoal, StrSql, SQL.Parameter("PKFolhaDescricao", PkFolhaDescricao))

            End If

            ' All eight items are rounded and written back, including the ones the correction did
            ' not touch.
            Dim FDescricaoRubrica = New FolhasVencimentosDescricaoRubrica(PkFolhaDescricaoRubrica)
            If FDescricaoRubrica.IsNew = False Then
                FDescricaoRubrica.Activ190Valor = TalroZo.GLOBAL_.UtilService.Arredonda(Activ190Valor, 2)
                FDescricaoRubrica.Activ191Valor = TalroZo.GLOBAL_.UtilService.Arredonda(Activ191Valor, 2)
                FDescricaoRubrica.Activ192Valor = TalroZo.GLOBAL_.UtilService.Arredonda(Activ192Valor, 2)
                FDescricaoRubrica.Activ197Valor = TalroZo.GLOBAL_.UtilService.Arredonda(Activ197Valor, 2)
                FDescricaoRubrica.Activ198Valor = TalroZo.GLOBAL_.UtilService.Arredonda(Activ198Valor, 2)
                FDescricaoRubrica.Activ199Valor = TalroZo.GLOBAL_.UtilService.Arredonda(Activ199Valor, 2)
                FDescricaoRubrica.Activ957Valor = TalroZo.GLOBAL_.UtilService.Arredonda(Activ957Valor, 2)
                FDescricaoRubrica.Activ519Valor = TalroZo.GLOBAL_.UtilService.Arredonda(Activ519Valor, 2)
                FDescricaoRubrica.Save("CORRIGIU SS FICHEIRO")
            End If
            ' Leaves after the first row that passed the key check, whether or not its records
            ' were found.
            Exit For
        Next


    End Sub
    ''' <summary>
    ''' True when the description carries the marker written by UpdateValorFolhasEntidadeSS in
    ''' CreatedBy or ModifiedBy. The comparison is an exact string match.
    ''' </summary>
    Function checkFolhaSSCorrigidaPeloFicheiroSS(PKFolhaDescricao As Integer) As Boolean
        Dim InsertFDesc = New FolhasVencimentosDescricao(PKFolhaDescricao)
        If InsertFDesc.CreatedBy = "CORRIGIU SS FICHEIRO" OrElse InsertFDesc.ModifiedBy = "CORRIGIU SS FICHEIRO" Then
            Return True
        End If

        Return False
    End Function
    ''' <summary>
    ''' True only when both queries find rows. The first needs another description, not
    ''' PKFolhaDescricao, in the same year with a nonzero EntidadePatronalSS under a derived month
    ''' code. The second needs an SS file value row for that year under the same codes.
    ''' </summary>
    Function checkFolhaSSTemOutroMes_Adicional(PKFolhaDescricao As Integer, Ano As Integer, Mes As Integer) As Boolean

        ' A Mes above 12 is answered false without querying.
        If Mes > 12 Then
            Return False
        End If
        ' Codes come from prefixing 2, 3 and 4 to the month digits: Mes 3 gives 23, 33, 43, and
        ' Mes 11 gives 211, 311, 411. Mes itself is not included, unlike the other overload.
        Dim Meses = {CInt("2" & Mes), CInt("3" & Mes), CInt("4" & Mes)}.ToList
        Dim StrSql = "SELECT " & FolhasVencimentosDescricao.Pk_FolhasVencimentosDescricaoColumn.QualifiedName & " "
        StrSql = StrSql & "FROM " & Tables.FolhasVencimento & " INNER JOIN "
        StrSql = StrSql & Tables.FolhasVencimentosDescricao & " ON " & FolhasVencimento.Pk_FolhasVencimentosColumn.QualifiedName & " = " & FolhasVencimentosDescricao.Fk_FolhaVencimentosColumn.QualifiedName & " "
        ' Month codes are written into the SQL text through BuildIN as integers, while Ano and the
        ' key go in as parameters.
        StrSql = StrSql & "WHERE (" & FolhasVencimento.AnoColumn.QualifiedName & " = @Ano) AND (" & FolhasVencimento.MesColumn.QualifiedName & " IN " & GLOBAL_.UtilService.BuildIN(Meses, "") & ") AND (" & FolhasVencimentosDescricao.Pk_FolhasVencimentosDescricaoColumn.QualifiedName & " <> @PKFolhaDescricao) AND "
        ' ISNULL(...,0) <> 0 treats a null SS employer value like zero, so such descriptions are
        ' not counted.
        StrSql = StrSql & " (ISNULL(" & FolhasVencimentosDescricao.EntidadePatronalSSColumn.QualifiedName & ",0) <> 0) "
        StrSql = StrSql & "GROUP BY " & FolhasVencimentosDescricao.Pk_FolhasVencimentosDescricaoColumn.QualifiedName & " "
        Dim DT = SQL.Q(ConnString.SubsonicProviderHelpers.Pessoal, StrSql, SQL.Parameter("Ano", Ano), SQL.Parameter("PKFolhaDescricao", PKFolhaDescricao))
        ' With no other sheet found, the file query is skipped.
        If DT.Rows.Count = 0 Then
            Return False
        End If
        'Mesma coisa teste ao ficheiro
        StrSql = "SELECT " & FicheiroSSValore.Pk_FicheiroSSValorColumn.QualifiedName & " "
        StrSql = StrSql & "FROM " & Tables.Ficheiross & " INNER JOIN "
        StrSql = StrSql & Tables.FicheiroSSValore & " ON " & Ficheiross.Pk_FicheiroSSColumn.QualifiedName & " = " & FicheiroSSValore.Fk_FicheiroSSColumn.QualifiedName & " "
        ' The file query filters only on year and month codes, not on school or description.
        StrSql = StrSql & "WHERE (" & Ficheiross.AnoColumn.QualifiedName & " = @Ano) AND (" & Ficheiross.MesColumn.QualifiedName & " IN " & GLOBAL_.UtilService.BuildIN(Meses, "") & ") "
        StrSql = StrSql & "GROUP BY " & FicheiroSSValore.Pk_FicheiroSSValorColumn.QualifiedName & " "
        DT = SQL.Q(ConnString.SubsonicProviderHelpers.Pessoal, StrSql, SQL.Parameter("Ano", Ano))
        If DT.Rows.Count > 0 Then
            Return True
        End If
        Return False

    End Function
    ''' <summary>
    ''' Reports whether SS sheets exist under more than one distinct month among Mes and its three
    ''' derived codes for the year. For Mes 5 it checks 5, 25, 35 and 45. Sheets under 5 and 25 give
    ''' two groups and true; sheets only under 5 give false.
    ''' </summary>
    Function checkFolhaSSTemOutroMes_Adicional(Ano As Integer, Mes As Integer) As Boolean
        If Mes > 12 Then
            Return False
        End If
        Dim Meses = {Mes, CInt("2" & Mes), CInt("3" & Mes), CInt("4" & Mes)}.ToList
        Dim StrSql = "SELECT " & FolhasVencimento.MesColumn.QualifiedName & " "
        StrSql = StrSql & "FROM " & Tables.FolhasVencimento & " INNER JOIN "
        StrSql = StrSql & Tables.FolhasVencimentosDescricao & " ON " & FolhasVencimento.Pk_FolhasVencimentosColumn.QualifiedName & " = " & FolhasVencimentosDescricao.Fk_FolhaVencimentosColumn.QualifiedName & " "
        StrSql = StrSql & "WHERE (" & FolhasVencimento.AnoColumn.QualifiedName & " = @Ano) AND (" & FolhasVencimento.MesColumn.QualifiedName & " IN " & GLOBAL_.UtilService.BuildIN(Meses, "") & ") AND "
        StrSql = StrSql & " (ISNULL(" & FolhasVencimentosDescricao.EntidadePatronalSSColumn.QualifiedName & ",0) <> 0) "
        ' Grouping by month makes each result row one distinct month, so the count measures
        ' months, not descriptions.
        StrSql = StrSql & "GROUP BY " & FolhasVencimento.MesColumn.QualifiedName & " "
        Dim DT = SQL.Q(ConnString.SubsonicProviderHelpers.Pessoal, StrSql, SQL.Parameter("Ano", Ano))
        Return DT.Rows.Count > 1
    End Function
End Class
End Namespace
