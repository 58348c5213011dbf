' Holds one-off data-repair routines for the personnel database, written as a part of
' AuxiliosService. Each routine builds SQL text, reads rows through SQL.Q into a DataTable, reads
' columns with DataRows.Try defaults, and writes through SQL.X or through record objects that are
' loaded by key and then saved. Some routines come as pairs: a list function finds candidates, and
' a matching update method applies them. The update methods for schools and IRS lines act only on
' what they are given. Several routines record what they did through
' TabelasGeraisService.SaveRegistoLOG.
Imports Microsoft.VisualBasic
Imports System
Imports System.Collections.Generic
Imports System.Data
Imports System.Data.SqlClient
Imports InovarDal
Imports System.Linq
Imports TalroZo.GLOBAL_
Imports TalroZo.DALDTOs
Imports System.Xml.Linq
Imports TalroZo.EstatisticasIGeFE
Imports InovarDal.DALPESSOAL
Imports TalroZo.Pessoal
Imports MilaLia.Core
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.EstatisticasMEC
Imports TalroZo.BaseGD
Imports TalroZo.DocumentosPessoal
Imports InovarDal.SubSonicHelper
Imports InovarDal.SubSonicHelper.ConnString

Namespace Pessoal


    Partial Public Class AuxiliosService

#Region " Criar CodigoSitucaoCGA 00 "

        ''' <summary>
        ''' Adds code '00' lines to the October 2014 CGA file for people whose September 2014 pay is
        ''' below 505. It then adds '00' lines dated 1 Sep 2014 for people whose 1 Sep 2014 exit
        ''' line has a matching entry line. The list lPKFuncionariosInseridos links the two passes,
        ''' so that no person gets a '00' line from both.
        ''' </summary>
        Public Sub CreateCodigoCGA00_Outubro2014(ByVal UtilizadorLOG As String)
            Dim sSQL As String = ""
            Dim util As New UtilService

            'GET TODAS AS LINHAS DO FICHEIRO CGA DE OUTUBRO DO ANO 2014 (PKFICHEIROCGA PKPESSOAL SITUACAO DATAEFEITO MOVIMENTO REMUN REMUN111 REMUN242 TAXAF TAXAE)
            sSQL = "SELECT FicheiroCGAValores.FK_FicheiroCGA, FicheiroCGAValores.FK_Pessoal, FicheiroCGAValores.CodigoSituacao, FicheiroCGAValores.DataEfeito, "
            sSQL &= "FicheiroCGAValores.Movimento, FicheiroCGAValores.Remuneracao, FicheiroCGAValores.TaxaFuncionario, FicheiroCGAValores.TaxaEntidade, "
            sSQL &= "FicheiroCGAValores.Remuneracao111Valor, FicheiroCGAValores.Remuneracao242Valor, NomeBeneficiario, NumeroCGA, CategoriaProfissional.CATEGORIA "
            sSQL &= "FROM  FicheiroCGA INNER JOIN FicheiroCGAValores ON FicheiroCGA.PK_FicheiroCGA = FicheiroCGAValores.FK_FicheiroCGA INNER JOIN "
            sSQL &= "Pessoal ON FicheiroCGAValores.FK_Pessoal = Pessoal.PK_Pessoal INNER JOIN CategoriaProfissional ON Pessoal.ID_Categoria = CategoriaProfissional.PK_CategoriaProfissional "
            sSQL &= "WHERE (FicheiroCGA.Ano = 2014) AND (FicheiroCGA.Mes = 10) "
            ' This table is a snapshot taken before any insert. The lines inserted below never
            ' appear in it, so the second pass relies on lPKFuncionariosInseridos to see them.
            Dim dtFicheiroCGA As DataTable = SQL.Q(SubsonicProviderHelpers.Pessoal, sSQL)
            'GET TOTAL DE VENCIMENTOS DE SETEMBRO DO ANO 2014 (MAIOR QUE 0 E MENOR QUE 505)
            Dim lPKFuncionariosInseridos As New List(Of Integer)
            ' Sums each person's September 2014 pay and keeps only totals strictly between 0 and
            ' 505. For example, 300 qualifies, while 0 and 505 do not.
            sSQL = "SELECT Vencimentos.FK_Pessoal, SUM(Vencimentos.VencimentoHorario) AS VencimentoHorario, CategoriaProfissional.CATEGORIA "
            sSQL &= "FROM Vencimentos INNER JOIN Pessoal ON Vencimentos.FK_Pessoal = Pessoal.PK_Pessoal INNER JOIN CategoriaProfissional ON Pessoal.ID_Categoria = CategoriaProfissional.PK_CategoriaProfissional "
            sSQL &= "WHERE (Vencimentos.Ano = 2014) AND (Vencimentos.Mes = 9) "
            sSQL &= "GROUP BY Vencimentos.FK_Pessoal, CategoriaProfissional.CATEGORIA "
            sSQL &= "HAVING (SUM(Vencimentos.VencimentoHorario) < 505) AND (SUM(Vencimentos.VencimentoHorario) > 0) "
            Dim dtVencimentos As DataTable = SQL.Q(SubsonicProviderHelpers.Pessoal, sSQL)

            'PARA CADA VENCIMENTO ENCONTRAR AS LINHAS QUE EXISTEM NO FICHEIRO CGA
            For Each row As DataRow In dtVencimentos.Rows
                Dim iPKFuncionario As Integer = DataRows.Try(row, "FK_Pessoal", 0I)
                ' Mid keeps at most the first 25 characters of the category name.
                Dim sCategoria As String = Mid(DataRows.Try(row, "CATEGORIA", ""), 1, 25)
                ' The person is recorded before any insert is attempted. A person with no non-'00'
                ' line in the October file therefore gets no line here and is still skipped by the
                ' second pass.
                lPKFuncionariosInseridos.Add(iPKFuncionario)
                'LINHAS DO FUNCIONARIO QUE NAO ESTAO EM 00, INSERE UMA LINHA 00 COM BASE NA PRIMEIRA
                Dim dr_FicheiroCGAValores As DataRow() = dtFicheiroCGA.Select("FK_Pessoal = " & iPKFuncionario & " AND CodigoSituacao <> '00'")
                For Each rowFicCGA In dr_FicheiroCGAValores
                    Dim Rem111 As Double = 0.0
                    Dim Rem242 As Double = 0.0
                    'Verificar o ficheiro anterior se a remuneracao esta em 111 ou 242 para saber como preencher
                    If DataRows.Try(rowFicCGA, "Remuneracao111Valor", 0.0) <> 0 Then
                        Rem111 = 505
                    Else
                        Rem242 = 505
                    End If
                    '-FK_FicheiroCGA-FK_Vencimento(0)-FK_Pessoal-NomeBeneficiario-NumeroCGA-Codigo(00)-DataEfeito(20141001)-Movimento(0)-NumeroDias(0)-
                    '-HorarioParcial(0)-HorarioCompleto(0)-CategoriaProfissional(Categoria Atual)-Remuneracao111Valor(505 ou 0)-Quota111Valor(0)-Contribuicao111Valor(0)-
                    '-Remuneracao242Valor(505 ou 0)-Quota242Valor(0)-Contribuicao242Valor(0)-Remuneracao(505)-Quota(0)-Contribuicao(0)-TaxaFunc(Ficheiro Anterior)-
                    '-TaxaEntidade(Ficheiro Anterior)-RegistoManual(0)-CreatedOn(Hoje)-CreatedBy("AUXILIO INOVAR - 00")-ModifiedOn(hoje)-ModifiedBy(UtilizadorLOG)
                    sSQL = "INSERT INTO FicheiroCGAValores (FK_FicheiroCGA, FK_Vencimento, FK_Pessoal, NomeBeneficiario, NumeroCGA, CodigoSituacao, DataEfeito, Movimento, NumeroDias, "
                    sSQL &= "HorarioParcial, HorarioCompleto, CategoriaProfissional, Remuneracao111Valor, Quota111Valor, Contribuicao111Valor, Remuneracao242Valor, Quota242Valor, "
                    sSQL &= "Contribuicao242Valor, Remuneracao, Quota, Contribuicao, TaxaFuncionario, TaxaEntidade, RegistoManual, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) "
                    ' Fixed values: code '00', effect date 20141001, total remuneration 505, and
                    ' zero quotas, contributions and FK_Vencimento. Name, CGA number and rates
                    ' come from the copied line.
                    sSQL &= "VALUES (@FK_FicheiroCGA, 0, @FKPessoal, @NomeBeneficiario, @NumeroCGA, '00', '20141001', 0, 0, "
                    sSQL &= "0, 0, @Categoria, @Remun111, 0, 0, @Remun242, 0, 0, 505, 0, 0, @TaxaFuncionario, @TaxaEntidade, 0, GETDATE(), 'AUXILIO INOVAR - 00', GETDATE(), @UtilizadorLOG) "
                    ' Numbers are sent as strings. CStr formats them in the current culture, and
                    ' commas are then replaced by dots, so under a comma-decimal culture 12.5
                    ' becomes "12,5" and then "12.5".
                    SQL.X(SubsonicProviderHelpers.Pessoal, sSQL, SQL.Parameter(Of Integer)("FK_FicheiroCGA", DataRows.Try(rowFicCGA, "FK_FicheiroCGA", 0I)),
                          New SqlClient.SqlParameter() {SQL.Parameter(Of Integer)("FKPessoal", iPKFuncionario),
                                                            SQL.Parameter(Of String)("NomeBeneficiario", DataRows.Try(rowFicCGA, "NomeBeneficiario", "")),
                                                            SQL.Parameter(Of String)("NumeroCGA", DataRows.Try(rowFicCGA, "NumeroCGA", "")),
                                                            SQL.Parameter(Of String)("Categoria", sCategoria),
                                                            SQL.Parameter(Of String)("Remun111", Replace(CStr(Rem111), ",", ".")),
                                                            SQL.Parameter(Of String)("Remun242", Replace(CStr(Rem242), ",", ".")),
                                                            SQL.Parameter(Of String)("TaxaFuncionario", Replace(CStr(DataRows.Try(rowFicCGA, "TaxaFuncionario", 0.0)), ",", ".")),
                                                            SQL.Parameter(Of String)("TaxaEntidade", Replace(CStr(DataRows.Try(rowFicCGA, "TaxaEntidade", 0.0)), ",", ".")),
                                                            SQL.Parameter(Of String)("UtilizadorLOG", UtilizadorLOG)})
                    ' Only the first non-'00' line is copied, so each person gets at most one '00'
                    ' line in this pass.
                    Exit For
                Next
            Next

            'WHERE CODIGOSITUACAO = 01 AND MOVIMENTO = 9(Saida) E REMUNERACAO < 0 E DATAEFEITO = '20140901' NAO EXISTA ESSE PK_FUNCIONARIO NA TABELA LINHAS 00 E FK_PESSOAL TENHA LINHAS COM 01 E MOVIMENTO = 0 E REMUNERACAO>0 E DATAEFEITO '20140901'
            Dim dr_FicheiroCGAValor As DataRow() = dtFicheiroCGA.Select("CodigoSituacao = '01' AND Movimento = 9 AND Remuneracao < 0")
            For Each row In dr_FicheiroCGAValor
                Dim iPKFuncionario As Integer = DataRows.Try(row, "FK_Pessoal", 0I)
                If lPKFuncionariosInseridos.Contains(iPKFuncionario) = True Then Continue For
                ' This check sees only '00' lines that existed before this run.
                Dim dr_00 As DataRow() = dtFicheiroCGA.Select("FK_Pessoal = " & iPKFuncionario & " AND CodigoSituacao = '00'")
                If dr_00.Length > 0 Then Continue For
                ' Only exits effective on 1 Sep 2014 go on. A missing date reads as 1900-01-01 and
                ' is skipped.
                If DataRows.Try(row, "DataEfeito", New Date(1900, 1, 1)).Date.Date <> New Date(2014, 9, 1).Date Then Continue For
                'Verificar se o pessoal tem alguma linha 01 no ficheiro CGA
                Dim dr_01 As DataRow() = dtFicheiroCGA.Select("FK_Pessoal = " & iPKFuncionario & " AND CodigoSituacao = '01' AND Movimento = 0 AND Remuneracao > 0")
                For Each x In dr_01
                    ' The first entry line dated 1 Sep 2014 is copied, and the loop then exits.
                    If DataRows.Try(x, "DataEfeito", New Date(1900, 1, 1)).Date.Date = New Date(2014, 9, 1).Date Then
                        Dim Rem111 As Double = 0.0
                        Dim Rem242 As Double = 0.0
                        'Verificar o ficheiro anterior se a remuneracao esta em 111 ou 242 para saber como preencher
                        If DataRows.Try(x, "Remuneracao111Valor", 0.0) <> 0 Then
                            Rem111 = DataRows.Try(x, "Remuneracao111Valor", 0.0)
                        Else
                            Rem242 = DataRows.Try(x, "Remuneracao242Valor", 0.0)
                        End If

                        sSQL = "INSERT INTO FicheiroCGAValores (FK_FicheiroCGA, FK_Vencimento, FK_Pessoal, NomeBeneficiario, NumeroCGA, CodigoSituacao, DataEfeito, Movimento, NumeroDias, "
                        sSQL &= "HorarioParcial, HorarioCompleto, CategoriaProfissional, Remuneracao111Valor, Quota111Valor, Contribuicao111Valor, Remuneracao242Valor, Quota242Valor, "
                        sSQL &= "Contribuicao242Valor, Remuneracao, Quota, Contribuicao, TaxaFuncionario, TaxaEntidade, RegistoManual, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) "
                        ' The effect date here is 20140901, and the total remuneration is copied
                        ' from the entry line instead of being fixed at 505.
                        sSQL &= "VALUES (@FK_FicheiroCGA, 0, @FKPessoal, @NomeBeneficiario, @NumeroCGA, '00', '20140901', 0, 0, "
                        sSQL &= "0, 0, @Categoria, @Remun111, 0, 0, @Remun242, 0, 0,  @Remuneracao, 0, 0, @TaxaFuncionario, @TaxaEntidade, 0, GETDATE(), 'AUXILIO INOVAR - 00', GETDATE(), @UtilizadorLOG) "
                        SQL.X(SubsonicProviderHelpers.Pessoal, sSQL, SQL.Parameter(Of Integer)("FK_FicheiroCGA", DataRows.Try(x, "FK_FicheiroCGA", 0I)),
                              New SqlClient.SqlParameter() {SQL.Parameter(Of Integer)("FKPessoal", iPKFuncionario),
                                                                SQL.Parameter(Of String)("NomeBeneficiario", DataRows.Try(x, "NomeBeneficiario", "")),
                                                                SQL.Parameter(Of String)("NumeroCGA", DataRows.Try(x, "NumeroCGA", "")),
                                                                SQL.Parameter(Of String)("Categoria", Mid(DataRows.Try(x, "Categoria", ""), 1, 25)),
                                                                SQL.Parameter(Of String)("Remun111", Replace(CStr(Rem111), ",", ".")),
                                                                SQL.Parameter(Of String)("Remun242", Replace(CStr(Rem242), ",", ".")),
                                                                SQL.Parameter(Of String)("Remuneracao", Replace(CStr(DataRows.Try(x, "Remuneracao", 0.0)), ",", ".")),
                                                                SQL.Parameter(Of String)("TaxaFuncionario", Replace(CStr(DataRows.Try(x, "TaxaFuncionario", 0.0)), ",", ".")),
                                                                SQL.Parameter(Of String)("TaxaEntidade", Replace(CStr(DataRows.Try(x, "TaxaEntidade", 0.0)), ",", ".")),
                                                                SQL.Parameter(Of String)("UtilizadorLOG", UtilizadorLOG)})


                        ' Recording the person stops a second exit line for the same person from
                        ' inserting another '00' line.
                        lPKFuncionariosInseridos.Add(iPKFuncionario)
                        Exit For
                    End If
                Next

            Next
        End Sub

#End Region


#Region "Codigo que apaga ENTIDADE PATRONAL ADSE Vencimentos de JANEIRO DE 2015"

        ''' <summary>
        ''' Copies the nonzero employer ADSE values of January 2015 into a backup table, then sets
        ''' those values to zero and writes a log entry.
        ''' </summary>
        Public Sub DeleteEntidadePatronalADSEVencimentosJaneiro2015(ByVal LogUtilizadorIP As String)
            Dim util As New UtilService
            Dim SqlRef As String = ""

            Dim TableExists As Boolean = False
            ' Checks whether the backup table exists by querying it. Any exception, not only a
            ' missing table, leaves TableExists False.
            Try
                ' tenta abrir a tabela temporária 
                SqlRef = "SELECT * FROM dbo.TMP_EntidadePatronalADSE_Apagada_Jan_2015"
                Dim dtTMP_EntidadePatronalADSE_Apagada As DataTable = SQL.Q(SubsonicProviderHelpers.Pessoal, SqlRef)
                TableExists = True
            Catch ex As Exception

            End Try

            'Se Tabela temporária não existir, cria-a
            If TableExists = True Then
                ' ja existe, acrescenta a informacao
                SqlRef = "INSERT INTO dbo.TMP_EntidadePatronalADSE_Apagada_Jan_2015 (PK_VencimentoDescontoADSE, FK_Vencimento, ValorEntidade, RemuneracaoEntidade, DataApagou) "
                ' When the table already exists, the rows are appended with INSERT INTO ...
                ' SELECT, and DataApagou is stamped with the server time.
                SqlRef &= "SELECT VencimentosDescontosADSE.PK_VencimentoDescontoADSE, VencimentosDescontosADSE.FK_Vencimento, VencimentosDescontosADSE.ValorEntidade, VencimentosDescontosADSE.RemuneracaoEntidade, GETDATE() AS DataApagou "
            Else
                ' On the first run, SELECT ... INTO creates the backup table with these columns.
                SqlRef = "SELECT VencimentosDescontosADSE.PK_VencimentoDescontoADSE, VencimentosDescontosADSE.FK_Vencimento, VencimentosDescontosADSE.ValorEntidade, VencimentosDescontosADSE.RemuneracaoEntidade, GETDATE() AS DataApagou "
                SqlRef &= "INTO dbo.TMP_EntidadePatronalADSE_Apagada_Jan_2015 "
            End If
            ' The shared FROM and WHERE clauses are added to whichever branch was chosen, so the
            ' backup and the update below select the same rows.
            SqlRef &= "FROM VencimentosDescontosADSE INNER JOIN "
            SqlRef &= "Vencimentos ON VencimentosDescontosADSE.FK_Vencimento = Vencimentos.PK_Vencimento "
            SqlRef &= "WHERE (Vencimentos.Ano = 2015) AND (Vencimentos.Mes = 1) AND (VencimentosDescontosADSE.AnoDesconto = 2015) AND (VencimentosDescontosADSE.MesDesconto = 1) "
            ' Only rows with a nonzero employer value are taken. A rerun after zeroing therefore
            ' backs up nothing and updates nothing.
            SqlRef &= "AND ((ValorEntidade<>0) or (RemuneracaoEntidade<>0)) "
            ' The backup has to run before the update loop. In the reverse order, this filter
            ' would no longer find the rows.
            SQL.X(SubsonicProviderHelpers.Pessoal, SqlRef)


            'Update valores de Descontos ADSE
            SqlRef = "SELECT VencimentosDescontosADSE.PK_VencimentoDescontoADSE, VencimentosDescontosADSE.FK_Vencimento, VencimentosDescontosADSE.ValorEntidade, VencimentosDescontosADSE.RemuneracaoEntidade, GETDATE() AS DataApagou "
            SqlRef &= "FROM VencimentosDescontosADSE INNER JOIN "
            SqlRef &= "Vencimentos ON VencimentosDescontosADSE.FK_Vencimento = Vencimentos.PK_Vencimento "
            SqlRef &= "WHERE (Vencimentos.Ano = 2015) AND (Vencimentos.Mes = 1) AND (VencimentosDescontosADSE.AnoDesconto = 2015) AND (VencimentosDescontosADSE.MesDesconto = 1) "
            SqlRef &= "AND ((ValorEntidade <> 0) or (RemuneracaoEntidade <> 0)) "
            ' Reads the same rows again. They are still nonzero, because the backup did not change
            ' them.
            Dim dtVencimentosDescontosADSE As DataTable = SQL.Q(SubsonicProviderHelpers.Pessoal, SqlRef)
            For Each row As DataRow In dtVencimentosDescontosADSE.Rows

                ' atualiza 
                SqlRef = "UPDATE VencimentosDescontosADSE SET ValorEntidade= 0, RemuneracaoEntidade = 0, ModifiedOn = GETDATE(), ModifiedBy = 'Auxilio Apagar Entidade Patronal ADSE' WHERE (PK_VencimentoDescontoADSE = @PK_VencimentoDescontoADSE) AND (FK_Vencimento = @FK_Vencimento) "
                ' Both the row key and its salary key must match for the row to be zeroed.
                SQL.X(SubsonicProviderHelpers.Pessoal, SqlRef, SQL.Parameter(Of Integer)("PK_VencimentoDescontoADSE", DataRows.Try(row, "PK_VencimentoDescontoADSE", 0I)),
                      New SqlClient.SqlParameter() {SQL.Parameter(Of Integer)("FK_Vencimento", DataRows.Try(row, "FK_Vencimento", 0I))})

            Next

            Dim objService As New TabelasGeraisService
            ' The log entry is always filed under year 2015, whatever the current date.
            objService.SaveRegistoLOG(2015, "APAGOU ENTIDADE PATRONAL ADSE JANEIRO 2015", "Apagou Entidade Patronal ADSE Janeiro 2015", Nothing, LogUtilizadorIP)
        End Sub

#End Region

#Region " Marcar Escolas como Escola "

        ''' <summary>
        ''' Returns one DTO per distinct school name found in the service-time records of active
        ''' staff that are not yet marked as this school.
        ''' </summary>
        Public Function GetEscolasDoRegistoBiografico() As List(Of DTOListaPessoal)
            Dim lDto As New List(Of DTOListaPessoal)
            Dim SqlRef As String = "SELECT PessoalTempoServico.Escola "
            SqlRef &= "FROM PessoalTempoServico INNER JOIN "
            SqlRef &= "Pessoal ON PessoalTempoServico.FK_Pessoal = Pessoal.PK_Pessoal "
            SqlRef &= "WHERE (PessoalTempoServico.EstaEscola = 0) AND (Pessoal.Activo <> 0) "
            ' GROUP BY makes the names distinct. The HAVING clause drops empty names, and also
            ' NULL ones, since a NULL comparison is not true.
            SqlRef &= "GROUP BY PessoalTempoServico.Escola "
            SqlRef &= "HAVING (PessoalTempoServico.Escola <> '') "
            SqlRef &= "ORDER BY PessoalTempoServico.Escola"
            Dim dtEscolas As DataTable = SQL.Q(BdItem.INOVAR, SqlRef)

            For Each row As DataRow In dtEscolas.Rows
                ' Only the third constructor argument carries data, the school name. The other
                ' arguments are fixed zero, empty, True and False values.
                lDto.Add(New DTOListaPessoal(0, 0, DataRows.Try(Of String)(row, "Escola", ""), "", "", "", "", True, "", False))
            Next
            Return lDto
        End Function

        ''' <summary>
        ''' Marks every service-time row with exactly this school name as this school, and logs the
        ''' change under the current year.
        ''' </summary>
        Public Sub UpdateEscolasRegistoBiografico(ByVal NomeEscola As String, ByVal UtilizadorLOG As String)
            Dim CreateTextLog As String = "Colocou escola '" & NomeEscola & "' como EstaEscola"
            ' The match is on the name alone, so rows of inactive staff with the same name are
            ' marked too. The next call to GetEscolasDoRegistoBiografico no longer lists this
            ' name.
            Dim SqlRef As String = "UPDATE PessoalTempoServico SET EstaEscola = 1 WHERE (Escola = @NomeEscola)"
            SQL.X(BdItem.INOVAR, SqlRef, SQL.Parameter(Of String)("NomeEscola", NomeEscola))

            Dim objService As New TabelasGeraisService
            objService.SaveRegistoLOG(Date.Now.Year, "CORRIGIU ESCOLAS REGISTO BIOGRAFICO", CreateTextLog, Nothing, UtilizadorLOG)
        End Sub

#End Region


#Region " Recuperar Indices Pessoal Docente "

        ''' <summary>
        ''' For active, non-deleted teaching staff whose index is 0 and none of whose grade rows has
        ''' a change date, this restores the change date and index from their most recently deleted
        ''' grade.
        ''' </summary>
        Public Sub RecuperaIndicesPessoalDocente(ByVal UtilizadorLOG As String)
            Dim tabGeraisService As New TabelasGeraisService
            Dim SqlRef As String = "SELECT PK_Pessoal, NUMPROC, NOME "
            SqlRef &= "FROM Pessoal "
            ' Candidates are teaching staff (DOCENTE 'S') whose INDICE is still 0.
            SqlRef &= "WHERE (Deleted = 0) AND (Activo <> 0) AND (DOCENTE = 'S') AND (INDICE = 0) "
            Dim dtPessoal As DataTable = SQL.Q(BdItem.INOVAR, SqlRef)
            For Each row As DataRow In dtPessoal.Rows
                Dim iPKPessoal As Integer = DataRows.Try(row, "PK_Pessoal", 0I)
                Dim iNumProc As Integer = DataRows.Try(row, "NUMPROC", 0I)
                Dim sNome As String = DataRows.Try(row, "Nome", "")
                SqlRef = "SELECT PessoalEscaloes.PK_PessoalEscaloes, PessoalEscaloes.IDFuncionario, PessoalEscaloes.IDEscalao, PessoalEscaloes.DataAlteracao, "
                SqlRef &= "PessoalEscaloes.DataPrevista, Escaloes.Escalao, Escaloes.Indice "
                SqlRef &= "FROM PessoalEscaloes INNER JOIN Escaloes ON PessoalEscaloes.IDEscalao = Escaloes.PK_Escaloes "
                SqlRef &= "WHERE (PessoalEscaloes.IDFuncionario = @FKPessoal) "
                Dim dtPessoalEscaloes As DataTable = SQL.Q(BdItem.INOVAR, SqlRef, SQL.Parameter(Of Integer)("FKPessoal", iPKPessoal))
                'Se já existir escalão com data de alteração não faz nada; Esta função é para quem não tem nenhum escalão com data
                If dtPessoalEscaloes.Select("DataAlteracao IS NOT NULL").Length > 0 Then Continue For
                'Vai buscar o Ultimo Escalão na Tabela PessoalEscalaoApagados
                SqlRef = "SELECT IDEscalao, DataAlteracao, Escalao, Indice "
                SqlRef &= "FROM PessoalEscaloesApagados "
                SqlRef &= "WHERE  (IDFuncionario = @FKPessoal) AND (DataAlteracao IS NOT NULL) "
                ' Sorting by CreatedOn in descending order makes row 0 the most recently deleted
                ' grade that has a change date.
                SqlRef &= "ORDER BY CreatedOn DESC"
                Dim dtPessoalEscaloesApagados As DataTable = SQL.Q(BdItem.INOVAR, SqlRef, SQL.Parameter(Of Integer)("FKPessoal", iPKPessoal))
                'Se não tiver nenhum escalao Continua
                If dtPessoalEscaloesApagados.Rows.Count = 0 Then Continue For
                Dim iIDEscalao As Integer = DataRows.Try(dtPessoalEscaloesApagados.Rows(0), "IDEscalao", 0I)
                Dim dDataAlteracao As Date = DataRows.Try(dtPessoalEscaloesApagados.Rows(0), "DataAlteracao", New Date(1900, 1, 1)).Date
                Dim sEscalao As String = DataRows.Try(dtPessoalEscaloesApagados.Rows(0), "Escalao", "")
                Dim iIndice As Integer = DataRows.Try(dtPessoalEscaloesApagados.Rows(0), "Indice", 0I)
                ' The restored date is applied only when a current grade row has the same grade
                ' ID. If several match, only the first is used.
                Dim drPessoalEscalao As DataRow() = dtPessoalEscaloes.Select("IDEscalao = " & iIDEscalao & "")
                If drPessoalEscalao.Count > 0 Then
                    Dim iPKPessoalEscalao As Integer = DataRows.Try(drPessoalEscalao(0), "PK_PessoalEscaloes", 0I)
                    Dim objPessoalEscalo = New PessoalEscalo(iPKPessoalEscalao)
                    ' IsNew being False means the key loaded an existing record. A key that loads
                    ' nothing is skipped.
                    If objPessoalEscalo.IsNew = False Then
                        objPessoalEscalo.DataAlteracao = dDataAlteracao
                        ' Left truncates the author to 50 characters. For example, a 45-character
                        ' user name gives 53 characters with the prefix, so only the first 50 are
                        ' kept.
                        objPessoalEscalo.Save(Left("R.I.D - " & UtilizadorLOG, 50))
                        ' The Indice = 0 condition keeps this from overwriting an index that was
                        ' set meanwhile.
                        SQL.X(BdItem.INOVAR, "UPDATE Pessoal SET Indice = @Indice WHERE (Indice = 0) AND (PK_Pessoal = @FKPessoal)",
                            SQL.Parameter(Of Integer)("Indice", iIndice), New SqlClient.SqlParameter() {SQL.Parameter(Of Integer)("FKPessoal", iPKPessoal)})
                        Dim sRegisto As String = "Alterou PKPessoal:" & iPKPessoal & ", PKPessoalEscalao:" & iPKPessoalEscalao & ", PKEscalao:" & iIDEscalao & ", Indice:" & iIndice & ""
                        tabGeraisService.SaveRegistoLOG(Date.Now.Year, "RECUPEROU INDICES DOCENTES", sRegisto, Nothing, UtilizadorLOG)
                    End If
                End If
            Next
        End Sub

#End Region

#Region " Corrigir Ficheiro IRS Contribuições "

        ''' <summary>
        ''' For the saved IRS file of the given month, this returns the lines with nonzero voluntary
        ''' contributions and zero ADSE that have a counterpart in a fresh calculation. Each
        ''' returned line holds the recalculated values.
        ''' </summary>
        Public Function CheckRecalculoFicheiroIRS_ContribFacult_ADSE(ByVal Ano As Integer, ByVal Mes As Integer) As List(Of DTOLinhaFicheiroIRS)
            Dim irsService As New IRSService
            Dim lDtoFicheiroIRSLinhasRetorno As New List(Of DTOLinhaFicheiroIRS)
            Dim iFKFicheiroIRS As Integer = irsService.DaIDFicheiroIRS(BenfResolverPasta.Pessoal, Ano, Mes)
            ' An ID of 0 means no file exists for that month, so an empty list is returned.
            If iFKFicheiroIRS = 0 Then Return lDtoFicheiroIRSLinhasRetorno
            'Procura Nas linhas do ficheiro de IRS da Base de Dados
            Dim dtoFicheiroIRSGravado = irsService.DaFicheiroIRS(BenfResolverPasta.Pessoal, Ano, Mes, True, "", False)
            ' The recalculation runs only if at least one saved line has nonzero voluntary
            ' contributions.
            If dtoFicheiroIRSGravado.FicheiroIRS_Linhas.Exists(Function(x) x._ContribuicoesFacultativas <> 0) = True Then
                Dim ldtoFicheiroIRSErradoEntidadePatronal As List(Of DTOLinhaFicheiroIRS) = irsService.CalculaValoresFicheiroIRS_MensalAPartir2015(BenfResolverPasta.Pessoal, Ano, Mes, 0)
                ' Only lines with voluntary contributions but no ADSE amount are candidates.
                For Each row In dtoFicheiroIRSGravado.FicheiroIRS_Linhas.Where(Function(x) x._ContribuicoesFacultativas <> 0 AndAlso x.Contribuicao_ADSE = 0)
                    Dim iFKPessoal As Integer = row.FK_Pessoal
                    Dim sTipoRendimento As String = row.Tipo_Rendimento
                    ' A line is matched by person and income type. A line with no match is not
                    ' returned.
                    Dim dtoFicheiroIRSErrado As DTOLinhaFicheiroIRS = ldtoFicheiroIRSErradoEntidadePatronal.FirstOrDefault(Function(x) x.FK_Pessoal = iFKPessoal AndAlso x.Tipo_Rendimento = sTipoRendimento)
                    If dtoFicheiroIRSErrado IsNot Nothing Then
                        ' The old values are moved into the two exemption fields, so the returned
                        ' line holds both old and new amounts. Because of the filter above,
                        ' Isento_Sobretaxa always receives 0 here.
                        row.Isento_Sobretaxa = row.Contribuicao_ADSE
                        row.Isento_Sindicatos = row._ContribuicoesFacultativas
                        row.Contribuicao_ADSE = dtoFicheiroIRSErrado.Contribuicao_ADSE
                        row._ContribuicoesFacultativas = dtoFicheiroIRSErrado._ContribuicoesFacultativas
                        lDtoFicheiroIRSLinhasRetorno.Add(row)
                    End If
                Next
            End If
            Return lDtoFicheiroIRSLinhasRetorno
        End Function

        ''' <summary>
        ''' Writes back the ADSE and voluntary contribution amounts of each given line, usually the
        ''' list from CheckRecalculoFicheiroIRS_ContribFacult_ADSE.
        ''' </summary>
        Public Sub UpdateFicheiroIRS_ContribFacult_ADSE(ByVal ldto As List(Of DTOLinhaFicheiroIRS), ByVal UtilizadorLOG As String)
            For Each row In ldto
                Dim ficheiroIRSValor = New FicheiroIRSValore(row.PK_LinhaFicheiroIRS)
                ' A key that loads no existing line is skipped, not created.
                If ficheiroIRSValor.IsNew = True Then Continue For
                ' Only these two amounts are saved. The old values kept in the exemption fields of
                ' the DTO are not written.
                ficheiroIRSValor.ContribuicoesADSE = row.Contribuicao_ADSE
                ficheiroIRSValor.ContribuicoesFacultativas = row._ContribuicoesFacultativas
                ficheiroIRSValor.Save(UtilizadorLOG)
            Next
        End Sub


#End Region


    End Class

End Namespace
