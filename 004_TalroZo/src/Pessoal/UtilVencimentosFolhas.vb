' Builds two employer-contribution payroll sheets for one school, year, month and funding source:
' one from CGA deduction rows and one for social security. Each public method queries salary rows
' joined to staff and deduction tables. It then calls a private partial helper four times, for
' teaching ("S") and non-teaching ("N") staff, each split into current and retroactive. A helper
' returns one per-activity rubric line, or Nothing when its rounded total is zero. The lines are
' summed and wrapped in a DTOFolhaVencimentosDescricao. The CGA sheet also passes negative
' activity amounts to a follow-up service from 2023 on, and the SS sheet adjusts one line so its
' total matches a figure derived from the social security file.
Imports MilaLia.Avaliacoes
Imports MilaLia.Core
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Utilities
Imports InovarDal.DALPESSOAL
Imports TalroZo.DALDTOs
Imports SisoDb
Imports System.Data.Common
Imports System.Data.SqlClient
Imports MilaLia.Core.ModelView

Namespace Pessoal
    Partial Public Class UtilVencimentosFolhas

#Region "Folha das Entidades Patronais (CGA)"

        ''' <summary>
        ''' Builds the CGA employer sheet. A FKEscolaExerce of zero or less leaves out the
        ''' staff-school filter. DSActividades must hold its activity codes in a column named
        ''' Actividade of its first table, because the helper converts each value with CInt.
        ''' </summary>
        Public Function CalculaFolhasEntidadePatronalCGA(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer, ByVal FF As Integer, ByVal NumeroFolha As Integer,
                                                     ByVal DSActividades As DataSet, ByVal FKEscolaExerce As Integer, ByVal NIFEscola As String) As DTOFolhaVencimentosDescricao
            Dim Ret As DTOFolhaVencimentosDescricao
            Dim serv_ As New UtilVencimentosService
            Dim lista As New List(Of DTOFolhaVencDescrRubricas)

            Dim Folha_F330 As DTOFolhaVencDescrRubricas = Nothing
            Dim Folha_F340 As DTOFolhaVencDescrRubricas = Nothing
            Dim Folha_FN460 As DTOFolhaVencDescrRubricas = Nothing
            Dim Folha_FN470 As DTOFolhaVencDescrRubricas = Nothing
            ' Holds the sum of Valor_Total over the kept lines. It is summed only after the 2023
            ' adjustments, so it reflects their result.
            Dim TotalEntFolha As Double = 0

            Dim SqlQ As String

            ' The query builder supplies only the column list and the joins. The WHERE clause is
            ' appended as parameterised text, so the optional staff-school condition can be added
            ' to it.
            SqlQ = DB.Select(VencimentosDescontosCGA.Columns.DataEfeito, VencimentosDescontosCGA.Columns.EntidadePatronal,
                             Vencimento.Columns.Actividade, InovarDal.DALPESSOAL.Pessoal.Columns.Docente) _
                          .From(Vencimento.Schema) _
                          .InnerJoin(VencimentosDescontosCGA.Fk_VencimentoColumn, Vencimento.Pk_VencimentoColumn) _
                          .InnerJoin(InovarDal.DALPESSOAL.Pessoal.Pk_PessoalColumn, Vencimento.Fk_PessoalColumn).BuildSqlStatement

            SqlQ &= "WHERE (" & Vencimento.Fk_EscolaColumn.QualifiedName & " = @IDEscola) AND (" & Vencimento.AnoColumn.QualifiedName & " = @Ano) AND (" & Vencimento.MesColumn.QualifiedName & " =  @Mes) AND "
            ' Rows with a zero EntidadePatronal or a null DataEfeito are excluded here, so the
            ' helper never has to parse a missing effective date.
            SqlQ &= "(" & Vencimento.FonteFinanciamentoColumn.QualifiedName & " = @FF) AND (" & VencimentosDescontosCGA.EntidadePatronalColumn.QualifiedName & " <> 0) AND (" & VencimentosDescontosCGA.DataEfeitoColumn.QualifiedName & " IS NOT NULL) "

            ' Only a positive school id adds the filter on the staff member's school.
            If FKEscolaExerce > 0 Then
                SqlQ &= "AND (" & InovarDal.DALPESSOAL.Pessoal.EscolaColumn.QualifiedName & " = @FKEscolaExerce) "
            End If

            ' All five parameters are always supplied. @FKEscolaExerce is referenced only when the
            ' extra condition was appended above.
            Dim dt_CGA As DataTable = SQL.Q(BdItem.VENCI, SqlQ,
                                            SQL.Parameter(Of Integer)("IDEscola", IDEscola),
                                            SQL.Parameter(Of Integer)("Ano", Ano),
                                            SQL.Parameter(Of Integer)("Mes", Mes),
                                            SQL.Parameter(Of Integer)("FF", FF),
                                            SQL.Parameter(Of Integer)("FKEscolaExerce", FKEscolaExerce))

            '--- F330 ---'
            Folha_F330 = CalculaFolhasEntPatronalCGAParcias(DSActividades, dt_CGA, Ano, "S", serv_.DaIDRubricaPeloCodigoInterno("D330"), False, NIFEscola)
            ' Each of the four calls reads the same dt_CGA. Each call filters by staff type and by
            ' whether DataEfeito is before or on/after 1 January of Ano, so each row counts in
            ' exactly one of the four lines. A Nothing result means that combination's rounded
            ' total was zero and no line is added.
            If Not Folha_F330 Is Nothing Then
                lista.Add(Folha_F330)
            End If

            '--- F340 - RETROATIVOS ---'
            Folha_F340 = CalculaFolhasEntPatronalCGAParcias(DSActividades, dt_CGA, Ano, "S", serv_.DaIDRubricaPeloCodigoInterno("D340"), True, NIFEscola)
            ' Teaching staff, rubric with internal code D340, Retroactivo True: only rows dated
            ' before the year count.
            If Not Folha_F340 Is Nothing Then
                lista.Add(Folha_F340)
            End If

            '--- FN460 ---'
            Folha_FN460 = CalculaFolhasEntPatronalCGAParcias(DSActividades, dt_CGA, Ano, "N", serv_.DaIDRubricaPeloCodigoInterno("ND460"), False, NIFEscola)
            ' Non-teaching staff ("N") with rubric ND460, current-year rows only.
            If Not Folha_FN460 Is Nothing Then
                lista.Add(Folha_FN460)
            End If

            '--- FN470 - RETROATIVOS ---'
            Folha_FN470 = CalculaFolhasEntPatronalCGAParcias(DSActividades, dt_CGA, Ano, "N", serv_.DaIDRubricaPeloCodigoInterno("ND470"), True, NIFEscola)
            ' Non-teaching staff with rubric ND470, retroactive rows only.
            If Not Folha_FN470 Is Nothing Then
                lista.Add(Folha_FN470)
            End If

            ' From 2023 on, every negative activity amount on a line is passed to
            ' updateFolhasEntPatronalCGANegativa. The call receives the whole list, the line, its
            ' rubric id, the activity code for that year and the negative value. Activity 957 is
            ' passed as a literal, while the other codes come from the year-dependent activity
            ' service.
            If Ano >= 2023 Then

                Dim servNew As New UtilVencimentosNew

                ' The eight activity fields are checked in a fixed order (190, 191, 192, 197, 198,
                ' 199, 957, 519). A line can trigger several calls if several of its amounts are
                ' negative.
                For Each rubrica In lista
                    If rubrica.Activ190_Valor < 0 Then
                        servNew.updateFolhasEntPatronalCGANegativa(lista, rubrica, rubrica.FK_Rubrica, GLOBAL_.ActivService.GetAtiv_190(Ano), rubrica.Activ190_Valor, Ano, NIFEscola)
                    End If
                    If rubrica.Activ191_Valor < 0 Then
                        servNew.updateFolhasEntPatronalCGANegativa(lista, rubrica, rubrica.FK_Rubrica, GLOBAL_.ActivService.GetAtiv_191(Ano, NIFEscola), rubrica.Activ191_Valor, Ano, NIFEscola)
                    End If
                    If rubrica.Activ192_Valor < 0 Then
                        servNew.updateFolhasEntPatronalCGANegativa(lista, rubrica, rubrica.FK_Rubrica, GLOBAL_.ActivService.GetAtiv_192(Ano, NIFEscola), rubrica.Activ192_Valor, Ano, NIFEscola)
                    End If
                    If rubrica.Activ197_Valor < 0 Then
                        servNew.updateFolhasEntPatronalCGANegativa(lista, rubrica, rubrica.FK_Rubrica, GLOBAL_.ActivService.GetAtiv_197(Ano), rubrica.Activ197_Valor, Ano, NIFEscola)
                    End If
                    If rubrica.Activ198_Valor < 0 Then
                        servNew.updateFolhasEntPatronalCGANegativa(lista, rubrica, rubrica.FK_Rubrica, GLOBAL_.ActivService.GetAtiv_198(Ano), rubrica.Activ198_Valor, Ano, NIFEscola)
                    End If
                    If rubrica.Activ199_Valor < 0 Then
                        servNew.updateFolhasEntPatronalCGANegativa(lista, rubrica, rubrica.FK_Rubrica, GLOBAL_.ActivService.GetAtiv_199(Ano), rubrica.Activ199_Valor, Ano, NIFEscola)
                    End If
                    If rubrica.Activ957_Valor < 0 Then
                        servNew.updateFolhasEntPatronalCGANegativa(lista, rubrica, rubrica.FK_Rubrica, 957, rubrica.Activ957_Valor, Ano, NIFEscola)
                    End If
                    If rubrica.Activ519_Valor < 0 Then
                        servNew.updateFolhasEntPatronalCGANegativa(lista, rubrica, rubrica.FK_Rubrica, GLOBAL_.ActivService.GetAtiv_519(Ano), rubrica.Activ519_Valor, Ano, NIFEscola)
                    End If
                Next
                ' After the adjustments, lines whose eight activity amounts are all exactly zero
                ' are dropped. This removal happens only in the 2023-and-later branch.
                lista.RemoveAll(Function(x) x.Activ190_Valor = 0 AndAlso x.Activ191_Valor = 0 AndAlso x.Activ192_Valor = 0 AndAlso x.Activ197_Valor = 0 AndAlso x.Activ198_Valor = 0 AndAlso x.Activ199_Valor = 0 AndAlso x.Activ957_Valor = 0 AndAlso x.Activ519_Valor = 0)
            End If

            ' The sheet total is the plain sum of line totals, rounded once to 2 decimals in the
            ' constructor call below.
            For Each rubrica In lista
                TotalEntFolha = TotalEntFolha + rubrica.Valor_Total
            Next
            ' The descriptive title is fixed as CGA. NumeroFolha is carried through unchanged, and
            ' the kept lines become the sheet's detail.
            Ret = New DTOFolhaVencimentosDescricao(0, 0, "Folha da Entidade Patronal (CGA)", False, True, False, NumeroFolha, GLOBAL_.UtilService.Arredonda(TotalEntFolha, 2), "", lista)

            Return Ret
        End Function

        ''' <summary>
        ''' Sums the employer amount per activity for one staff type and one side of the year
        ''' boundary. For each activity row in the first table of DSActividades, it selects the
        ''' DSCGA rows with that Docente flag and activity. It keeps rows by DataEfeito and adds
        ''' EntidadePatronal into one of eight buckets. Only the CGA sheet uses this helper.
        ''' </summary>
        Private Function CalculaFolhasEntPatronalCGAParcias(ByVal DSActividades As DataSet,
                                                         ByVal DSCGA As DataTable,
                                                         ByVal Ano As Integer,
                                                         ByVal Docente As String,
                                                         ByVal IDRubrica As Integer,
                                                         ByVal Retroactivo As Boolean,
                                                         ByVal NIFEscola As String) As DTOFolhaVencDescrRubricas

            '--------------------------------------------------------------------------------------'
            '--- CALCULA FOLHA POR ACTIVIDADE PARA CADA RUBRICA (ENTFOL/CONTEXTO VENCIMENTOS) --- '
            '--- **************************************************************************** --- '
            '--- DOCENTE: 'S'/'N'/NOTHING
            '--- RUBRICA: F330,F340,FN460,FN470
            '--------------------------------------------------------------------------------------'

            Dim Folha_F330_Act190 As Double = 0
            Dim Folha_F330_Act191 As Double = 0
            Dim Folha_F330_Act192 As Double = 0
            Dim Folha_F330_Act197 As Double = 0
            Dim Folha_F330_Act198 As Double = 0
            Dim Folha_F330_Act199 As Double = 0
            Dim Folha_F330_Act957 As Double = 0
            Dim Folha_F330_Act519 As Double = 0
            ' Set from the raw buckets summed first and rounded once. Each bucket is rounded
            ' separately for the DTO, so the total can differ from the sum of the shown buckets by
            ' a cent.
            Dim FolhaVencimento_TOTAL As Double = 0
            Dim FolhaRubrica As DTOFolhaVencDescrRubricas = Nothing

            ' The row filter uses the Docente string directly; this Boolean only feeds the flag
            ' stored on the resulting line.
            Dim Docente_S As Boolean = (Docente = "S")

            ' The two branches are identical except for the date test: before 1 January of Ano for
            ' retroactive, on or after it otherwise.
            If Retroactivo = True Then

                ' If an activity code appears twice in DSActividades, its CGA rows are selected
                ' and added twice.
                For Each rowActividade As System.Data.DataRow In DSActividades.Tables(0).Rows
                    ' The filter string is built by concatenation. The Actividade value goes
                    ' through CInt, so a null or non-numeric activity in DSActividades raises a
                    ' conversion error.
                    Dim rowets() As System.Data.DataRow = DSCGA.Select("Docente = '" & Docente & "' AND Actividade = " & CInt(rowActividade("Actividade")) & "")
                    For Each rowet As System.Data.DataRow In rowets
                        ' The year start is parsed from "01-01-" & Ano. For example, Ano 2024
                        ' gives "01-01-2024", which is 1 January whether read day-first or
                        ' month-first. A row effective on 15 December 2023 is therefore
                        ' retroactive, and one effective on 3 January 2024 is not.
                        If GLOBAL_.UtilService.CDateMinha(rowet("DataEfeito")).Date < (GLOBAL_.UtilService.CDateMinha("01-01-" & Ano).Date) Then
                            ' Cases are tested top-down and the first match wins, so a
                            ' year-dependent code equal to a literal listed earlier is caught by
                            ' the earlier case. An activity matching no case is ignored and adds
                            ' nothing.
                            Select Case rowActividade.Try("Actividade", 0)
                                Case GLOBAL_.ActivService.GetAtiv_190(Ano)
                                    ' The amount is read with 0 as the fallback value given to
                                    ' Try.
                                    Folha_F330_Act190 = Folha_F330_Act190 + rowet.Try(Of Double)("EntidadePatronal", 0)
                                Case 191
                                    Folha_F330_Act191 = Folha_F330_Act191 + rowet.Try(Of Double)("EntidadePatronal", 0)
                                Case 192
                                    Folha_F330_Act192 = Folha_F330_Act192 + rowet.Try(Of Double)("EntidadePatronal", 0)
                                ' The combined 191/192 code returned for this year and school also
                                ' accumulates into the 192 bucket.
                                Case GLOBAL_.ActivService.GetAtiv_191_192(Ano, NIFEscola)
                                    Folha_F330_Act192 = Folha_F330_Act192 + rowet.Try(Of Double)("EntidadePatronal", 0)
                                Case GLOBAL_.ActivService.GetAtiv_197(Ano)
                                    Folha_F330_Act197 = Folha_F330_Act197 + rowet.Try(Of Double)("EntidadePatronal", 0)
                                Case GLOBAL_.ActivService.GetAtiv_198(Ano)
                                    Folha_F330_Act198 = Folha_F330_Act198 + rowet.Try(Of Double)("EntidadePatronal", 0)
                                Case GLOBAL_.ActivService.GetAtiv_199(Ano)
                                    Folha_F330_Act199 = Folha_F330_Act199 + rowet.Try(Of Double)("EntidadePatronal", 0)
                                ' Activity 957 is matched by a literal, not through the
                                ' year-dependent service.
                                Case 957
                                    Folha_F330_Act957 = Folha_F330_Act957 + rowet.Try(Of Double)("EntidadePatronal", 0)
                                Case GLOBAL_.ActivService.GetAtiv_519(Ano)
                                    Folha_F330_Act519 = Folha_F330_Act519 + rowet.Try(Of Double)("EntidadePatronal", 0)
                            End Select
                        End If
                    Next
                Next

            Else

                ' Current-year branch: same selection and bucketing, keeping rows effective on or
                ' after 1 January of Ano.
                For Each rowActividade As System.Data.DataRow In DSActividades.Tables(0).Rows
                    Dim rowets() As System.Data.DataRow = DSCGA.Select("Docente = '" & Docente & "' AND Actividade = " & CInt(rowActividade("Actividade")) & "")
                    For Each rowet As System.Data.DataRow In rowets
                        ' The boundary date is inclusive here, so a row effective exactly on 1
                        ' January counts as current.
                        If GLOBAL_.UtilService.CDateMinha(rowet("DataEfeito")).Date >= (GLOBAL_.UtilService.CDateMinha("01-01-" & Ano).Date) Then
                            Select Case rowActividade.Try("Actividade", 0)
                                Case GLOBAL_.ActivService.GetAtiv_190(Ano)
                                    Folha_F330_Act190 = Folha_F330_Act190 + rowet.Try(Of Double)("EntidadePatronal", 0)
                                Case 191
                                    Folha_F330_Act191 = Folha_F330_Act191 + rowet.Try(Of Double)("EntidadePatronal", 0)
                                Case 192
                                    Folha_F330_Act192 = Folha_F330_Act192 + rowet.Try(Of Double)("EntidadePatronal", 0)
                                Case GLOBAL_.ActivService.GetAtiv_191_192(Ano, NIFEscola)
                                    Folha_F330_Act192 = Folha_F330_Act192 + rowet.Try(Of Double)("EntidadePatronal", 0)
                                Case GLOBAL_.ActivService.GetAtiv_197(Ano)
                                    Folha_F330_Act197 = Folha_F330_Act197 + rowet.Try(Of Double)("EntidadePatronal", 0)
                                Case GLOBAL_.ActivService.GetAtiv_198(Ano)
                                    Folha_F330_Act198 = Folha_F330_Act198 + rowet.Try(Of Double)("EntidadePatronal", 0)
                                Case GLOBAL_.ActivService.GetAtiv_199(Ano)
                                    Folha_F330_Act199 = Folha_F330_Act199 + rowet.Try(Of Double)("EntidadePatronal", 0)
                                Case 957
                                    Folha_F330_Act957 = Folha_F330_Act957 + rowet.Try(Of Double)("EntidadePatronal", 0)
                                Case GLOBAL_.ActivService.GetAtiv_519(Ano)
                                    Folha_F330_Act519 = Folha_F330_Act519 + rowet.Try(Of Double)("EntidadePatronal", 0)
                            End Select
                        End If
                    Next
                Next
            End If

            'Arredonda
            FolhaVencimento_TOTAL = GLOBAL_.UtilService.Arredonda(Folha_F330_Act190 + Folha_F330_Act191 + Folha_F330_Act192 + Folha_F330_Act197 + Folha_F330_Act198 + Folha_F330_Act199 + Folha_F330_Act957 + Folha_F330_Act519, 2)

            ' The rubric's economic classification, designation and abbreviation are read for
            ' IDRubrica and copied into the line.
            Dim TabRubrica = New TabelaRubrica(IDRubrica)

            ' Example of the rounding gap: buckets of 0.004 and 0.004 give a total of 0.008, which
            ' rounds to 0.01, while each bucket rounds to 0.00. Buckets that cancel, such as +5
            ' and -5, give a zero total, and no line is returned.
            If Not FolhaVencimento_TOTAL = 0 Then
                FolhaRubrica = Nothing
                ' The constructor takes the total before the 519 amount, so the argument order
                ' does not follow the bucket order.
                FolhaRubrica = New DTOFolhaVencDescrRubricas(0, IDRubrica, TabRubrica.ClassificacaoEconomica, TabRubrica.Designacao, TabRubrica.Abreviatura, Docente_S, Retroactivo,
                                                                GLOBAL_.UtilService.Arredonda(Folha_F330_Act190, 2), GLOBAL_.UtilService.Arredonda(Folha_F330_Act191, 2),
                                                                GLOBAL_.UtilService.Arredonda(Folha_F330_Act192, 2), GLOBAL_.UtilService.Arredonda(Folha_F330_Act197, 2),
                                                                GLOBAL_.UtilService.Arredonda(Folha_F330_Act198, 2), GLOBAL_.UtilService.Arredonda(Folha_F330_Act199, 2),
                                                                GLOBAL_.UtilService.Arredonda(Folha_F330_Act957, 2), FolhaVencimento_TOTAL, GLOBAL_.UtilService.Arredonda(Folha_F330_Act519, 2))
            End If

            ' Returns Nothing when the rounded total is zero. Callers test for Nothing before
            ' adding the line to their list.
            Return FolhaRubrica
        End Function


#End Region

#Region "Folha das Entidades Patronais Seguranca Social"

        ''' <summary>
        ''' Builds the social security employer sheet. ValidarValoresNegativos is only passed to the
        ''' SS partial helper, and TratarDiasHorarioIncompleto only to the SS file calculation.
        ''' </summary>
        Public Function CalculaFolhasEntidadePatronalSS(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer, ByVal FF As Integer, ByVal NumeroFolha As Integer, ByVal DSActividades As DataSet,
                                                        ByVal TratarDiasHorarioIncompleto As Boolean, ByVal ValidarValoresNegativos As Boolean, ByVal NIFEscola As String) As DTOFolhaVencimentosDescricao
            Dim Ret As DTOFolhaVencimentosDescricao
            Dim serv_ As New UtilVencimentosService
            Dim serv_SS As New SegurancaSocialService
            Dim serv_D As New DescontosService
            Dim lista As New List(Of DTOFolhaVencDescrRubricas)

            Dim Folha_F360_RET As DTOFolhaVencDescrRubricas = Nothing
            Dim Folha_F361_RET As DTOFolhaVencDescrRubricas = Nothing
            Dim Folha_FN480_RET As DTOFolhaVencDescrRubricas = Nothing
            Dim Folha_FN481_RET As DTOFolhaVencDescrRubricas = Nothing

            Dim TotalValorFolha As Double = 0

            ' When no activity set is given, a one-column table is built. It lists 190, 191, 192,
            ' 197, 198, 199 and 957 as literals, plus the year's 519 code. This lets the helper
            ' iterate the same way as with a caller-supplied set.
            If DSActividades Is Nothing Then
                Dim tabActiv As New DataTable
                tabActiv.Columns.Add("Actividade", GetType(Integer))
                tabActiv.Rows.Add(190)
                tabActiv.Rows.Add(191)
                tabActiv.Rows.Add(192)
                tabActiv.Rows.Add(197)
                tabActiv.Rows.Add(198)
                tabActiv.Rows.Add(199)
                tabActiv.Rows.Add(957)
                tabActiv.Rows.Add(GLOBAL_.ActivService.GetAtiv_519(Ano))
                DSActividades = New DataSet
                DSActividades.Tables.Add(tabActiv)
            End If

            ' Salary and CGA rows with a nonzero TaxaEntidadeSS and a non-null DataEfeito,
            ' executed through the builder with its own parameters. The staff id is included in
            ' the columns.
            Dim RowVencimentos As DataSet = DB.Select(VencimentosDescontosCGA.Columns.DataEfeito, VencimentosDescontosCGA.Columns.Remuneracao,
                                                     Vencimento.Columns.Actividade, InovarDal.DALPESSOAL.Pessoal.Columns.Docente,
                                                     Vencimento.Columns.TaxaEntidadeSS, Vencimento.Columns.Fk_Pessoal) _
                                                  .From(Vencimento.Schema) _
                                                  .InnerJoin(VencimentosDescontosCGA.Fk_VencimentoColumn, Vencimento.Pk_VencimentoColumn) _
                                                  .InnerJoin(InovarDal.DALPESSOAL.Pessoal.Pk_PessoalColumn, Vencimento.Fk_PessoalColumn) _
                                                  .Where(Vencimento.Columns.Fk_Escola).IsEqualTo(IDEscola) _
                                                  .And(Vencimento.Columns.Ano).IsEqualTo(Ano).And(Vencimento.Columns.Mes).IsEqualTo(Mes).And(Vencimento.Columns.FonteFinanciamento).IsEqualTo(FF) _
                                                  .And(Vencimento.Columns.TaxaEntidadeSS).IsNotEqualTo(0).And(VencimentosDescontosCGA.Columns.DataEfeito).IsNotNull().ExecuteDataSet()

            ' Social security deduction rows with a nonzero ValorAbono and a non-null reference
            ' year-month. They carry the sign of days and the entity rate for the partial helper.
            Dim RowTrib As DataSet = DB.Select(VencimentosDescontosSegSocial.Columns.AnoMesReferencia,
                                                     VencimentosDescontosSegSocial.Columns.ValorAbono, VencimentosDescontosSegSocial.Columns.SinalDias,
                                                     Vencimento.Columns.Actividade, InovarDal.DALPESSOAL.Pessoal.Columns.Docente,
                                                     Vencimento.Columns.TaxaEntidadeSS) _
                                                  .From(Vencimento.Schema) _
                                                  .InnerJoin(VencimentosDescontosSegSocial.Fk_VencimentoColumn, Vencimento.Pk_VencimentoColumn) _
                                                  .InnerJoin(InovarDal.DALPESSOAL.Pessoal.Pk_PessoalColumn, Vencimento.Fk_PessoalColumn) _
                                                  .Where(Vencimento.Columns.Fk_Escola).IsEqualTo(IDEscola) _
                                                  .And(Vencimento.Columns.Ano).IsEqualTo(Ano).And(Vencimento.Columns.Mes).IsEqualTo(Mes).And(Vencimento.Columns.FonteFinanciamento).IsEqualTo(FF) _
                                                  .And(VencimentosDescontosSegSocial.Columns.ValorAbono).IsNotEqualTo(0).And(VencimentosDescontosSegSocial.Columns.AnoMesReferencia).IsNotNull().ExecuteDataSet

            '--- F360 ---'
            Folha_F360_RET = CalculaFolhasEntPatronalSSParcias(DSActividades, RowTrib, RowVencimentos, Ano, "S", serv_.DaIDRubricaPeloCodigoInterno("D350"), False, ValidarValoresNegativos, NIFEscola)
            ' Four lines in the same order as the CGA sheet: teaching current (D350), teaching
            ' retroactive (D360), non-teaching current (ND480) and non-teaching retroactive
            ' (ND490).
            If Not Folha_F360_RET Is Nothing Then
                lista.Add(Folha_F360_RET)
            End If

            '--- F361 - RETROATIVOS ---'
            Folha_F361_RET = CalculaFolhasEntPatronalSSParcias(DSActividades, RowTrib, RowVencimentos, Ano, "S", serv_.DaIDRubricaPeloCodigoInterno("D360"), True, ValidarValoresNegativos, NIFEscola)
            If Not Folha_F361_RET Is Nothing Then
                lista.Add(Folha_F361_RET)
            End If

            '--- FN480 ---'
            Folha_FN480_RET = CalculaFolhasEntPatronalSSParcias(DSActividades, RowTrib, RowVencimentos, Ano, "N", serv_.DaIDRubricaPeloCodigoInterno("ND480"), False, ValidarValoresNegativos, NIFEscola)
            If Not Folha_FN480_RET Is Nothing Then
                lista.Add(Folha_FN480_RET)
            End If

            '--- FN481 - RETROATIVOS ---'
            Folha_FN481_RET = CalculaFolhasEntPatronalSSParcias(DSActividades, RowTrib, RowVencimentos, Ano, "N", serv_.DaIDRubricaPeloCodigoInterno("ND490"), True, ValidarValoresNegativos, NIFEscola)
            If Not Folha_FN481_RET Is Nothing Then
                lista.Add(Folha_FN481_RET)
            End If

            ' This is the sheet total before reconciliation; it may be replaced below.
            For Each rubrica In lista
                TotalValorFolha = TotalValorFolha + rubrica.Valor_Total
            Next

            Dim IDD_SS As Integer = serv_D.DaIDDescontoSS()
            ' Recomputes the SS file lines for the school and month. The dictionaries built from
            ' them are keyed by name, and each key maps to a list of amounts.
            Dim listFichSS As List(Of DTOLinhaFicheiroSS) = serv_SS.CalculaValoresFicheiroSS(IDEscola, Ano, Mes, TratarDiasHorarioIncompleto, False)
            Dim lista_ As List(Of Dictionary(Of String, List(Of Double))) = serv_SS.GetDicionariosValoresGridTaxasSS_Ficheiro(Ano, Mes, listFichSS, FF)
            ' The fourth dictionary of the set filtered by this FF is used below. Each key's
            ' amounts are summed and multiplied by that key's rate.
            Dim dic As Dictionary(Of String, List(Of Double)) = lista_(3)

            Dim TotalEntidadePat_111 As Double = 0
            Dim TotalEntidadePat_123 As Double = 0
            Dim TotalEntidadePat_242 As Double = 0
            Dim TotalEntidadePat_SS As Double = 0

            ' Only for the year's 111 funding source: the dictionaries are rebuilt with FF 0. The
            ' first amount is read for the 111, 123 and 242 keys of the first three dictionaries.
            ' A missing key there throws KeyNotFoundException.
            If FF = GLOBAL_.FFService.GetFF_111(Ano) Then

                Dim lista_FF As List(Of Dictionary(Of String, List(Of Double))) = serv_SS.GetDicionariosValoresGridTaxasSS_Ficheiro(Ano, Mes, listFichSS, 0)
                TotalEntidadePat_111 = lista_FF.Item(0).Item(GLOBAL_.FFService.GetFF_111(Ano))(0)
                TotalEntidadePat_123 = lista_FF.Item(1).Item(GLOBAL_.FFService.GetFF_123(Ano, Mes))(0)
                TotalEntidadePat_242 = lista_FF.Item(2).Item(UtilVencimentosService.GetFF242(Ano))(0)
                Dim dicFF As Dictionary(Of String, List(Of Double)) = lista_FF(3)
                ' Each key's amounts are summed and then multiplied by its rate percentage,
                ' rounded per key. For example, 1000.00 + 500.50 at 23.75% gives 1500.50 × 0.2375
                ' = 356.36875, which rounds to 356.37.
                For Each Chave As String In dicFF.Keys
                    Dim TotalOutTaxas As Double = 0
                    For iDic As Integer = 0 To dicFF(Chave).Count - 1
                        TotalOutTaxas = TotalOutTaxas + dicFF(Chave)(iDic)
                    Next

                    Dim TaxaVal As Tuple(Of Double, String) = serv_SS.GetValorTaxaDoubleGridTaxasSS(Chave)
                    TotalEntidadePat_SS = TotalEntidadePat_SS + GLOBAL_.UtilService.Arredonda(TotalOutTaxas * (TaxaVal.Item1 / 100), 2)
                Next
            End If

            ' Sum of the three funding-source figures, compared below with the per-rate
            ' recomputation from the same FF-0 data.
            Dim Total_SSPatronal As Double = TotalEntidadePat_111 + TotalEntidadePat_123 + TotalEntidadePat_242
            Dim Total_FoltaFF As Double = 0

            ' Total_FoltaFF is the absolute gap and never negative. For example, 1200.00 against
            ' 1180.50 gives 19.50 whichever side is larger. For any other FF it stays 0.
            If Not Total_SSPatronal = TotalEntidadePat_SS And FF = GLOBAL_.FFService.GetFF_111(Ano) Then
                If Total_SSPatronal > TotalEntidadePat_SS Then
                    Total_FoltaFF = Total_SSPatronal - TotalEntidadePat_SS
                Else
                    Total_FoltaFF = TotalEntidadePat_SS - Total_SSPatronal
                End If
            End If

            Dim Total_SSOutras As Double = 0

            ' Same per-key sum-times-rate calculation, applied to the dictionary filtered by this
            ' FF.
            For Each Chave As String In dic.Keys
                Dim TotalOutTaxas As Double = 0
                For iDic As Integer = 0 To dic(Chave).Count - 1
                    TotalOutTaxas = TotalOutTaxas + dic(Chave)(iDic)
                Next

                Dim TaxaVal As Tuple(Of Double, String) = serv_SS.GetValorTaxaDoubleGridTaxasSS(Chave)
                Total_SSOutras = Total_SSOutras + GLOBAL_.UtilService.Arredonda(TotalOutTaxas * (TaxaVal.Item1 / 100), 2)
            Next
            ' The SS discount total already recorded for this school, month and FF, under the SS
            ' discount id.
            Dim TotalGridSSEntidaPatronal As Double = serv_SS.DaValorTotalDescontosSS(IDEscola, Ano, Mes, FF, IDD_SS)

            ' Target for the sheet. For example, 2500.00 + 19.50 − 900.00 = 1619.50.
            Dim LiquidoContraPartidaSeg As Double = GLOBAL_.UtilService.Arredonda(Total_SSOutras + Total_FoltaFF - TotalGridSSEntidaPatronal, 2)
            ' The comparison is exact on Doubles. A difference that rounds to 0.00 still enters
            ' the block, and the first eligible line then absorbs zero.
            If Not LiquidoContraPartidaSeg = TotalValorFolha Then
                ' Signed difference still to place. For example, a target of 1619.50 against a
                ' sheet of 1619.47 gives 0.03, and a sheet of 1619.55 gives −0.05.
                Dim dff As Double = GLOBAL_.UtilService.Arredonda(LiquidoContraPartidaSeg - TotalValorFolha, 2)
                Dim bentrou As Boolean = False
                ' Scans lines in list order and, within a line, activities in fixed order. The
                ' whole difference goes to the first positive amount that stays non-negative after
                ' adding it, and Exit For leaves the loop after that single change. If no amount
                ' qualifies, for instance because a negative difference exceeds every positive
                ' amount, nothing changes.
                For Each rubrica In lista

                    Select Case True
                        ' Example: Activ190 of 0.00 is skipped. Activ191 of 10.00 with a
                        ' difference of −0.03 becomes 9.97.
                        Case (rubrica.Activ190_Valor > 0 AndAlso (rubrica.Activ190_Valor + dff >= 0))
                            rubrica.Activ190_Valor = GLOBAL_.UtilService.Arredonda(rubrica.Activ190_Valor + dff, 2)
                            ' The line total moves by the same difference, so it stays equal to
                            ' the sum of its activity amounts.
                            rubrica.Valor_Total = GLOBAL_.UtilService.Arredonda(rubrica.Valor_Total + dff, 2)
                            bentrou = True
                            Exit For
                        Case (rubrica.Activ191_Valor > 0 AndAlso (rubrica.Activ191_Valor + dff >= 0))
                            rubrica.Activ191_Valor = GLOBAL_.UtilService.Arredonda(rubrica.Activ191_Valor + dff, 2)
                            rubrica.Valor_Total = GLOBAL_.UtilService.Arredonda(rubrica.Valor_Total + dff, 2)
                            bentrou = True
                            Exit For
                        Case (rubrica.Activ192_Valor > 0 AndAlso (rubrica.Activ192_Valor + dff >= 0))
                            rubrica.Activ192_Valor = GLOBAL_.UtilService.Arredonda(rubrica.Activ192_Valor + dff, 2)
                            rubrica.Valor_Total = GLOBAL_.UtilService.Arredonda(rubrica.Valor_Total + dff, 2)
                            bentrou = True
                            Exit For
                        Case (rubrica.Activ197_Valor > 0 AndAlso (rubrica.Activ197_Valor + dff >= 0))
                            rubrica.Activ197_Valor = GLOBAL_.UtilService.Arredonda(rubrica.Activ197_Valor + dff, 2)
                            rubrica.Valor_Total = GLOBAL_.UtilService.Arredonda(rubrica.Valor_Total + dff, 2)
                            bentrou = True
                            Exit For
                        Case (rubrica.Activ198_Valor > 0 AndAlso (rubrica.Activ198_Valor + dff >= 0))
                            rubrica.Activ198_Valor = GLOBAL_.UtilService.Arredonda(rubrica.Activ198_Valor + dff, 2)
                            rubrica.Valor_Total = GLOBAL_.UtilService.Arredonda(rubrica.Valor_Total + dff, 2)
                            bentrou = True
                            Exit For
                        Case (rubrica.Activ199_Valor > 0 AndAlso (rubrica.Activ199_Valor + dff >= 0))
                            rubrica.Activ199_Valor = GLOBAL_.UtilService.Arredonda(rubrica.Activ199_Valor + dff, 2)
                            rubrica.Valor_Total = GLOBAL_.UtilService.Arredonda(rubrica.Valor_Total + dff, 2)
                            bentrou = True
                            Exit For
                        Case (rubrica.Activ957_Valor > 0 AndAlso (rubrica.Activ957_Valor + dff >= 0))
                            rubrica.Activ957_Valor = GLOBAL_.UtilService.Arredonda(rubrica.Activ957_Valor + dff, 2)
                            rubrica.Valor_Total = GLOBAL_.UtilService.Arredonda(rubrica.Valor_Total + dff, 2)
                            bentrou = True
                            Exit For
                        Case (rubrica.Activ519_Valor > 0 AndAlso (rubrica.Activ519_Valor + dff >= 0))
                            rubrica.Activ519_Valor = GLOBAL_.UtilService.Arredonda(rubrica.Activ519_Valor + dff, 2)
                            rubrica.Valor_Total = GLOBAL_.UtilService.Arredonda(rubrica.Valor_Total + dff, 2)
                            bentrou = True
                            Exit For

                    End Select

                Next
                ' The sheet total is replaced by the target only when a line absorbed the
                ' difference. Otherwise it keeps the unadjusted sum.
                If bentrou Then
                    TotalValorFolha = LiquidoContraPartidaSeg
                End If
            End If

            ' Same wrapping as the CGA sheet, with the SS title and the possibly adjusted total
            ' rounded to 2 decimals.
            Ret = New DTOFolhaVencimentosDescricao(0, 0, "Folha da Entidade Patronal (SS)", False, False, True, NumeroFolha, GLOBAL_.UtilService.Arredonda(TotalValorFolha, 2), "", lista)

            Return Ret
        End Function

#End Region


    End Class
End Namespace
