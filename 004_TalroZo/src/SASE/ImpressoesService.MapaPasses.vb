' Builds two report data sets for the SASE printing service. ImprimirMapaST04 counts the transport
' passes that students of one school picked up in each month of a quarter. It groups them into
' four modalities by the operator's transport type and into five school-year groups, and splits
' each by whether the student's MISI parish lies in the school's concelho. To do so it reads
' parishes from the MISI database and transport records from the SASE database, and calls
' TransportesService and MISIService. PreencheTabelaSS13 lists a candidature's book and material
' movements and sets them against the subsidy for its escalão to give a balance. The two methods
' share no state.
Imports System.Collections.Generic
Imports System.ComponentModel.DataAnnotations
Imports System.Data
Imports ICSharpCode.SharpZipLib.Core
Imports ICSharpCode.SharpZipLib.Zip
Imports galnevex.endpoint.api
Imports i9.GOOBSI
Imports i9.relatorios.consulta
Imports i9.Services
Imports InovarDal
Imports InovarDal.DALSASE
Imports InovarDal.SubSonicHelper
Imports InovarDal.Utils
Imports MilaLia.Core
Imports MilaLia.Core.Dates
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Utils
Imports MilaLia.Core.Web
Imports MilaLia.Reporting
Imports MilaLia.E360WsProxy
Imports MilaLia.Profissional
Imports BelmeRex.API
Imports Relatorios.Alunos
Imports Relatorios.Common
Imports Relatorios.EFA
Imports Relatorios.Profissional
Imports SubSonic
Imports MilaLia.Notificacoes
Imports System.Data.SqlClient

Namespace SASE
Partial Public Class ImpressoesService
    ''' <summary>
    ''' Returns four rows per month of the quarter in dto.Trimestre, in month order. A student
    ''' counts as local when MISIService maps them to a parish of the concelho IDConcelhoEscola.
    ''' Every other student counts in the OutroConc columns.
    ''' </summary>
    Public Function ImprimirMapaST04(dto As DALDTOsSASE.DTOAnoEconomicoTrimestre, IDEscola As Integer, AnoLectivo As Integer, IDConcelhoEscola As Integer) As DataTable
        Dim ServicoTransporte As New TransportesService
        ' Calendar month numbers of the quarter, filled by the Select on dto.Trimestre further
        ' down.
        Dim lstidMeses As New List(Of Integer)
        ' Primary keys of the MISI parishes in the school's concelho. A student is local only when
        ' their parish id is in this list.
        Dim lstFregic As New List(Of Integer)
        ' Criação do objeto de utilidade
        Dim UtilService As New TalroZo.GLOBAL_.UtilService
        Dim MisiService As New MISIService

        '' 1 - obter lista de freguesias misi
        '' ------------------------------
        Dim ConcMisi As DALMISI.Concelhos_Misi = New DALMISI.Concelhos_Misi(IDConcelhoEscola)
        Dim QueryFreguesiasMisi As String

        QueryFreguesiasMisi = DALMISI.DB.Select(DALMISI.Freguesias_Misi.Columns.Pk_FreguesiasMISI).From(DALMISI.Freguesias_Misi.Schema).BuildSqlStatement
        ' The WHERE text is appended to the SQL that SubSonic built. CodConc is sent as a query
        ' parameter rather than joined into the text.
        QueryFreguesiasMisi &= "WHERE (LEFT(" & DALMISI.Freguesias_Misi.Columns.CodFreg & ", 4) = @CodConc)"

        ' obter tabela de freguesias
        Dim dtFreguesiasMisi As DataTable

        ' Runs on the MISI connection, not the SASE one, because the parish table lives there.
        dtFreguesiasMisi = MilaLia.Core.SQL.Q(ConnString.SubsonicProviderHelpers.Misi, QueryFreguesiasMisi, MilaLia.Core.SQL.Parameter("CodConc", ConcMisi.CodConc))
        For Each dr As DataRow In dtFreguesiasMisi.Rows
            lstFregic.Add(dr(DALMISI.Freguesias_Misi.Columns.Pk_FreguesiasMISI))
        Next
        ' Students of this school and year whose parish is local. It is filled from every
        ' transport record, so an id can repeat, which does not affect the Contains checks below.
        Dim lstIDAlunosValidos As New List(Of Integer)

        ' One row per transport record of the school and school year, holding only the student id.
        Dim dt = DALSASE.DB.Select(FichaTransporte.Columns.Fk_Aluno).From(FichaTransporte.Schema).Where(FichaTransporte.Columns.Fk_Escola).IsEqualTo(IDEscola).And(FichaTransporte.Columns.AnoLectivo).IsEqualTo(AnoLectivo).ExecuteDataSet.Tables(0)
        ' Distinct ids go to MISIService so each student is looked up once.
        Dim dtfilter = dt.Distinct(FichaTransporte.Columns.Fk_Aluno)

        Dim lstFinal = dtfilter.ToList(Of Integer)

        ' Maps student id to MISI parish id. Students missing from this map never reach
        ' lstIDAlunosValidos, so their passes are counted as from another concelho.
        Dim DicIDAlunoIDfregesia = MisiService.GetDicIDAlunoIdFregesia(lstFinal)

        For Each dr As DataRow In dt.Rows
            If DicIDAlunoIDfregesia.ContainsKey(dr("FK_Aluno")) Then
                If lstFregic.Contains(DicIDAlunoIDfregesia.Item((dr("FK_Aluno")))) Then
                    lstIDAlunosValidos.Add(dr("FK_Aluno"))
                End If
            End If
        Next

        Dim LstidTransportadoraCP As New List(Of Integer)
        Dim LstidTransportadoraEG As New List(Of Integer)
        Dim LstidTransportadoraEPE As New List(Of Integer)
        Dim LstidTransportadoraPT As New List(Of Integer)

        dt = DALSASE.DB.Select().From(Empresa.Schema).ExecuteDataSet.Tables(0)
        For Each dr As DataRow In dt.Rows
            ' FK_TipoTransporte decides the modality row. Type 1 goes to Carreira Pública, 2 to
            ' Autocarros ou Carrinhas de Aluguer, 3 to Táxis and 4 to Veículos Camarários.
            ' Operators of any other type are in no list, and their passes add to no counter.
            Select Case CInt(dr("FK_TipoTransporte"))
                Case 1
                    LstidTransportadoraCP.Add(dr("PK_Empresa"))
                Case 2
                    LstidTransportadoraEG.Add(dr("PK_Empresa"))
                Case 3
                    LstidTransportadoraEPE.Add(dr("PK_Empresa"))
                Case 4
                    LstidTransportadoraPT.Add(dr("PK_Empresa"))
            End Select
        Next
        ' Column order matters because rows are added by position. TotalConc and TotalOutroConc
        ' hold the sums of the five local and the five other-concelho counters of the modality.
        Dim dtFinal As New DataTable
        dtFinal.Columns.Add("Mes", GetType(String))
        dtFinal.Columns.Add("Modalidade", GetType(String))
        dtFinal.Columns.Add("TotalConc", GetType(Integer))
        dtFinal.Columns.Add("TotalOutroConc", GetType(Integer))
        dtFinal.Columns.Add("Conc1", GetType(Integer))
        dtFinal.Columns.Add("OutroConc1", GetType(Integer))
        dtFinal.Columns.Add("Conc2", GetType(Integer))
        dtFinal.Columns.Add("OutroConc2", GetType(Integer))
        dtFinal.Columns.Add("Conc3", GetType(Integer))
        dtFinal.Columns.Add("OutroConc3", GetType(Integer))
        dtFinal.Columns.Add("ConcSec", GetType(Integer))
        dtFinal.Columns.Add("OutroConcSec", GetType(Integer))
        dtFinal.Columns.Add("ConcPre", GetType(Integer))
        dtFinal.Columns.Add("OutroConcPre", GetType(Integer))
        dtFinal.AcceptChanges()
        ' Preencher a lista de meses
        Select Case dto.Trimestre
            ' Quarter 1 gives months 1 to 3, 2 gives 4 to 6, 3 gives only 7 and 8, and 4 gives 9
            ' to 12. Any other value leaves the list empty, and the table comes back with columns
            ' but no rows.
            Case 1

                lstidMeses.Add(1)
                lstidMeses.Add(2)
                lstidMeses.Add(3)
            Case 2

                lstidMeses.Add(4)
                lstidMeses.Add(5)
                lstidMeses.Add(6)
            Case 3

                lstidMeses.Add(7)
                lstidMeses.Add(8)
            Case 4
                lstidMeses.Add(9)
                lstidMeses.Add(10)
                lstidMeses.Add(11)
                lstidMeses.Add(12)

        End Select

        ' Each month is handled on its own: counters start at zero, that month's passes are read,
        ' and four rows are appended. Quarter 4, for example, yields 4 months × 4 modalities = 16
        ' rows.
        For i As Integer = 0 To lstidMeses.Count - 1

            ' This name fills the Mes column of all four rows of the month.
            Dim NomeMes As String = UtilService.DaNomeMes(lstidMeses(i), False)

            ' Each pass item supplies FK_Aluno, FK_AnoEscolar, FK_Transportadora and
            ' LevantouPasse_DoMes, which drive all the counting below.
            Dim lsTransportes = ServicoTransporte.GetListaPassesParaMes(IDEscola, lstidMeses(i), AnoLectivo, True, "")
            ' Detalhe por modalidade
            ' Carreira Pública
            ' Autocarros ou Carrinhas de Aluguer
            ' Taxis
            ' Veiculos Camarários

            '' 1 - Carreira Pública
            '' ----------------------------------
            Dim TotalCPSec As Integer = 0
            ' Each modality has ten counters: five school-year groups, each split into local and
            ' other concelho. They are declared inside the month loop so every month restarts at
            ' zero.
            Dim TotalCPSecOutroConcealho As Integer = 0
            Dim TotalCPConcelho As Integer = 0
            Dim TotalCP1CEB As Integer = 0
            Dim TotalCP2CEB As Integer = 0
            Dim TotalCP2CEBOutroConcelho As Integer = 0
            Dim TotalCPEscolar As Integer = 0
            Dim TotalCPEscolarOutroConcelho As Integer = 0
            Dim TotalCPConcelhoOutroConcelho As Integer = 0
            Dim TotalCP1CEBOutroConcelho As Integer = 0
            '' 2 - Autocarros ou Carrinhas de Aluguer
            '' ----------------------------------
            Dim TotalAutocarroSec As Integer = 0
            Dim TotalAutocarroSecOutroConcealho As Integer = 0
            Dim TotalAutocarroConcelho As Integer = 0
            Dim TotalAutocarroConcelhoOutroConcelho As Integer = 0
            Dim TotalAutocarro1CEB As Integer = 0
            Dim TotalAutocarro1CEBOutroConcelho As Integer = 0
            Dim TotalAutocarro2CEB As Integer = 0
            Dim TotalAutocarro2CEBOutroConcelho As Integer = 0
            Dim TotalAutocarroEscolar As Integer = 0
            Dim TotalAutocarroEscolarOutroConcelho As Integer = 0
            '' 3 - Taxis
            '' ---------------------------------
            Dim TotalTaxiSec As Integer = 0
            Dim TotalTaxiSecOutroConcealho As Integer = 0
            Dim TotalTaxiConcelho As Integer = 0
            Dim TotalTaxiConcelhoOutroConcelho As Integer = 0
            Dim TotalTaxi1CEB As Integer = 0
            Dim TotalTaxi1CEBOutroConcelho As Integer = 0
            Dim TotalTaxi2CEB As Integer = 0
            Dim TotalTaxi2CEBOutroConcelho As Integer = 0
            Dim TotalTaxiEscolar As Integer = 0
            Dim TotalTaxiEscolarOutroConcelho As Integer = 0
            '' 4 - Veículo Camarário
            '' ---------------------------------
            Dim TotalVeiculoCamarioSec As Integer = 0
            Dim TotalVeiculoCamarioSecOutroConcealho As Integer = 0
            Dim TotalVeiculoCamarioConcelho As Integer = 0
            Dim TotalVeiculoCamarioConcelhoOutroConcelho As Integer = 0
            Dim TotalVeiculoCamario1CEB As Integer = 0
            Dim TotalVeiculoCamario1CEBOutroConcelho As Integer = 0
            Dim TotalVeiculoCamario2CEB As Integer = 0
            Dim TotalVeiculoCamario2CEBOutroConcelho As Integer = 0
            Dim TotalVeiculoCamarioEscolar As Integer = 0
            Dim TotalVeiculoCamarioEscolarOutroConcelho As Integer = 0
            ' Each pass adds to at most one counter. FK_AnoEscolar picks the group,
            ' lstIDAlunosValidos picks local or other concelho, and the first operator list
            ' holding FK_Transportadora picks the modality, checked in the order CP, EG, EPE, PT.
            For Each passe In lsTransportes
                ' Verificar se o passe foi levantado
                If Not passe.LevantouPasse_DoMes Then

                Else
                    ' Only passes picked up in the month reach this point; the empty branch above
                    ' skips the rest. FK_AnoEscolar values not listed in any Case are not counted.
                    Select Case passe.FK_AnoEscolar
                        Case 1, 2, 3, 4
                            ' The local test is per student, not per pass, so every picked-up pass
                            ' of a local student lands in the local counters.
                            If lstIDAlunosValidos.Contains(passe.FK_Aluno) Then
                                ' Select Case True runs the first Case whose expression is True.
                                ' An operator in none of the four lists matches no Case.
                                Select Case True
                                    Case LstidTransportadoraCP.Contains(passe.FK_Transportadora)
                                        TotalCPEscolar += 1
                                    Case LstidTransportadoraEG.Contains(passe.FK_Transportadora)
                                        TotalAutocarroEscolar += 1
                                    Case LstidTransportadoraEPE.Contains(passe.FK_Transportadora)
                                        TotalTaxiEscolar += 1
                                    Case LstidTransportadoraPT.Contains(passe.FK_Transportadora)
                                        TotalVeiculoCamarioEscolar += 1
                                End Select
                            Else
                                Select Case True
                                    Case LstidTransportadoraCP.Contains(passe.FK_Transportadora)
                                        TotalCPEscolarOutroConcelho += 1
                                    Case LstidTransportadoraEG.Contains(passe.FK_Transportadora)
                                        TotalAutocarroEscolarOutroConcelho += 1
                                    Case LstidTransportadoraEPE.Contains(passe.FK_Transportadora)
                                        TotalTaxiEscolarOutroConcelho += 1
                                    Case LstidTransportadoraPT.Contains(passe.FK_Transportadora)
                                        TotalVeiculoCamarioEscolarOutroConcelho += 1
                                End Select
                            End If

                        ' School years 5 to 8 feed the ...Sec counters, which end up in the Conc1
                        ' and OutroConc1 columns.
                        Case 5, 6, 7, 8
                            If lstIDAlunosValidos.Contains(passe.FK_Aluno) Then
                                Select Case True
                                    Case LstidTransportadoraCP.Contains(passe.FK_Transportadora)
                                        TotalCPSec += 1
                                    Case LstidTransportadoraEG.Contains(passe.FK_Transportadora)
                                        TotalAutocarroSec += 1
                                    Case LstidTransportadoraEPE.Contains(passe.FK_Transportadora)
                                        TotalTaxiSec += 1
                                    Case LstidTransportadoraPT.Contains(passe.FK_Transportadora)
                                        TotalVeiculoCamarioSec += 1
                                End Select
                            Else
                                Select Case True
                                    Case LstidTransportadoraCP.Contains(passe.FK_Transportadora)
                                        TotalCPSecOutroConcealho += 1
                                    Case LstidTransportadoraEG.Contains(passe.FK_Transportadora)
                                        TotalAutocarroSecOutroConcealho += 1
                                    Case LstidTransportadoraEPE.Contains(passe.FK_Transportadora)
                                        TotalTaxiSecOutroConcealho += 1
                                    Case LstidTransportadoraPT.Contains(passe.FK_Transportadora)
                                        TotalVeiculoCamarioSecOutroConcealho += 1
                                End Select
                            End If
                        ' These ids feed the ...Concelho counters, which end up in the Conc2 and
                        ' OutroConc2 columns.
                        Case 9, 10, 18, 19, 20, 48, 50, 51
                            If lstIDAlunosValidos.Contains(passe.FK_Aluno) Then
                                Select Case True
                                    Case LstidTransportadoraCP.Contains(passe.FK_Transportadora)
                                        TotalCPConcelho += 1
                                    Case LstidTransportadoraEG.Contains(passe.FK_Transportadora)
                                        TotalAutocarroConcelho += 1
                                    Case LstidTransportadoraEPE.Contains(passe.FK_Transportadora)
                                        TotalTaxiConcelho += 1
                                    Case LstidTransportadoraPT.Contains(passe.FK_Transportadora)
                                        TotalVeiculoCamarioConcelho += 1
                                End Select
                            Else
                                Select Case True
                                    Case LstidTransportadoraCP.Contains(passe.FK_Transportadora)
                                        TotalCPConcelhoOutroConcelho += 1
                                    Case LstidTransportadoraEG.Contains(passe.FK_Transportadora)
                                        TotalAutocarroConcelhoOutroConcelho += 1
                                    Case LstidTransportadoraEPE.Contains(passe.FK_Transportadora)
                                        TotalTaxiConcelhoOutroConcelho += 1
                                    Case LstidTransportadoraPT.Contains(passe.FK_Transportadora)
                                        TotalVeiculoCamarioConcelhoOutroConcelho += 1
                                End Select
                            End If
                        ' These ids feed the ...1CEB counters, which end up in the Conc3 and
                        ' OutroConc3 columns.
                        Case 11, 12, 13, 21, 22, 23, 49, 52, 53, 54, 55, 56

                            If lstIDAlunosValidos.Contains(passe.FK_Aluno) Then
                                Select Case True
                                    Case LstidTransportadoraCP.Contains(passe.FK_Transportadora)
                                        TotalCP1CEB += 1
                                    Case LstidTransportadoraEG.Contains(passe.FK_Transportadora)
                                        TotalAutocarro1CEB += 1
                                    Case LstidTransportadoraEPE.Contains(passe.FK_Transportadora)
                                        TotalTaxi1CEB += 1
                                    Case LstidTransportadoraPT.Contains(passe.FK_Transportadora)
                                        TotalVeiculoCamario1CEB += 1
                                End Select
                            Else
                                Select Case True
                                    Case LstidTransportadoraCP.Contains(passe.FK_Transportadora)
                                        TotalCP1CEBOutroConcelho += 1
                                    Case LstidTransportadoraEG.Contains(passe.FK_Transportadora)
                                        TotalAutocarro1CEBOutroConcelho += 1
                                    Case LstidTransportadoraEPE.Contains(passe.FK_Transportadora)
                                        TotalTaxi1CEBOutroConcelho += 1
                                    Case LstidTransportadoraPT.Contains(passe.FK_Transportadora)
                                        TotalVeiculoCamario1CEBOutroConcelho += 1
                                End Select
                            End If
                        ' These ids feed the ...2CEB counters, which end up in the ConcSec and
                        ' OutroConcSec columns. School years 1 to 4 above feed ...Escolar, which
                        ' ends up in ConcPre.
                        Case 14, 15, 16, 42, 43, 44, 45
                            If lstIDAlunosValidos.Contains(passe.FK_Aluno) Then
                                Select Case True
                                    Case LstidTransportadoraCP.Contains(passe.FK_Transportadora)
                                        TotalCP2CEB += 1
                                    Case LstidTransportadoraEG.Contains(passe.FK_Transportadora)
                                        TotalAutocarro2CEB += 1
                                    Case LstidTransportadoraEPE.Contains(passe.FK_Transportadora)
                                        TotalTaxi2CEB += 1
                                    Case LstidTransportadoraPT.Contains(passe.FK_Transportadora)
                                        TotalVeiculoCamario2CEB += 1
                                End Select
                            Else
                                Select Case True
                                    Case LstidTransportadoraCP.Contains(passe.FK_Transportadora)
                                        TotalCP2CEBOutroConcelho += 1
                                    Case LstidTransportadoraEG.Contains(passe.FK_Transportadora)
                                        TotalAutocarro2CEBOutroConcelho += 1
                                    Case LstidTransportadoraEPE.Contains(passe.FK_Transportadora)
                                        TotalTaxi2CEBOutroConcelho += 1
                                    Case LstidTransportadoraPT.Contains(passe.FK_Transportadora)
                                        TotalVeiculoCamario2CEBOutroConcelho += 1
                                End Select
                            End If
                    End Select
                End If
            Next

            ' After Mes and Modalidade, values fill columns by position: first the two totals,
            ' then the pairs in the order Sec, Concelho, 1CEB, 2CEB, Escolar. For example, 3 CP
            ' passes of local students in years 1 to 4 plus 2 in years 5 to 8 give TotalConc 5,
            ' Conc1 2 and ConcPre 3.
            dtFinal.Rows.Add(NomeMes, "Carreira Pública", TotalCPSec + TotalCPConcelho + TotalCP1CEB + TotalCP2CEB + TotalCPEscolar, TotalCPSecOutroConcealho + TotalCPConcelhoOutroConcelho + TotalCP1CEBOutroConcelho + TotalCP2CEBOutroConcelho + TotalCPEscolarOutroConcelho,
                             TotalCPSec, TotalCPSecOutroConcealho,
                             TotalCPConcelho, TotalCPConcelhoOutroConcelho,
                             TotalCP1CEB, TotalCP1CEBOutroConcelho,
                             TotalCP2CEB, TotalCP2CEBOutroConcelho,
                             TotalCPEscolar, TotalCPEscolarOutroConcelho)

            ' Same column layout as the Carreira Pública row, built from operators of transport
            ' type 2.
            dtFinal.Rows.Add(NomeMes, "Autocarros ou Carrinhas de Aluguer", TotalAutocarroSec + TotalAutocarroConcelho + TotalAutocarro1CEB + TotalAutocarro2CEB + TotalAutocarroEscolar, TotalAutocarroSecOutroConcealho + TotalAutocarroConcelhoOutroConcelho + TotalAutocarro1CEBOutroConcelho + TotalAutocarro2CEBOutroConcelho + TotalAutocarroEscolarOutroConcelho,
                 TotalAutocarroSec, TotalAutocarroSecOutroConcealho,
                 TotalAutocarroConcelho, TotalAutocarroConcelhoOutroConcelho,
                 TotalAutocarro1CEB, TotalAutocarro1CEBOutroConcelho,
                 TotalAutocarro2CEB, TotalAutocarro2CEBOutroConcelho,
                 TotalAutocarroEscolar, TotalAutocarroEscolarOutroConcelho)

            ' Same layout, built from operators of transport type 3.
            dtFinal.Rows.Add(NomeMes, "Táxis", TotalTaxiSec + TotalTaxiConcelho + TotalTaxi1CEB + TotalTaxi2CEB + TotalTaxiEscolar, TotalTaxiSecOutroConcealho + TotalTaxiConcelhoOutroConcelho + TotalTaxi1CEBOutroConcelho + TotalTaxi2CEBOutroConcelho + TotalTaxiEscolarOutroConcelho,
                 TotalTaxiSec, TotalTaxiSecOutroConcealho,
                 TotalTaxiConcelho, TotalTaxiConcelhoOutroConcelho,
                 TotalTaxi1CEB, TotalTaxi1CEBOutroConcelho,
                 TotalTaxi2CEB, TotalTaxi2CEBOutroConcelho,
                 TotalTaxiEscolar, TotalTaxiEscolarOutroConcelho)

            ' Same layout, built from operators of transport type 4.
            dtFinal.Rows.Add(NomeMes, "Veículos Camarários", TotalVeiculoCamarioSec + TotalVeiculoCamarioConcelho + TotalVeiculoCamario1CEB + TotalVeiculoCamario2CEB + TotalVeiculoCamarioEscolar, TotalVeiculoCamarioSecOutroConcealho + TotalVeiculoCamarioConcelhoOutroConcelho + TotalVeiculoCamario1CEBOutroConcelho + TotalVeiculoCamario2CEBOutroConcelho + TotalVeiculoCamarioEscolarOutroConcelho,
             TotalVeiculoCamarioSec, TotalVeiculoCamarioSecOutroConcealho,
             TotalVeiculoCamarioConcelho, TotalVeiculoCamarioConcelhoOutroConcelho,
             TotalVeiculoCamario1CEB, TotalVeiculoCamario1CEBOutroConcelho,
             TotalVeiculoCamario2CEB, TotalVeiculoCamario2CEBOutroConcelho,
             TotalVeiculoCamarioEscolar, TotalVeiculoCamarioEscolarOutroConcelho)

            ' Marks this month's rows as unchanged, so the returned table carries no pending row
            ' changes.
            dtFinal.AcceptChanges()
        Next


        ' Rows come out ordered by month, and within each month in the fixed modality order CP,
        ' Autocarros, Táxis, Veículos Camarários.
        Return dtFinal
    End Function

    ''' <summary>
    ''' idcandidatura selects the movements, while escalao and idano select the subsidy amounts.
    ''' Returns a two-item list: the usage table first and the one-row subsidy and balance table
    ''' second.
    ''' </summary>
    Public Function PreencheTabelaSS13(idcandidatura As Integer, escalao As Integer, idano As Integer) As List(Of DataTable)
        ' One row per movement. Its amount goes in Livros or in Material, and the other column
        ' holds 0.
        Dim dtTabelaUtilizacao As DataTable = New DataTable()
        'define as colunas
        dtTabelaUtilizacao.Columns.Add("DataFormatada", GetType(DateTime))
        dtTabelaUtilizacao.Columns.Add("Livros", GetType(Double))
        dtTabelaUtilizacao.Columns.Add("Material", GetType(Double))

        ' Receives exactly one row: the subsidy granted and what remains after every movement is
        ' subtracted.
        Dim dtTabelaValida As System.Data.DataTable = New System.Data.DataTable()
        'define as colunas
        dtTabelaValida.Columns.Add("SubsidioAtribuido", GetType(Double))
        dtTabelaValida.Columns.Add("Saldo", GetType(Double))


        Dim SubsidioAtribuido As Double = 0
        Dim Utilizados As Double = 0
        Dim autilizadoMaterial As Double = 0
        Dim autilizadoLivroTotal As Double = 0
        Dim autilizadoMaterialTotal As Double = 0

        ' Reads only the candidature's movements whose Fk_Bonificacao is 2 or 5, in the order the
        ' query returns them.
        Dim col = DALSASE.DB.Select().From(MovimentosContaCorrente.Schema).Where(MovimentosContaCorrente.Columns.Fk_Candidatura).IsEqualTo(idcandidatura).And(MovimentosContaCorrente.Columns.Fk_Bonificacao).In(2, 5).ExecuteAsCollection(Of MovimentosContaCorrenteCollection)()
        For Each item As MovimentosContaCorrente In col

            ' Reset on every movement so a row never carries the previous movement's amount into
            ' the wrong column.
            Utilizados = 0
            autilizadoMaterial = 0

            ' Bonificação 2 is material; given the In filter, any other movement is 5 and counts
            ' as books. Both running totals feed the balance.
            If item.Fk_Bonificacao = 2 Then
                autilizadoMaterial = item.Valor
                autilizadoMaterialTotal += item.Valor
            Else
                Utilizados = item.Valor
                autilizadoLivroTotal += item.Valor
            End If

            ' For example, a material movement of 12.5 adds the row (Data, 0, 12.5).
            dtTabelaUtilizacao.Rows.Add(item.Data, Utilizados, autilizadoMaterial)
        Next

        'os escaloes sao fixos e as bonificacões tbm
        Dim dt = DALSASE.DB.Select(BonificacoesEscalo.Columns.Valor & " Valor", Bonificaco.Columns.Pk_Bonificacao & " Tipo").From(BonificacoesEscalo.Schema).InnerJoin(Bonificaco.Pk_BonificacaoColumn, BonificacoesEscalo.Fk_BonificacaoColumn).Where(BonificacoesEscalo.Columns.Fk_Escalao).IsEqualTo(escalao).And(Bonificaco.Columns.TipoBonificacao).In(2, 3).And(BonificacoesEscalo.Columns.Fk_Ano).IsEqualTo(idano).ExecuteDataSet.Tables(0)
        ' The query above returns one row per amount set for this escalão and year whose
        ' TipoBonificacao is 2 or 3. Tipo holds the bonificação primary key, which the lines below
        ' match against 2 and 5.
        dt.UnNullify()

        '' Caso seja maior que 0 significa que tem direito a bonificcao
        If escalao <> 0 Then
            ' The subsidy is the first Valor with Tipo 2 plus the first with Tipo 5.
            ' FirstOrDefault yields 0 when no such row exists, so a missing amount drops out of
            ' the sum. When escalao is 0 this line is skipped and the subsidy stays 0. For
            ' example, Tipo 2 at 16 and Tipo 5 at 50 give 66.
            SubsidioAtribuido = If(escalao = 0, 0, dt.Select("Tipo = 2").Select(Function(x) CType(x("Valor"), Double)).FirstOrDefault + dt.Select("Tipo = 5").Select(Function(x) CType(x("Valor"), Double)).FirstOrDefault)
        End If

        ' Saldo is the subsidy minus all books and material used, and goes negative when usage
        ' exceeds the subsidy. For example, 66 granted with 30 in books and 20 in material used
        ' leaves 16.
        dtTabelaValida.Rows.Add(SubsidioAtribuido, SubsidioAtribuido - (autilizadoLivroTotal + autilizadoMaterialTotal))

        ' Callers rely on this order: the usage table at index 0 and the balance table at index 1.
        Return {dtTabelaUtilizacao, dtTabelaValida}.ToList
    End Function

End Class
End Namespace
