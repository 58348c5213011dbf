' Finds students of one school year whose applications (S_Candidaturas) or incidents (SE_Sinistro)
' still have no enrolment or class, and refreshes each one from the E360 data via AlunosLoader,
' returning the messages produced. It also builds a product price comparison: it reads the local
' product configurations, loads the whole SIGE product list once through the web service client,
' and matches them in memory. Both methods report progress through an optional ProgressReporter.
' Each step of the progress bar matches one processed item.
Imports InovarDal.SubSonicHelper
Imports i9.Services.CredentialManager
Imports MilaLia.Core
Imports TalroZo.DALDTOs
Imports TalroZo.DALDTOsSASE
Imports TalroZo.E360

Namespace SASE

    Public Class AuxiliosServiceNew


        ''' <summary>
        ''' Returns the messages gathered per student: communication errors, "not found" lines, and
        ''' whatever UpdateInfoMatriculaAluno returns. A failed student does not stop the loop.
        ''' </summary>
        Public Function UpdateDrataZaMatriculasE360(AnoLetivo As Integer, CodEscola As String, Optional PBar As [Shared].ProgressReporter = Nothing) As List(Of String)
            Dim lStrRes As New List(Of String)
            Dim lsql As String = ""
            Dim TipoWs As String = "ImportacaoDadosE360_AUXILIO_V2"

            ' Tuple layout is Item1 = FK_Aluno, Item2 = PK_Candidatura, Item3 = PK_Sinistro. A 0
            ' means that kind of record is absent for this entry.
            Dim AlunosImportar As New List(Of Tuple(Of Integer, Integer, Integer))

            lsql = "SELECT FK_Aluno, PK_Candidatura  "
            lsql += "FROM S_Candidaturas "
            lsql += "WHERE ((FK_Matricula = 0) OR (FK_Turma = 0)) AND (AnoLectivo = @AnoLetivo) "
            Dim dsCand = SQL.Q(SubsonicProviderHelpers.Sase, lsql, SQL.Parameter(Of Integer)("AnoLetivo", AnoLetivo))
            lsql = "SELECT Pk_Sinistro, FK_Aluno "
            lsql += "FROM SE_Sinistro "
            lsql += "WHERE (AnoLectivo = @AnoLetivo ) AND ((FK_Turma = 0) OR (FK_Matricula = 0)) "
            Dim dsSinist = SQL.Q(SubsonicProviderHelpers.Sase, lsql, SQL.Parameter(Of Integer)("AnoLetivo", AnoLetivo))
            Dim ImportarSinistros As New List(Of Integer)

            For Each row As DataRow In dsCand.Rows
                Dim FKAluno = row.Try("FK_Aluno", 0)
                Dim PkInscricao = row.Try("PK_Candidatura", 0)
                Dim PkSinistro As Integer = 0

                ' Only the first incident of the student is attached to the application. Its key
                ' is remembered, so the second loop does not add it again.
                Dim rowsSinist() As DataRow = dsSinist.Select("FK_Aluno = " & FKAluno & "")
                If (rowsSinist IsNot Nothing AndAlso rowsSinist.Count > 0) Then
                    PkSinistro = rowsSinist(0).Try("PK_Sinistro", 0)
                    ImportarSinistros.Add(PkSinistro)
                End If

                AlunosImportar.Add(Tuple.Create(FKAluno, PkInscricao, PkSinistro))
            Next

            ' Incidents not already attached get their own entry with application 0. For example,
            ' a student with an application and incidents 5 and 7 yields (aluno, cand, 5) here and
            ' (aluno, 0, 7) below.
            For Each row As DataRow In dsSinist.Rows
                Dim PkSinistro = row.Try("PK_Sinistro", 0)
                If (ImportarSinistros.Contains(PkSinistro)) Then
                Else
                    Dim FKAluno As Integer = row.Try("FK_Aluno", 0)
                    AlunosImportar.Add(Tuple.Create(FKAluno, 0, PkSinistro))
                End If
            Next

            Dim total As Integer = AlunosImportar.Count
            If (PBar IsNot Nothing) Then
                ' Bounds are 1 to total+1, while cont runs from 1 to total.
                PBar.SetMinMax(1, total + 1)
            End If
            Dim cont As Integer = 1
            For Each aln As Tuple(Of Integer, Integer, Integer) In AlunosImportar


                If (PBar IsNot Nothing) Then
                    Dim str As String = ""
                    ' Label is "Subsidios" for an application, "Seguros" for an incident, or
                    ' "Subsidios/Seguros" for both.
                    If (aln.Item2 <> 0) Then
                        str = "Subsidios"
                    End If
                    If (aln.Item3 <> 0) Then
                        If (aln.Item2 <> 0) Then
                            str &= "/Seguros"
                        Else
                            str = "Seguros"
                        End If
                    End If


                    Dim msg As String = "- Aluno PK: " & aln.Item1 & " - " & str & " (" & cont & " de " & total & ")"
                    PBar.ReportProgress(cont, , msg)
                End If
                cont += 1

                Dim docIdentificacao As String = AlunosLoader.GetDocIdentificacaoAluno(aln.Item1)


                ' Queries the external source with a single identification document, so each
                ' student costs one call.
                Dim Fichas As AlunosLoader.E360 = AlunosLoader.GetDados(AnoLetivo, CodEscola, {docIdentificacao}.ToList, False, TipoWs)

                ' A communication error is recorded and the student skipped. This check comes
                ' before the empty-result check, so such a reply is not reported as "not found".
                If (Fichas IsNot Nothing AndAlso Fichas.ErroComunicacao <> "") Then
                    lStrRes.Add(Fichas.ErroComunicacao)
                    Continue For
                End If
                If (Fichas Is Nothing OrElse Fichas.alunos.Count = 0) Then
                    lStrRes.Add("- FKAluno: " & aln.Item1 & " (Não encontrado)")
                    Continue For
                End If

                ' Passes the application and incident keys. Either may be 0, and that side is left
                ' to UpdateInfoMatriculaAluno to handle.
                Dim lstResAux = AlunosLoader.UpdateInfoMatriculaAluno(0, aln.Item2, aln.Item3, 0, Fichas, AnoLetivo, True, TipoWs)
                lStrRes.AddRange(lstResAux)

            Next

            Return lStrRes
        End Function 'UpdateDrataZaMatriculasE360

        ''' <summary>
        ''' Produces one DTOProduto per non-deleted product/configuration row. A product configured
        ''' in several sectors appears once per sector.
        ''' </summary>
        Public Function GetProdutos_SIGE_ASE_Custo_Venda(ws3 As Sige3ws36.SIGE3WebServiceSoapClient, infotrimestre As DTOTrimestreActual_Anterior, UsaContabilidade As Boolean, Optional ByVal PBar As [Shared].ProgressReporter = Nothing, Optional SoProdutosAtivos As Boolean = False) As List(Of DTOProduto)
            Dim ret As New List(Of DTOProduto)
            Dim servInventario As New InventarioService

            Dim strSql As String

            strSql = "SELECT P_Produto.PK_Produto, P_Produto.NomeProduto, P_Produto.Codigo, P_Produto.FK_ProdutoOutroPrograma, E_Sector.DescricaoSector, P_ProdutoConfiguracao.FK_Sector, "
            strSql += "P_ProdutoConfiguracao.PK_ProdutoConfiguracao "
            strSql += "FROM P_Produto INNER JOIN "
            strSql += "P_ProdutoConfiguracao ON P_Produto.PK_Produto = P_ProdutoConfiguracao.FK_Produto INNER JOIN "
            strSql += "E_Sector ON P_ProdutoConfiguracao.FK_Sector = E_Sector.PK_Sector "
            strSql += "WHERE (ISNULL(P_Produto.Apagado, 0) = 0) "
            If (SoProdutosAtivos) Then
                strSql += "AND (ISNULL(P_ProdutoConfiguracao.Activo, 0) <> 0) "
            End If
            strSql += "ORDER BY P_Produto.NomeProduto"

            Dim dt As DataTable = SQL.Q(SubsonicProviderHelpers.Sase, strSql, SQL.EmptyParam)
            Dim totprodutos = dt.Rows.Count

            If (PBar IsNot Nothing) Then
                ' The range is totprodutos+2: one step for the SIGE load message, then one per
                ' product.
                PBar.SetMinMax(1, totprodutos + 2)
            End If
            Dim cont As Integer = 1
            If (PBar IsNot Nothing) Then
                PBar.ReportProgress(cont, , "A carregar produtos do SIGE")
            End If
            cont += 1

            ' The full SIGE catalogue is fetched once and searched per row. This avoids a web
            ' service call per product.
            Dim Productlist() As Sige3ws36.WSProduto = ws3.GetAllProduto()

            Dim contaprods As Integer = 0
            For Each row As DataRow In dt.Rows
                contaprods += 1

                Dim IDProd As Integer = row.Try("PK_Produto", 0)
                Dim IDProdSIGE As Integer = row.Try("FK_ProdutoOutroPrograma", 0)
                Dim nome = row.Try(Of String)("NomeProduto", "")
                Dim codigo = row.Try(Of String)("Codigo", "")
                Dim sector = row.Try(Of String)("DescricaoSector", "")

                ' The display label is "codigo - nome", or just the name when the code is blank.
                Dim strProd = codigo

                If (Trim(strProd) = "") Then
                    strProd = nome
                Else
                    strProd &= " - " & nome
                End If


                If (PBar IsNot Nothing) Then
                    PBar.ReportProgress(cont, , strProd & " (" & contaprods & " de " & totprodutos & ")")
                End If
                cont += 1

                ' The local price is the unit price from the inventory situation, computed for the
                ' school-supplies aid type.
                Dim situacaoProduto As DTOProdutoExistencia = servInventario.CalculaSituacaoFinalProduto(IDProd, -1, row.Try("FK_Sector", 0), infotrimestre, row.Try("PK_ProdutoConfiguracao", 0), TipoAuxilio_EnumID.MaterialEscolar, False, Nothing, Nothing, UsaContabilidade)
                ' A missing or unmatched FK_ProdutoOutroPrograma gives Nothing. TemSige stays
                ' False and the SIGE price stays 0.
                Dim ProdSIGE As Sige3ws36.WSProduto = Productlist.FirstOrDefault(Function(x) x.ID = IDProdSIGE)

                Dim TemSige As Boolean = False
                Dim PrecoSIGE As Double = 0
                If (ProdSIGE IsNot Nothing) Then
                    TemSige = True
                    PrecoSIGE = ProdSIGE.PrecoComIva
                End If
                Dim PercentVantagemSige As Double = 0
                ' The guard avoids dividing by zero. For example, a SIGE price of 10 and a unit
                ' price of 8 give (10-8)/10*100 = 20, rounded to 2 decimals.
                If (PrecoSIGE <> 0) Then
                    PercentVantagemSige = GLOBAL_.UtilService.Arredonda(((PrecoSIGE - situacaoProduto.Preco_Unitario) / PrecoSIGE) * 100, 2)
                End If

                ret.Add(New DTOProduto(0, 0, codigo, nome, TemSige, 0, False, False, False, False, False, False, situacaoProduto.Preco_Unitario, PrecoSIGE, 0, PercentVantagemSige, 0, 0, 0, 0, Nothing, Nothing, Nothing, False, False, sector))

            Next


            Return ret
        End Function 'GetProdutos_SIGE_ASE_Custo_Venda

    End Class

End Namespace
