Imports System.ComponentModel
Imports MilaLia.Core
Imports MilaLia.Core.[Shared]
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports InovarDal.DALPESSOAL
Imports System.Runtime.CompilerServices
Imports Faturacao
Imports InovarDal
Imports TalroZo.DALDTOs

Namespace Pessoal

    ''' <summary>
    ''' Lists contract-type and professional-category options and checks which contract (CodVinc) or
    ''' category (CodME) group a record belongs to.
    ''' </summary>
    Public Class PessoalAngolaService

        ''' <summary>
        ''' The Description texts are the stored values. They are used as dictionary keys and as the
        ''' TipoProcessamentoAngola filter, so changing one stops it matching existing data.
        ''' </summary>
        Public Enum TipoVencimentoMultimoeda
            <Description("SoMultimoeda")> SoMultimoeda
            <Description("MultimoedaPT")> MultimoedaPT
            <Description("SoPT")> SoPT
            <Description("SoHorasExtrasPT")> SoHorasExtrasPT
        End Enum


#Region "Get"

        ''' <summary>
        ''' Keys are the stored Description texts and values are the display labels. Dictionary.Add
        ''' throws on a duplicate key, so the four Descriptions must stay distinct.
        ''' </summary>
        Public Function GetTiposVencimentoMultimoeda() As Dictionary(Of String, String)
            Dim dic = New Dictionary(Of String, String)
            dic.Add(TipoVencimentoMultimoeda.SoMultimoeda.GetDescription, "Processamento apenas por Angola")
            dic.Add(TipoVencimentoMultimoeda.MultimoedaPT.GetDescription, "Processamento por Portugal e Angola")
            dic.Add(TipoVencimentoMultimoeda.SoPT.GetDescription, "Processamento apenas Portugal")
            dic.Add(TipoVencimentoMultimoeda.SoHorasExtrasPT.GetDescription, "Processamento apenas horas extras Portugal")
            Return dic
        End Function

        ''' <summary>
        ''' Returns the categories whose CodME is allowed for the contract code and whose Docente
        ''' flag matches, ordered by category name. FKVinculo = 0 or an unlisted CodVinc gives an
        ''' empty list without querying.
        ''' </summary>
        Public Function GetListaCategoriasProfissionais(ByVal Docente As Boolean, ByVal FKVinculo As Integer) As List(Of DTOCategoriaProfissional)
            Dim lst As List(Of DTOCategoriaProfissional) = New List(Of DTOCategoriaProfissional)

            If FKVinculo <> 0 Then
                Dim ListCodsMe As List(Of Int32) = New List(Of Int32)

                Dim ExpService As ExportacoesService = New ExportacoesService
                Dim vinc As New Me_Acesso(FKVinculo)

                Select Case vinc.CodVinc
                    ' This case starts from the list returned by DaListaCodCategoriasME_Docentes
                    ' and appends 39, 40 and 41 to that same list object. Every other case uses
                    ' negative codes.
                    Case 10010 '01 - Trabalhador contrato continente
                        ListCodsMe = ExpService.DaListaCodCategoriasME_Docentes()
                        ListCodsMe.Add(39)
                        ListCodsMe.Add(40)
                        ListCodsMe.Add(41)


                    Case 10020 '02 - Trabalhador colocado em escola em regime de quadro de zona pedagogica excedentaria
                        ListCodsMe.AddRange(New List(Of Int32) From {-9420, -9410, -9400, -9390, -9380, -9370, -9360, -9350, -9340, -9330, -9320, -9310})

                    Case 10030 '03 - Trabalhador pertencente ao Quadro da região
                        ListCodsMe.AddRange(New List(Of Int32) From {-9460, -9450, -9440, -9430})

                    Case 10040 '04 - Trabalhador Contratado em Substituição 
                        ListCodsMe.AddRange(New List(Of Int32) From {-9240, -9230})
                    Case 10050 '05 - Trabalhador colocado em regime de termo nas escolas
                        'CATEGORIAS Docente
                        ListCodsMe.AddRange(New List(Of Int32) From {-9300, -9290, -9280, -9270, -9260, -9250, -9220, -9210, -9200, -9190, -9180, -9170, -9160, -9150, -9140, -9130, -9120, -9110, -9100, -9090, -9080, -9070, -9060, -9050, -9040, -9030, -9020, -9010, -9000, -9470, -9480})

                    Case 10060 '06 - Trabalhador Coloca no servico da Reforma Administrativa
                        'CATEGOIRAS de Não docente
                        ListCodsMe.AddRange(New List(Of Int32) From {-9670, -9680, -9690})
                    Case 10070 '07 - Trabalhador colocado no MED Serviços centrais
                        ListCodsMe.AddRange(New List(Of Int32) From {-9490, -9500, -9510, -9520, -9530, -9540, -9550, -9560, -9570, -9580, -9590, -9600})
                    Case 10080 '08 - Trabalhador colocado IFC
                        ListCodsMe.AddRange(New List(Of Int32) From {-9650})
                    Case 10090 '09 - Tarefeiro
                        ListCodsMe.AddRange(New List(Of Int32) From {-9660})
                    Case Else
                        Return lst
                End Select


                ' Every case that reaches here has at least one code, so the IN list built below
                ' is never empty.
                Dim strSQL As String = DB.Select().From(CategoriaProfissional.Schema).BuildSqlStatement
                strSQL &= "WHERE (" & CategoriaProfissional.Columns.Docente & " = @Docente) "
                strSQL &= " And (" & CategoriaProfissional.Columns.CodME & " In " & GLOBAL_.UtilService.BuildIN(ListCodsMe, "") & ") "
                strSQL &= "Order BY " & CategoriaProfissional.Columns.Categoria & " "
                Dim CategProfDT As DataTable = SQL.Q(BdItem.PESSOAL, strSQL, SQL.Parameter("Docente", Docente))

                For Each dr As DataRow In CategProfDT.Rows
                    lst.Add(New DTOCategoriaProfissional(dr.Try("PK_CategoriaProfissional", 0), dr.Try("Sigla", ""), dr.Try("Categoria", ""), dr.Try("Docente", False)))
                Next

                Return lst
            Else
                Return lst
            End If

        End Function

        ''' <summary>
        ''' 01 - Trabalhador com contrato no continente    10010
        ''' </summary>
        ''' <param name="FKVinculo"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function CheckVinculoQuadroContratoContinente(ByVal FKVinculo As Integer) As Boolean
            ' Zero skips the lookup. A vínculo record that does not load (IsNew) also returns
            ' False.
            If FKVinculo <> 0 Then
                Dim vinc As New Me_Acesso(FKVinculo)
                'Valores guardados no js
                '01 - Trabalhador com contrato no continente 10010
                If Not vinc.IsNew Then
                    Return vinc.CodVinc = 10010
                Else
                    Return False
                End If
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' verifica se o docente pertende ao quadro de zona pedagógica excedentária ou quadro da região
        ''' </summary>
        ''' <param name="FKVinculo"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function CheckVinculoDocentesQuadroResidual(ByVal FKVinculo As Integer) As Boolean
            If FKVinculo <> 0 Then
                Dim vinc As New Me_Acesso(FKVinculo)
                'Valores guardados no js
                '02 - Trabalhador colocado em escola em regime de quadro de zona pedagógica excedentária
                '03 - Trabalhador pertencente ao Quadro da região
                If Not vinc.IsNew Then
                    ' The same rule applies: zero or an unloaded record gives False. 10020 and
                    ' 10030 are the codes that GetListaCategoriasProfissionais handles as cases 02
                    ' and 03.
                    Return (vinc.CodVinc.IsIn(10020, 10030))
                Else
                    Return False
                End If
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Verifica se é docente quadro residual_Psicologa. Util para se ler das tabelas de docentes ou Ntdocentes
        ''' </summary>
        ''' <param name="FKVinculo"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function CheckVinculoDocQuadroResidual_Psicologa(ByVal FKVinculo As Integer) As Boolean
            If FKVinculo <> 0 Then
                Dim vinc As New Me_Acesso(FKVinculo)
                'Valores guardados no js
                '02 - Trabalhador colocado em escola em regime de quadro de zona pedagógica excedentária
                '03 - Trabalhador pertencente ao Quadro da região
                If Not vinc.IsNew Then
                    ' 10070 is the code listed in GetListaCategoriasProfissionais for MED central
                    ' services.
                    Return (vinc.CodVinc.IsIn(10020, 10030, 10070))  'vinculo 10070 é da psicologa
                Else
                    Return False
                End If
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' verifica se o docente pertende a algum dos quadros
        ''' </summary>
        ''' <param name="FKVinculo"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function CheckVinculoDocentesQuadroResidual_ContrLocal(ByVal FKVinculo As Integer) As Boolean
            If FKVinculo <> 0 Then
                Dim vinc As New Me_Acesso(FKVinculo)
                'Valores guardados no js
                '02 - Trabalhador colocado em escola em regime de quadro de zona pedagógica excedentária
                '03 - Trabalhador pertencente ao Quadro da região
                '05 - Trabalhador colocado em regime de termo nas escolas
                If Not vinc.IsNew Then
                    Return (vinc.CodVinc.IsIn(10020, 10030, 10050))
                Else
                    Return False
                End If
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' verifica se o docente pertende a algum dos quadros
        ''' </summary>
        ''' <param name="FKVinculo"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function CheckVinculoDocQuadroResid_Biblotec_Psicologa(ByVal FKVinculo As Integer) As Boolean
            If FKVinculo <> 0 Then
                Dim vinc As New Me_Acesso(FKVinculo)
                'Valores guardados no js
                '02 - Trabalhador colocado em escola em regime de quadro de zona pedagógica excedentária
                '03 - Trabalhador pertencente ao Quadro da região
                '05 - Trabalhador colocado em regime de termo nas escolas
                'Bilbiotecaria
                If Not vinc.IsNew Then
                    ' 10070 and 10080 are the codes GetListaCategoriasProfissionais lists for MED
                    ' central services and IFC.
                    Return (vinc.CodVinc.IsIn(10020, 10030, 10070, 10080))
                Else
                    Return False
                End If
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' verifica se o docente tem escaloes ou nao
        ''' </summary>
        ''' <param name="FKCategoriaProf"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function CheckCategoriaProfSemEscaloes(ByVal FKCategoriaProf As Integer) As Boolean
            ' Zero skips the lookup, and an unloaded category returns False.
            If FKCategoriaProf <> 0 Then
                Dim CategProf As New CategoriaProfissional(FKCategoriaProf)
                'Valores guardados no js
                'Doscente -9300: - Professor Titular 
                ' Nao Docente Colocado na RA -9650, '-9660, -9670, -9680, -9690
                If Not CategProf.IsNew Then
                    ' The first six codes are the first six docente codes allowed for contract
                    ' 10050. -9650, -9660 and -9670 to -9690 are the codes allowed for contracts
                    ' 10080, 10090 and 10060.
                    Return (CategProf.CodME.IsIn(-9300, -9290, -9280, -9270, -9260, -9250, -9650, -9660, -9670, -9680, -9690))
                Else
                    Return False
                End If
            Else
                Return False
            End If

        End Function

        ''' <summary>
        ''' verifica se é presidentes de mesa de voto e restantes funções
        ''' </summary>
        ''' <param name="FKCategoriaProfissional"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function CheckPessoalOrgaosSociais(ByVal FKCategoriaProfissional As Integer) As Boolean
            ' This method has no zero guard. The constructor is called for any value, and only
            ' IsNew decides the False result.
            Dim CategProf As New CategoriaProfissional(FKCategoriaProfissional)
            ' Nao Docente Colocado na RA -9670, '-9680, -9690
            If Not CategProf.IsNew Then
                ' These are the three category codes allowed for contract 10060.
                Return (CategProf.CodME.IsIn(-9670, -9680, -9690))
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' verifica se o docente tem vinculo especifico para tarefeiro
        ''' </summary>
        ''' <param name="FKVinculo"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function CheckVinculoPrestacaoServicos(ByVal FKVinculo As Integer) As Boolean
            ' Zero skips the lookup, and an unloaded record returns False.
            If FKVinculo <> 0 Then
                Dim vinc As New Me_Acesso(FKVinculo)
                'Valores guardados no js
                '09 - Tarefeiro 10090
                If Not vinc.IsNew Then
                    ' 10090 is the contract code whose category list in
                    ' GetListaCategoriasProfissionais holds only -9660.
                    Return (vinc.CodVinc.IsIn(10090))
                Else
                    Return False
                End If
            Else
                Return False
            End If
        End Function

#End Region

    End Class

End Namespace
