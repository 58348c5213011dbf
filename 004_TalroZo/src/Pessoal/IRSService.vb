' Returns the IRS file for a school and period, building and saving it first when none is stored
' yet. DaFicheiroIRS looks up an existing file id through DaIDFicheiroIRS. With Mes = 0 it
' computes annual values; otherwise it picks one of several monthly routines by year, month and
' the Angola flag. New values are saved through GravaFicheiroIRS with a service code from
' GetUltimoCodigoServicoFicheiroIRS. Whether new or already stored, the lines are then re-read
' from FicheiroIRSValore, mapped to DTOLinhaFicheiroIRS objects and wrapped with FicheiroIR header
' data in a DTOFicheiroIRS.
Imports SubSonic
Imports System.Data.SqlClient
Imports TalroZo.GLOBAL_.UtilService
Imports TalroZo.DALDTOs
Imports MilaLia.Core.Domain.Escola
Imports MilaLia.Core.Extensions
Imports TalroZo.Utilizador

Namespace Pessoal

    Partial Public Class IRSService

        '------------------------------------------------------------------------------------Obter Ficheiro IRS Registado
        Public Function DaFicheiroIRS(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer, ByVal MesBloqueado As Boolean, ByVal LogUtilizadorIP As String, ByVal Angola As Boolean) As DTOFicheiroIRS
            ' Built only at the end, after the file's rows have been read back from the database.
            Dim objDTOFicheiroIRS As DTOFicheiroIRS = Nothing
            ' Filled from the stored rows, not from the calculated list, so the result has the
            ' same shape for a reused file and a new one.
            Dim objListDTOLinhaFicheiroIRS As New List(Of DTOLinhaFicheiroIRS)

            Dim objUtilService As New GLOBAL_.UtilService
            ' Zero means no stored file. It stays zero when nothing exists and the calculation
            ' returns no lines, and the final query then runs with 0.
            Dim IDFicheiroIRS As Integer = 0
            Dim objDadosFicheiroIRS As DataSet
            ' Loaded from the final id only to supply the header's CodigoServico and Nif.
            Dim objFicheiroIRS As InovarDal.DALPESSOAL.FicheiroIR

            '------------------------------------------------------------------------------------Verifica se já existe algum Ficheiro Criado
            IDFicheiroIRS = DaIDFicheiroIRS(IDEscola, Ano, Mes)

            '------------------------------------------------------------------------------------Caso o Ficheiro ainda não exista calcula-o 
            If Mes = 0 Then
                '---------------------------------------------------------------------------------Anual
                If (IDFicheiroIRS = 0) Then
                    ' Annual files are computed only when none is stored. MesBloqueado is not
                    ' checked on this path, so a locked flag never blocks an annual file.
                    Dim ListaValoresIRS As List(Of DTOLinhaFicheiroIRS) = CalculaValoresFicheiroIRS_Anual(IDEscola, Ano)

                    '-----------------------------------------------------------------------------Grava o Ficheiro
                    If ListaValoresIRS.Count > 0 Then
                        Dim objEscola As New InovarDal.DALPESSOAL.Escola(IDEscola)
                        Dim CodigoServico As String = ""
                        ' The annual case uses the two-argument overload with no month, unlike the
                        ' monthly path below.
                        CodigoServico = GetUltimoCodigoServicoFicheiroIRS(IDEscola, Ano)

                        ' Zero as the first argument asks GravaFicheiroIRS to create a record. The
                        ' returned id replaces the zero so the load below finds the new lines.
                        IDFicheiroIRS = GravaFicheiroIRS(0, IDEscola, Ano, Mes, CodigoServico, objEscola.Nc, ListaValoresIRS, LogUtilizadorIP)
                    End If
                End If
            Else
                '---------------------------------------------------------------------------------Mensal
                If (IDFicheiroIRS = 0 And Not MesBloqueado) Then

                    ' Starts empty so the Count check below is valid on every branch.
                    Dim ListaValoresIRS As New List(Of DTOLinhaFicheiroIRS)


                    '*************************************************************************************************
                    ' CALCULO DO VALOR DO IRS 2014
                    '*************************************************************************************************

                    Dim MesAteJunho As Boolean = False

                    ' The five checks leave MesAteJunho True only for 2014 months 1 to 5. For
                    ' example, Ano 2014 with Mes 3 gives True, but Mes 6 or any other year leaves
                    ' it False.
                    If 2014 = Ano Then
                        If Mes = 1 Then ' Janeiro
                            MesAteJunho = True
                        End If

                        If Mes = 2 Then ' Fevereiro
                            MesAteJunho = True
                        End If

                        If Mes = 3 Then ' Março
                            MesAteJunho = True
                        End If

                        If Mes = 4 Then ' Abril
                            MesAteJunho = True
                        End If

                        If Mes = 5 Then ' Maio
                            MesAteJunho = True
                        End If

                    End If

                    '----------------------------------------------------------------------------Cálculo dos Valores do IRS
                    If (Angola) Then

                        ' The Angola flag takes precedence over every year-based rule, so the 2014
                        ' flag is ignored in that case.
                        ListaValoresIRS = New IRTService().CalculaValoresFicheiroIRS_Angola(IDEscola, Ano, Mes, 0)

                    Else

                        '*************************************************************************************************
                        ' CALCULO DO VALOR DO IRS 2014
                        '*************************************************************************************************


                        If (MesAteJunho) Then
                            ' ----------------------------------------------------------------------------UTILIZAR ALGORITMO ATÉ AO MES DE JUNHO DE 2014
                            ListaValoresIRS = CalculaValoresFicheiroIRS_MensalJanFevMarAbrMai_2014(IDEscola, Ano, Mes, 0)
                        Else

                            ' Reached for 2014 months 6 to 12 and for every other year. This
                            ' check, whose rule is in UtilVencimentosService, is tested before the
                            ' 2015 threshold, so it wins whenever both could apply.
                            Dim isVerAposJunho2014 = UtilVencimentosService.checkIRSAposJunho2014(Ano, Mes)
                            If isVerAposJunho2014 Then
                                'logica praticada a partir de Julho 2014 lx2014_m7
                                ListaValoresIRS = CalculaValoresFicheiroIRS_MensalAposJunho2014(IDEscola, Ano, Mes, 0)
                            Else
                                'lx2015
                                If Ano >= 2015 Then
                                    ' For example, Ano 2016 with Mes 3 lands here only if
                                    ' checkIRSAposJunho2014 returned False for that period.
                                    ListaValoresIRS = CalculaValoresFicheiroIRS_MensalAPartir2015(IDEscola, Ano, Mes, 0)
                                Else
                                    ' Remaining case: years before 2015 not claimed by the two
                                    ' 2014 rules.
                                    ListaValoresIRS = CalculaValoresFicheiroIRS_Mensal(IDEscola, Ano, Mes, 0)
                                End If

                            End If
                        End If


                        '*************************************************************************************************
                        ' END !CALCULO DO VALOR DO IRS 2014
                        '*************************************************************************************************

                    End If
                    '----------------------------------------------------------------------------Grava o Ficheiro
                    If ListaValoresIRS.Count > 0 Then
                        Dim objEscola As New InovarDal.DALPESSOAL.Escola(IDEscola)
                        Dim CodigoServico As String = ""
                        ' January has no earlier month in the same year, so its service code stays
                        ' empty. For example, Mes 4 takes the code of month 3 of the same year.
                        If Mes > 1 Then
                            CodigoServico = GetUltimoCodigoServicoFicheiroIRS(IDEscola, Ano, Mes - 1)
                        End If
                        ' Saved only when the calculation produced lines. Otherwise IDFicheiroIRS
                        ' stays zero and no file is created.
                        IDFicheiroIRS = GravaFicheiroIRS(0, IDEscola, Ano, Mes, CodigoServico, objEscola.Nc, ListaValoresIRS, LogUtilizadorIP)
                    End If
                End If
            End If

            '------------------------------------------------------------------------------------Carrega os Dados do Ficheiro
            objDadosFicheiroIRS = InovarDal.DALPESSOAL.DB.Select().From(InovarDal.DALPESSOAL.FicheiroIRSValore.Schema) _
            .Where(InovarDal.DALPESSOAL.FicheiroIRSValore.Columns.Fk_FicheiroIRS).IsEqualTo(IDFicheiroIRS) _
            .OrderAsc(InovarDal.DALPESSOAL.FicheiroIRSValore.Columns.NomeBeneficiario).OrderAsc(InovarDal.DALPESSOAL.FicheiroIRSValore.Columns.TipoRendimento) _
            .ExecuteDataSet()

            '------------------------------------------------------------------------------------Carrega todas as Linhas do Ficheiro
            For Each objRow As DataRow In objDadosFicheiroIRS.Tables(0).Rows
                '***************************************************************
                Dim _Contribuicoes As Double = Arredonda(objRow.Try("ContribuicoesCGA", 0.0) + objRow.Try("ContribuicoesADSE", 0.0) + objRow.Try("ContribuicoesSS", 0.0), 2)
                ' Each column is read with a typed default (0.0, 0, "" or False), so missing or
                ' null values do not stop the mapping. The contribution total above adds CGA, ADSE
                ' and SS and rounds the sum to two places.
                Dim _TributavelIRSSuplementar As Double = objRow.Try("TributavelIRSSupl", 0.0)
                Dim _DescontoIRSSuplementar As Double = objRow.Try("DescontoIRSSupl", 0.0)

                ' The Sujeitos, NaoSujeitos and Isentos groups each carry the same five
                ' components: rendimentos, IRS, contribuições, sindicatos and sobretaxa.
                Dim _TributavelSujeitos_Rendimentos As Double = objRow.Try("Sujeitos_Rendimentos", 0.0)
                Dim _TributavelSujeitos_IRS As Double = objRow.Try("Sujeitos_IRS", 0.0)
                Dim _TributavelSujeitos_Contribuicoes As Double = objRow.Try("Sujeitos_Contribuicoes", 0.0)
                Dim _TributavelSujeitos_Sindicatos As Double = objRow.Try("Sujeitos_Sindicatos", 0.0)
                Dim _TributavelSujeitos_Sobretaxa As Double = objRow.Try("Sujeitos_Sobretaxa", 0.0)

                Dim _TributavelNaoSujeitos_Rendimentos As Double = objRow.Try("NaoSujeitos_Rendimentos", 0.0)
                Dim _TributavelNaoSujeitos_IRS As Double = objRow.Try("NaoSujeitos_IRS", 0.0)
                Dim _TributavelNaoSujeitos_Contribuicoes As Double = objRow.Try("NaoSujeitos_Contribuicoes", 0.0)
                Dim _TributavelNaoSujeitos_Sindicatos As Double = objRow.Try("NaoSujeitos_Sindicatos", 0.0)
                Dim _TributavelNaoSujeitos_Sobretaxa As Double = objRow.Try("NaoSujeitos_Sobretaxa", 0.0)

                Dim _TributavelIsentos_Rendimentos As Double = objRow.Try("Isentos_Rendimentos", 0.0)
                Dim _TributavelIsentos_IRS As Double = objRow.Try("Isentos_IRS", 0.0)
                Dim _TributavelIsentos_Contribuicoes As Double = objRow.Try("Isentos_Contribuicoes", 0.0)
                Dim _TributavelIsentos_Sindicatos As Double = objRow.Try("Isentos_Sindicatos", 0.0)
                Dim _TributavelIsentos_Sobretaxa As Double = objRow.Try("Isentos_Sobretaxa", 0.0)

                ' Passed to the constructor after RegistoManual, so its position differs from its
                ' column order in the table.
                Dim _ContribuicoesFacultativas As Double = objRow.Try("ContribuicoesFacultativas", 0.0)
                ' RegistoManual and AlteracaoManual are separate flags, both copied from the row
                ' unchanged.
                Dim _RegistoManual As Boolean = objRow.Try("RegistoManual", False)

                ' Argument order must match the DTOLinhaFicheiroIRS constructor exactly. Several
                ' adjacent Double arguments mean a swap would still compile. Rows arrive ordered
                ' by NomeBeneficiario, then TipoRendimento, and that order is kept in the list.
                objListDTOLinhaFicheiroIRS.Add( _
                    New DTOLinhaFicheiroIRS( _
                            objRow.Try("PK_FicheiroIRSValor", 0), _
                            IDFicheiroIRS, _
                            objRow.Try("FK_Pessoal", 0), _
                            objRow.Try("NumeroProcesso", 0), _
                            objRow.Try("NomeBeneficiario", ""), _
                            objRow.Try("NIF", ""), _
                            objRow.Try("ValorAnosAnteriores", 0.0), _
                            objRow.Try("NumeroAnosAnteriores", 0), _
                            objRow.Try("RendimentosAno", 0.0), _
                            objRow.Try("RetencaoAno", 0.0), _
                            _TributavelIRSSuplementar, _
                            _DescontoIRSSuplementar, _
                            objRow.Try("ContribuicoesCGA", 0.0), _
                            objRow.Try("ContribuicoesADSE", 0.0), _
                            objRow.Try("ContribuicoesSS", 0.0), _
                            _Contribuicoes, _
                            objRow.Try("QuotizacaoSindicatos", 0.0), _
                            objRow.Try("TipoRendimento", ""), _
                            objRow.Try("LocalRendimento", ""), _
                            _TributavelSujeitos_Rendimentos, _
                            _TributavelSujeitos_IRS, _
                            _TributavelSujeitos_Contribuicoes, _
                            _TributavelSujeitos_Sindicatos, _
                            _TributavelSujeitos_Sobretaxa, _
                            _TributavelNaoSujeitos_Rendimentos, _
                            _TributavelNaoSujeitos_IRS, _
                            _TributavelNaoSujeitos_Contribuicoes, _
                            _TributavelNaoSujeitos_Sindicatos, _
                            _TributavelNaoSujeitos_Sobretaxa, _
                            _TributavelIsentos_Rendimentos, _
                            _TributavelIsentos_IRS, _
                            _TributavelIsentos_Contribuicoes, _
                            _TributavelIsentos_Sindicatos, _
                            _TributavelIsentos_Sobretaxa, _
                            _RegistoManual, _
                            _ContribuicoesFacultativas, _
                            objRow.Try("AlteracaoManual", False) _
                        ) _
                    )
            Next

            '------------------------------------------------------------------------------------Carrega o objeto de devolução
            objFicheiroIRS = New InovarDal.DALPESSOAL.FicheiroIR(IDFicheiroIRS)
            ' Year and month come from the caller's arguments, but CodigoServico and Nif come from
            ' the stored FicheiroIR record.
            objDTOFicheiroIRS = New DTOFicheiroIRS(IDFicheiroIRS, IDEscola, Ano, Mes, objFicheiroIRS.CodigoServico, objFicheiroIRS.Nif, objListDTOLinhaFicheiroIRS)


            Return objDTOFicheiroIRS
        End Function

    End Class

End Namespace
