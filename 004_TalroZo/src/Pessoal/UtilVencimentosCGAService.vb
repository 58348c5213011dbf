' Builds the CGA file DTO for one school, year and month. It looks up the stored file first. When
' none exists and the month is not locked, it calculates the lines and saves them, so a freshly
' created file can be read back the same way as an existing one. It then reads every saved value
' row of that file, joined to the staff record, the situation code and the salary record. Each row
' becomes a line DTO whose funding-source label depends on which of the 111, 123 and 242 amount
' groups hold nonzero amounts. The lines are returned together with the file ID, school, year and
' month.
Imports System.ComponentModel.DataAnnotations
Imports System.Security.Cryptography

Imports InovarDal.DALPESSOAL
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Utils.CGA
Imports MilaLia.Core.Utils.CGA.NET
Imports TalroZo.DALDTOs
Imports TalroZo.GLOBAL_
Imports SubSonic

Namespace Pessoal
    Partial Public Class UtilVencimentosCGAService

        ''' <summary>
        ''' Returns a DTO even when no file exists and none could be created; its ID is then 0. The
        ''' Angola flag is used only by the calculation step, and LogUtilizadorIP only by the save
        ''' step.
        ''' </summary>
        Public Function DaFicheiroCGA(IDEscola As Integer, Ano As Integer, Mes As Integer, MesBloqueado As Boolean, LogUtilizadorIP As String, Angola As Boolean) As DTOFicheiroCGA
            Dim FF As DTOFicheiroCGA = Nothing
            Dim LinhasFichCGA As New List(Of DTOLinhaFicheiroCGA)

            ' An ID of 0 is treated as "no stored file" for this school, year and month.
            Dim IDFicheiroCGA As Integer = DaIDFicheiroCGA(IDEscola, Ano, Mes)

            ' A file is created only while the month is unlocked. For a locked month with no file,
            ' nothing is calculated, the ID stays 0, and the query below runs with 0 as the file
            ' key.
            If IDFicheiroCGA = 0 And MesBloqueado = False Then
                Dim NovasLinhasFicheiroCGA As List(Of DTOLinhaFicheiroCGA) = CalculaValoresFicheiroCGA(IDEscola, Ano, Mes, 0, Angola)
                ' The file is saved only when the calculation produced at least one line. An empty
                ' result leaves the ID at 0, so nothing is persisted for that month.
                If NovasLinhasFicheiroCGA.Count > 0 Then IDFicheiroCGA = GravaFicheiroCGA(0, IDEscola, Ano, Mes, NovasLinhasFicheiroCGA, LogUtilizadorIP)

            End If

            ' The inner join to the staff table drops any value row without a matching staff
            ' record. The situation-code and salary joins are left outer joins, so their columns
            ' can be null and are checked per row below. The three ascending orderings group lines
            ' by beneficiary name, then situation code, then effect date.
            Dim Ds As DataSet = DB.Select(FicheiroCGAValore.Columns.Pk_FicheiroCGAValor,
                                          FicheiroCGAValore.Columns.Fk_Vencimento,
                                          FicheiroCGAValore.Columns.Fk_Pessoal,
                                          GalmelioDal.DALPESSOAL.Pessoal.Columns.Numproc,
                                          FicheiroCGAValore.Columns.NomeBeneficiario,
                                          FicheiroCGAValore.Columns.NumeroCGA,
                                          FicheiroCGAValore.Columns.CodigoSituacao,
                                          CodigosSituacaoCGA.Columns.Pk_CodigoSituacaoCGA,
                                          CodigosSituacaoCGA.Columns.Designacao,
                                          FicheiroCGAValore.Columns.DataEfeito,
                                          FicheiroCGAValore.Columns.Movimento,
                                          FicheiroCGAValore.Columns.NumeroDias,
                                          FicheiroCGAValore.Columns.HorarioParcial,
                                          FicheiroCGAValore.Columns.HorarioCompleto,
                                          FicheiroCGAValore.Columns.CategoriaProfissional,
                                          FicheiroCGAValore.Columns.Remuneracao111Valor,
                                          FicheiroCGAValore.Columns.Quota111Valor,
                                          FicheiroCGAValore.Columns.Contribuicao111Valor,
                                          FicheiroCGAValore.Columns.Remuneracao242Valor,
                                          FicheiroCGAValore.Columns.Quota242Valor,
                                          FicheiroCGAValore.Columns.Contribuicao242Valor,
                                          FicheiroCGAValore.Columns.Remuneracao,
                                          FicheiroCGAValore.Columns.Quota,
                                          FicheiroCGAValore.Columns.Contribuicao,
                                          FicheiroCGAValore.Columns.TaxaFuncionario,
                                          FicheiroCGAValore.Columns.TaxaEntidade,
                                          FicheiroCGAValore.Columns.RegistoManual,
                                          FicheiroCGAValore.Columns.AlteracaoManual,
                                          Vencimento.Columns.FonteFinanciamento,
                                          FicheiroCGAValore.Columns.Remuneracao123Valor,
                                          FicheiroCGAValore.Columns.Quota123Valor,
                                          FicheiroCGAValore.Columns.Contribuicao123Valor) _
                                    .From(FicheiroCGAValore.Schema) _
                                    .InnerJoin(GalmelioDal.DALPESSOAL.Pessoal.Pk_PessoalColumn,
                                               FicheiroCGAValore.Fk_PessoalColumn) _
                                    .LeftOuterJoin(CodigosSituacaoCGA.CodigoColumn,
                                                   FicheiroCGAValore.CodigoSituacaoColumn) _
                                    .LeftOuterJoin(Vencimento.Pk_VencimentoColumn,
                                                   FicheiroCGAValore.Fk_VencimentoColumn) _
                                    .Where(FicheiroCGAValore.Columns.Fk_FicheiroCGA).IsEqualTo(IDFicheiroCGA) _
                                    .OrderAsc(FicheiroCGAValore.Columns.NomeBeneficiario) _
                                    .OrderAsc(FicheiroCGAValore.Columns.CodigoSituacao) _
                                    .OrderAsc(FicheiroCGAValore.Columns.DataEfeito) _
                                    .ExecuteDataSet

            ' One line DTO is added per row, and the query order is kept in the returned list.
            For Each Row As DataRow In Ds.Tables(0).Rows
                ' These defaults remain when the left join found no situation code: the key stays
                ' 0 and the designation stays empty.
                Dim CodigoSituacaoCGA As Integer = 0
                Dim DesignacaoSituacaoCGA As String = ""
                Dim DataEfeito As String = ""
                Dim tmpFF As String = ""

                If Row("PK_CodigoSituacaoCGA") IsNot DBNull.Value Then CodigoSituacaoCGA = CInt(Row("PK_CodigoSituacaoCGA"))
                If Row("Designacao") IsNot DBNull.Value Then DesignacaoSituacaoCGA = CStr(Row("Designacao"))

                ' A null effect date becomes an empty string. Otherwise it is formatted as a
                ' zero-padded day, month and four-digit year; the 1900 date is only the fallback
                ' handed to DataRows.Try.
                If Row("DataEfeito") IsNot DBNull.Value Then DataEfeito = DataRows.Try(Of Date)(Row, "DataEfeito", New Date(1900, 1, 1)).To_ddmmyyyy_ZeroPadded()

                ' If any one of the three 111 amounts is nonzero, the label starts with the 111
                ' funding source for the year.
                If (CDbl(Row("Remuneracao111Valor")) <> 0 Or CDbl(Row("Quota111Valor")) <> 0 Or CDbl(Row("Contribuicao111Valor")) <> 0) Then
                    tmpFF = FFService.GetFF_111(Ano, "")
                End If

                ' The 123 amounts are read through DataRows.Try with 0 as the fallback, unlike the
                ' 111 and 242 columns, which go straight through CDbl. The 123 source depends on
                ' both year and month. It is appended after a "/" when a 111 label is already
                ' present.
                If (DataRows.Try(Of Double)(Row, "Remuneracao123Valor", 0) <> 0 Or DataRows.Try(Of Double)(Row, "Quota123Valor", 0) <> 0 Or DataRows.Try(Of Double)(Row, "Contribuicao123Valor", 0) <> 0) Then
                    If Trim(tmpFF) = "" Then
                        tmpFF = FFService.GetFF_123(Ano, Mes, "")
                    Else
                        tmpFF &= "/" & FFService.GetFF_123(Ano, Mes, "")
                    End If
                End If

                ' The 242 source always comes last, so labels are built in the fixed order 111,
                ' 123, 242. For example, a row with nonzero 111 and 242 amounts and all-zero 123
                ' amounts gets GetFF_111(Ano, "") & "/" & GetFF242(Ano).
                If (CDbl(Row("Remuneracao242Valor")) <> 0 Or CDbl(Row("Quota242Valor")) <> 0 Or CDbl(Row("Contribuicao242Valor")) <> 0) Then
                    If Trim(tmpFF) = "" Then
                        tmpFF = UtilVencimentosService.GetFF242(Ano)
                    Else
                        tmpFF &= "/" & UtilVencimentosService.GetFF242(Ano)
                    End If
                End If

                ' A non-empty label means at least one amount group had a nonzero value.
                If tmpFF <> "" Then
                    LinhasFichCGA.Add(New DTOLinhaFicheiroCGA(CInt(Row("PK_FicheiroCGAValor")),
                                                          tmpFF,
                                                          CInt(Row("FK_Vencimento")),
                                                          CInt(Row("FK_Pessoal")),
                                                          CInt(Row("NumProc")),
                                                          CStr(Row("NomeBeneficiario")),
                                                          CStr(Row("NumeroCGA")),
                                                          CodigoSituacaoCGA,
                                                          CStr(Row("CodigoSituacao")),
                                                          DesignacaoSituacaoCGA,
                                                          DataEfeito,
                                                          CInt(Row("Movimento")),
                                                          CDbl(Row("NumeroDias")),
                                                          CDbl(Row("HorarioParcial")),
                                                          CDbl(Row("HorarioCompleto")),
                                                          CStr(Row("CategoriaProfissional")),
                                                          CDbl(Row("Remuneracao111Valor")),
                                                          CDbl(Row("Quota111Valor")),
                                                          CDbl(Row("Contribuicao111Valor")),
                                                          CDbl(Row("Remuneracao242Valor")),
                                                          CDbl(Row("Quota242Valor")),
                                                          CDbl(Row("Contribuicao242Valor")),
                                                          CDbl(Row("Remuneracao")),
                                                          CDbl(Row("Quota")),
                                                          CDbl(Row("Contribuicao")),
                                                          CDbl(Row("TaxaFuncionario")),
                                                          CDbl(Row("TaxaEntidade")),
                                                          CBool(Row("RegistoManual")),
                                                          DataRows.Try(Of Boolean)(Row, "AlteracaoManual", False),
                                                          DataRows.Try(Of Double)(Row, "Remuneracao123Valor", 0),
                                                          DataRows.Try(Of Double)(Row, "Quota123Valor", 0),
                                                          DataRows.Try(Of Double)(Row, "Contribuicao123Valor", 0)))

                Else
                    ' When every amount group is zero, the label is taken from the joined salary
                    ' record's funding source. That value is null when no salary record matched or
                    ' none is stored; in that case the 111 source for the year is used instead.
                    If Row("FonteFinanciamento") IsNot DBNull.Value Then
                        tmpFF = CStr(Row("FonteFinanciamento"))
                    Else
                        tmpFF = FFService.GetFF_111(Ano, "")
                    End If

                    ' The field mapping is identical to the branch above, and only the label
                    ' differs. Any change to the mapping must be made in both constructor calls.
                    LinhasFichCGA.Add(New DTOLinhaFicheiroCGA(CInt(Row("PK_FicheiroCGAValor")),
                                                          tmpFF,
                                                          CInt(Row("FK_Vencimento")),
                                                          CInt(Row("FK_Pessoal")),
                                                          CInt(Row("NumProc")),
                                                          CStr(Row("NomeBeneficiario")),
                                                          CStr(Row("NumeroCGA")),
                                                          CodigoSituacaoCGA,
                                                          CStr(Row("CodigoSituacao")),
                                                          DesignacaoSituacaoCGA,
                                                          DataEfeito,
                                                          CInt(Row("Movimento")),
                                                          CDbl(Row("NumeroDias")),
                                                          CDbl(Row("HorarioParcial")),
                                                          CDbl(Row("HorarioCompleto")),
                                                          CStr(Row("CategoriaProfissional")),
                                                          CDbl(Row("Remuneracao111Valor")),
                                                          CDbl(Row("Quota111Valor")),
                                                          CDbl(Row("Contribuicao111Valor")),
                                                          CDbl(Row("Remuneracao242Valor")),
                                                          CDbl(Row("Quota242Valor")),
                                                          CDbl(Row("Contribuicao242Valor")),
                                                          CDbl(Row("Remuneracao")),
                                                          CDbl(Row("Quota")),
                                                          CDbl(Row("Contribuicao")),
                                                          CDbl(Row("TaxaFuncionario")),
                                                          CDbl(Row("TaxaEntidade")),
                                                          CBool(Row("RegistoManual")),
                                                          DataRows.Try(Of Boolean)(Row, "AlteracaoManual", False),
                                                          DataRows.Try(Of Double)(Row, "Remuneracao123Valor", 0),
                                                          DataRows.Try(Of Double)(Row, "Quota123Valor", 0),
                                                          DataRows.Try(Of Double)(Row, "Contribuicao123Valor", 0)))
                End If
            Next

            ' IDFicheiroCGA may be 0 here when no file existed and none was created.
            FF = New DTOFicheiroCGA(IDFicheiroCGA, IDEscola, Ano, Mes, LinhasFichCGA)

            Return FF
        End Function

    End Class

End Namespace
