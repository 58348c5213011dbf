' Builds the list of student records for the MISI export from the Basico database, for one school
' year. One SQL query joins turmas with their matrículas, limited by turma id, year of schooling,
' enrolment date window and the export flag. Each resulting row is then filtered in memory and
' matched with the student's identification record, guardian and lookup tables before being turned
' into a DTODadosAlunoMISI. Lookups read class-level lists that CarregaListasGenericas loads at
' the start, together with the lists passed in by the caller. A "student#matrícula" key set keeps
' any matrícula from being emitted twice.
Imports Telerik.Reporting.Processing
Imports InovarDal.ExportacoesMISI
Imports System.Data.SqlClient
Imports System.Linq
Imports InovarDal
Imports InovarDal.EscolaridadeEnums
Imports InovarDal.StoreProcedures
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports Relatorios.Common
Imports InovarDal.MetasEnums
Imports InovarDal.DALENSINOBASICO
Imports Relatorios.Alunos
Imports TalroZo.DALDTOs

Namespace GLOBAL_

    Partial Public Class ExportacaoMISIService

#Region "Alunos"
        ''' <summary>
        ''' Returns one DTO per accepted matrícula, in query row order. Only the keys of
        ''' ListaTurmasMatrizBasicoExportar are used, as turma ids; its value lists are not read
        ''' here. DataMaxima and dataMinimaParaPIEF arrive as text and are turned into dates with
        ''' UtilService.CDateMinha. ListaIdentificacoes, ListaCP and _ListaEE are searched with Find
        ''' for every row, so cost grows with the number of rows times the list sizes.
        ''' </summary>
        Public Function DaListaAlunosParaExportacaoMISI_Basico(ByVal AnoLectivo As Integer,
                                                               ByVal dataMinimaParaPIEF As String,
                                                               ByVal DataMaxima As String,
                                                               ByVal ListaIdentificacoes As List(Of DALIDENT.IdentAluno),
                                                               ByVal ListaCP As List(Of DALMISI.T_Codigos_Postai),
                                                               ByVal ListaTurmasMatrizBasicoExportar As Dictionary(Of Integer, List(Of Integer)),
                                                               ByVal _ListaEE As List(Of DALIDENT.EncarregadoEducacao)) As List(Of DTODadosAlunoMISI)

            ' Result list. Rows dropped by any filter below never reach it, so an empty query
            ' result gives an empty list.
            Dim ListaAlunos As New List(Of DTODadosAlunoMISI)
            ' Instance needed for the helpers called on it (SQLIsBetweenParam, DaCodFreguesia,
            ' TryGetValue); the shared helpers are called on the type instead.
            Dim UtilServ As New UtilService


#Region "Inicializacao"

            ' Starts with -1 so the CEF part of the Fk_Ano IN list stays syntactically valid even
            ' when DaListaAnosCursosCEF returns nothing.
            Dim lstCEF = "-1"
            ' Holds the "identId#matriculaId" keys of matrículas already added. It is checked
            ' before building each DTO, so duplicate rows for the same matrícula are emitted once.
            Dim ListaAlunosAExportar As New List(Of String)

            ' Called before the query and the loop, which read the class-level lookup lists
            ' (_ListaNacionalidade, _ListaProfissao, _ListaContratosME, _ListaAgrupamentos and
            ' others).
            CarregaListasGenericas()

#End Region

#Region "Constróis Queries/Critérios e define anos a Exportar e CEF a exportar"

            ' Despite the name, this collects turma ids, because the dictionary keys are compared
            ' with Pk_Turma in the WHERE clause. Starting with "(-1" keeps the IN list valid when
            ' the dictionary is empty, in which case only -1 is tested. Example: keys 12 and 40
            ' give "(-1, 12, 40)".
            Dim lstAnos As String = "(-1"
            For Each chave As Integer In ListaTurmasMatrizBasicoExportar.Keys
                lstAnos = lstAnos & ", " & CStr(chave)
            Next
            lstAnos = lstAnos & ")"


            ' Year ids of CEF courses are appended to lstCEF; for example, two returned values 101
            ' and 102 give "-1, 101, 102". The string is spliced into the Fk_Ano IN list below.
            Dim ListaCEF = UtilService.DaListaAnosCursosCEF()
            For idx = 0 To ListaCEF.Count - 1
                lstCEF = lstCEF & ", " & ListaCEF(idx)
            Next


            'Filtro alunos 3ºciclo
            Dim lstTerceiroCiclo = String.Join(", ", New String() {"48", "49", "50", "51", "52", "53", "54", "55", "56", "57", "58", "59", "60", "61", "62"})


            ' Lower bound of the enrolment-date window is 1 June of AnoLectivo. Matrículas dated
            ' before it are left out, even if they belong to the selected turmas.
            Dim dataInicioParaFiltro As New DateTime(AnoLectivo, 6, 1)

            ' Builds the SELECT part only. The aliases here (IDAluno, IDSituacaoMatricula, NEE,
            ' DataConclusaoPIEF …) are the names the loop reads from each DataRow, so renaming one
            ' requires changing the matching Linha(...) access. The WHERE and GROUP BY clauses are
            ' appended afterwards as raw text.
            Dim QueryAlunos As String = DALENSINOBASICO.DB.Select(Turma.Columns.Pk_Turma & " AS IDTurma",
                                                              Turma.Columns.Designacao & " AS NomeTurma",
                                                              Turma.Columns.Fk_Ano & " AS IDAno",
                                                              Matricula.Columns.Pk_Matricula & " AS IDMatricula",
                                                              Matricula.Columns.Fk_Aluno & " AS IDAluno",
                                                              Matricula.Columns.Fk_EncarregadoEducacao & " AS IDEncarregadoEducacao",
                                                              Turma.Columns.Fk_Escola & " AS IDEscola",
                                                              Matricula.Columns.EscalaoEIniciativas & " AS EscalaoEIniciativas",
                                                              Matricula.Columns.EscalaoAbonoFamilia & " AS EscalaoAbonoFamilia",
                                                              Matricula.Columns.TemComputador & " AS TemComputador",
                                                              Matricula.Columns.TemInternet & " AS TemInternet",
                                                              Matricula.Columns.TrabalhadorEstudante & " AS TrabEstudante",
                                                              Matricula.Columns.EscalaoAse & " AS EscalaoAse",
                                                              Matricula.Columns.Despacho50_2005 & " AS Despacho50",
                                                              Matricula.Columns.CurriculoAlternativo & " AS CurriculoAlternativo",
                                                              Matricula.Columns.Fk_AnoNaTurma & " AS FKAnoTurma",
                                                              Matricula.Columns.Fk_Nivel & " AS FKNivelTurma",
                                                              Matricula.Columns.AlunoPIEF & " AS AlunoPIEF",
                                                              Matricula.Columns.Fk_SituacaoDaMatricula & " AS IDSituacaoMatricula",
                                                              Matricula.Columns.IDMatriculaMISI & " AS IDMatriculaMISI",
                                                              Matricula.Columns.Fk_TipoContratoME & " AS IDContratoME",
                                                              Matricula.Columns.AlunoComNEE & " AS NEE ",
                                                              Matricula.Columns.DataSituacaoDaMatricula & " AS DataSituacaoMatricula",
                                                              Matricula.Columns.DataConclusaoPIEF & " DataConclusaoPIEF").
                                                          From(Turma.Schema).
                                                          InnerJoin(Matricula.Fk_TurmaColumn, Turma.Pk_TurmaColumn).BuildSqlStatement()


            ' Filters on several conditions: the school year as a parameter, turma id in lstAnos,
            ' matrícula situation not 8 or 9, and year of schooling in the fixed list plus the CEF
            ' and 3rd-cycle ids. It also requires DataMatricula between @dataInicioParaFiltro and
            ' @DataMaxima, and the matrícula's export flag not 0. The id lists are concatenated
            ' rather than parameterised, so they must stay numeric.
            QueryAlunos &= "WHERE " &
                     "(" & Turma.Columns.AnoLectivo & " = @AnoLectivo) AND " &
                     "(" & Tables.Turma & "." & Turma.Columns.Pk_Turma & " IN " & lstAnos & ") AND " &
                     "(" & Tables.Matricula & "." & Matricula.Columns.Fk_SituacaoDaMatricula & " NOT IN (8, 9)) AND " &
                     "(" & Tables.Turma & "." & Turma.Columns.Fk_Ano & " IN (5, 6, 7, 8, 9, 10, 11, 12, 13, " & lstCEF & ", " & lstTerceiroCiclo & ")) AND " &
                     "(" & UtilServ.SQLIsBetweenParam(Tables.Matricula & "." & Matricula.Columns.DataMatricula, "dataInicioParaFiltro", "DataMaxima") & ") AND " &
                     "(" & Matricula.Columns.ExportaAlunoMISI & " <> 0) "

            ' The GROUP BY covers every selected column, which collapses identical joined rows
            ' into one, like DISTINCT. Any column added to the SELECT must also be added here, or
            ' SQL Server rejects the query.
            QueryAlunos &= "GROUP BY " &
                           Turma.Columns.Pk_Turma & ", " & Turma.Columns.Designacao & ", " & Turma.Columns.Fk_Ano & ", " & Matricula.Columns.Pk_Matricula & ", " &
                           Matricula.Columns.Fk_Aluno & ", " & Matricula.Columns.Fk_EncarregadoEducacao & " , " & Turma.Columns.Fk_Escola & ", " &
                           Matricula.Columns.EscalaoEIniciativas & ", " & Matricula.Columns.TemComputador & ", " & Matricula.Columns.TemInternet & ", " &
                           Matricula.Columns.EscalaoAbonoFamilia & ", " & Matricula.Columns.TrabalhadorEstudante & ", " &
                           Matricula.Columns.EscalaoAse & ", " & Matricula.Columns.Despacho50_2005 & ", "

            ' Second half of the GROUP BY. The previous fragment ends with a comma, so this one
            ' starts without a separator.
            QueryAlunos &= Matricula.Columns.CurriculoAlternativo & ", " & Matricula.Columns.Fk_AnoNaTurma & ", " & Matricula.Columns.Fk_Nivel & ", " & Matricula.Columns.AlunoPIEF & ", " &
                           Matricula.Columns.Fk_SituacaoDaMatricula & ", " & Matricula.Columns.IDMatriculaMISI & ", " & Matricula.Columns.Fk_TipoContratoME & ", " & Matricula.Columns.AlunoComNEE & ", " &
                           Matricula.Columns.DataSituacaoDaMatricula & ", " & Matricula.Columns.DataConclusaoPIEF

#End Region

            ' Runs against the Basico connection with the three named parameters used in the WHERE
            ' clause. DataMaxima is converted from text and cut to its date part.
            Dim dt As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico,
                                        QueryAlunos, SQL.Parameter(Of Integer)("AnoLectivo", AnoLectivo),
                                        SQL.Parameter(Of Date)("dataInicioParaFiltro", dataInicioParaFiltro.Date),
                                        SQL.Parameter(Of Date)("DataMaxima", UtilService.CDateMinha(DataMaxima).Date))

            ' Each row is one matrícula in one turma. A row is dropped by the situation-7 rule, a
            ' missing identification record, an already-seen key or the PIEF rule.
            For Each Linha As DataRow In dt.Rows

                If Linha("IDSituacaoMatricula") IsNot DBNull.Value Then
                    ' Situation 7 rows get special handling. The row is dropped when the same
                    ' student has any other row in dt whose situation is not 7; otherwise it is
                    ' kept only when DataSituacaoMatricula exists and is later than DataMaxima.
                    ' Example: a student whose only row has a situation date after DataMaxima is
                    ' exported, but the same row dated on or before DataMaxima is not.
                    If CInt(Linha("IDSituacaoMatricula")) = 7 Then
                        ' Se o aluno estiver transferido e tiver outra inscrição de inicio depois da data limite, entao nao para apenas ignora
                        If dt.Select("IDAluno = " & CInt(Linha("IDAluno")) & " AND IDSituacaoMatricula <> 7").Length > 0 Then
                            ' The lookup searches dt only, so it sees just the rows that already
                            ' passed the SQL filters.
                            Continue For
                        End If

                        ' Vemos se foi transferido depois da data limite, se sim leva como inscrição valida senao ignoramos
                        If Linha("DataSituacaoMatricula") Is DBNull.Value OrElse UtilService.CDateMinha(CStr(Linha("DataSituacaoMatricula"))) <= UtilService.CDateMinha(DataMaxima) Then
                            ' A null situation date is treated as not later than DataMaxima, so
                            ' the row is dropped.
                            Continue For
                        End If
                    End If
                End If

                ' Stays Nothing when the student id is 0 or absent from ListaIdentificacoes. Such
                ' rows produce no DTO, because everything below sits inside the AlunoIdent IsNot
                ' Nothing block.
                Dim AlunoIdent As DALIDENT.IdentAluno = Nothing
                Dim ID_Aluno As Integer

                ID_Aluno = CInt(Linha("IDAluno"))
                If ID_Aluno <> 0 Then
                    AlunoIdent = ListaIdentificacoes.Find(Function(fa) fa.Pk_IdentAluno = ID_Aluno)
                End If

                'Dados para o EE

                'Tipo e-m: 0-Nada, 1-Mãe,2-Pai,3-Outro
                Dim tee As Integer = 0
                ' Guardian fields default to empty or 0 and are exported that way when there is no
                ' guardian or the source value is missing.
                Dim Nacio_Prog_Edu As String = ""
                Dim Nacio_Prog_EduNumInt As String = ""
                Dim FormacaoANumInt As Integer = 0
                Dim ProfissaoCodNumInt As String = ""
                Dim SitEmprego_CodNum As Integer = 0
                Dim CodDistrito As String = ""
                Dim CodConcelho As String = ""

                Dim DocIdentEE As String = ""
                Dim NumMembro As Integer = 0
                Dim DataNascEE As String = ""
                Dim Nacionalidade_MISI As String = ""
                Dim Naturalidade_MISI As String = ""
                Dim CLocal_MISI As String = ""

                Dim EMP_Temp_MISI As String = ""

                ' Per-parent fields. Each parent's values are filled only when that parent is not
                ' marked deceased.
                Dim FaltaEEPai As Boolean = False
                Dim NacioEEPai As String = ""
                Dim NatuEEPai As String = ""
                Dim EduEEPai As Integer = 0
                Dim ProfissaoEEPai As String = ""
                Dim SitEmpEEPai As Integer = 0
                Dim FaltaEEMae As Boolean = False
                Dim NacioEEMae As String = ""
                Dim NatuEEMae As String = ""
                Dim EduEEMae As Integer = 0
                Dim ProfissaoEEMae As String = ""
                Dim SitEmpEEMae As Integer = 0
                ' Filled from the matrícula row further down; it stays empty when the column is
                ' null.
                Dim IDMatriculaMISI As String = ""

                'LOOP
                If AlunoIdent IsNot Nothing Then

                    ' The key combines the identification id and the matrícula id, so 15 and 203
                    ' give "15#203". The same student with two matrículas therefore produces two
                    ' entries.
                    Dim ChaveAluno As String = AlunoIdent.Pk_IdentAluno & "#" & CInt(Linha("IDMatricula"))

                    If Not ListaAlunosAExportar.Contains(ChaveAluno) Then

                        Dim ID_Escola As Integer
                        Dim ID_ContratoME As Integer
                        ' The guardian is resolved from _ListaEE by Pk_EE. A null or 0
                        ' IDEncarregadoEducacao leaves it Nothing and all guardian fields at their
                        ' defaults.
                        Dim EE As DALIDENT.EncarregadoEducacao = Nothing

                        If Linha("IDEncarregadoEducacao") IsNot DBNull.Value Then

                            Dim ID_EE As Integer
                            ID_EE = CInt(Linha("IDEncarregadoEducacao"))
                            If ID_EE <> 0 Then
                                EE = _ListaEE.Find(Function(fa) fa.Pk_EE = ID_EE)
                            End If

                        End If

                        If EE IsNot Nothing Then

                            ' tee becomes the guardian's CodPar from _ListaTipoParentescoME. It
                            ' remains 0 when the type is unset, 0 or not found in that list.
                            If Not EE.TipoHasValue Then
                                tee = 0
                            Else

                                Dim IDTipoEE As Integer
                                IDTipoEE = EE.Tipo
                                Dim TParentescoEE As DALMISI.Parentesco_Misi = Nothing
                                If IDTipoEE <> 0 Then

                                    TParentescoEE = _ListaTipoParentescoME.Find(Function(fa) fa.IDParentesco = IDTipoEE)
                                    If TParentescoEE IsNot Nothing Then
                                        tee = TParentescoEE.CodPar
                                    End If
                                End If

                                ' Nacio_Prog_Edu receives the guardian's naturalidade and
                                ' Nacio_Prog_EduNumInt the nationality, both converted through
                                ' _ListaNacionalidade. Each code is looked up only when its
                                ' foreign key has a value.
                                If EE.Fk_NaturalidadeHasValue Then Nacio_Prog_Edu = DaAbreviaturaPaisNaturalidadeNacionalidade(EE.Fk_Naturalidade, _ListaNacionalidade)
                                If EE.Fk_NacionalidadeHasValue Then Nacio_Prog_EduNumInt = DaAbreviaturaPaisNaturalidadeNacionalidade(EE.Fk_Nacionalidade, _ListaNacionalidade)
                                If EE.Fk_FormacaoProfissionalHasValue Then FormacaoANumInt = DaCodigoFormacaoAcademica(EE.Fk_FormacaoProfissional, _ListaFormacaoAcademica)
                                If EE.Fk_ProfissaoHasValue Then ProfissaoCodNumInt = DaCodigoProfissao(EE.Fk_Profissao, _ListaProfissao)
                                If EE.Fk_SituacaoEmpregoHasValue Then SitEmprego_CodNum = DaCodigoSituacaoEmprego(EE.Fk_SituacaoEmprego, _ListaSitEmprego)
                                ' District and council codes come from GetDistrito and GetConcelho
                                ' and are passed last to the DTO.
                                If EE.Fk_DistritoHasValue Then CodDistrito = GetDistrito(EE.Fk_Distrito)
                                If EE.Fk_ConcelhoHasValue Then CodConcelho = GetConcelho(EE.Fk_Concelho)
                            End If

                        End If

                        ' NumMembro receives the document-type id and DocIdentEE the student's
                        ' OutroDocIdent. Both keep their defaults when no document type is set.
                        If AlunoIdent.Id_TipoDocIdentHasValue Then
                            NumMembro = AlunoIdent.Id_TipoDocIdent
                            DocIdentEE = AlunoIdent.OutroDocIdent
                        End If

                        If AlunoIdent.NascimentoHasValue Then DataNascEE = AlunoIdent.Nascimento.To_ddmmyyyy_ZeroPadded
                        If AlunoIdent.Id_NacionalidadeHasValue Then Nacionalidade_MISI = DaAbreviaturaPaisNaturalidadeNacionalidade(AlunoIdent.Id_Nacionalidade, _ListaNacionalidade)
                        If AlunoIdent.Id_NaturalidadePaisHasValue Then Naturalidade_MISI = DaAbreviaturaPaisNaturalidadeNacionalidade(AlunoIdent.Id_NaturalidadePais, _ListaNacionalidade)
                        ' A postal code id of 0 counts as absent. When the id is found in ListaCP,
                        ' the locality is written as Codigo-CP3 Localidade; for example, Codigo
                        ' 1000, CP3 001 and Localidade "X" give "1000-001 X".
                        If AlunoIdent.Id_Codigo_PostalHasValue Then
                            If AlunoIdent.Id_Codigo_Postal <> 0 Then
                                Dim CP As DALMISI.T_Codigos_Postai = Nothing
                                CP = ListaCP.Find(Function(fa) fa.Codigo_Postal = AlunoIdent.Id_Codigo_Postal)
                                If CP IsNot Nothing Then
                                    CLocal_MISI = CP.Codigo & "-" & CP.CP3 & " " & CP.Localidade
                                End If

                            End If
                        End If
                        ' The contact phone prefers the mobile number, then TELEFONE1.
                        ' Whitespace-only values count as empty, and the chosen value is passed
                        ' untrimmed.
                        If Trim(AlunoIdent.Telemovel) <> "" Then
                            EMP_Temp_MISI = AlunoIdent.Telemovel
                        ElseIf Trim(AlunoIdent.TELEFONE1) <> "" Then
                            EMP_Temp_MISI = AlunoIdent.TELEFONE1
                        End If

                        ' A missing deceased flag is written back as False on the AlunoIdent
                        ' object itself. That object comes from the caller's list, so the change
                        ' remains there after this call.
                        If Not AlunoIdent.Falecido_PaiHasValue Then AlunoIdent.Falecido_Pai = False
                        ' FaltaEEPai becomes True exactly when the father is not marked deceased.
                        ' Only then are his nationality, naturalidade, education, profession and
                        ' employment codes looked up.
                        If Not AlunoIdent.Falecido_Pai Then
                            FaltaEEPai = True
                            If AlunoIdent.Id_Nacionalidade_PaiHasValue Then NacioEEPai = DaAbreviaturaPaisNaturalidadeNacionalidade(AlunoIdent.Id_Nacionalidade_Pai, _ListaNacionalidade)
                            If AlunoIdent.Id_Naturalidade_PaiHasValue Then NatuEEPai = DaAbreviaturaPaisNaturalidadeNacionalidade(AlunoIdent.Id_Naturalidade_Pai, _ListaNacionalidade)
                            If AlunoIdent.Codigo_Nivel_PaiHasValue Then EduEEPai = DaCodigoFormacaoAcademica(AlunoIdent.Codigo_Nivel_Pai, _ListaFormacaoAcademica)
                            If AlunoIdent.Codigo_Socio_PaiHasValue Then ProfissaoEEPai = DaCodigoProfissao(AlunoIdent.Codigo_Socio_Pai, _ListaProfissao)
                            If AlunoIdent.Id_SituacaoEmp_PaiHasValue Then SitEmpEEPai = DaCodigoSituacaoEmprego(AlunoIdent.Id_SituacaoEmp_Pai, _ListaSitEmprego)
                        End If

                        ' Same rule for the mother, including the write-back of a missing flag.
                        If Not AlunoIdent.Falecido_MaeHasValue Then AlunoIdent.Falecido_Mae = False
                        If Not AlunoIdent.Falecido_Mae Then
                            FaltaEEMae = True
                            If AlunoIdent.Id_Nacionalidade_MaeHasValue Then NacioEEMae = DaAbreviaturaPaisNaturalidadeNacionalidade(AlunoIdent.Id_Nacionalidade_Mae, _ListaNacionalidade)
                            If AlunoIdent.Id_Naturalidade_MaeHasValue Then NatuEEMae = DaAbreviaturaPaisNaturalidadeNacionalidade(AlunoIdent.Id_Naturalidade_Mae, _ListaNacionalidade)
                            If AlunoIdent.Codigo_Nivel_MaeHasValue Then EduEEMae = DaCodigoFormacaoAcademica(AlunoIdent.Codigo_Nivel_Mae, _ListaFormacaoAcademica)
                            If AlunoIdent.Codigo_Socio_MaeHasValue Then ProfissaoEEMae = DaCodigoProfissao(AlunoIdent.Codigo_Socio_Mae, _ListaProfissao)
                            If AlunoIdent.Id_SituacaoEmp_MaeHasValue Then SitEmpEEMae = DaCodigoSituacaoEmprego(AlunoIdent.Id_SituacaoEmp_Mae, _ListaSitEmprego)
                        End If

                        ' Dados das moradas
                        'Constroi aqui moradas
                        Dim Cod_DGEEC As String = "0"
                        Dim CodAEsc0 As String = "0"
                        Dim CodMuni As String = "0"
                        ' Without a residence freguesia, all three codes stay "0". Otherwise the
                        ' freguesia code is cut by position: "110608" gives CodAEsc0 "1106" and
                        ' CodMuni "11". Mid returns fewer characters when the code is shorter.
                        If AlunoIdent.Id_Freguesia_ResidenciaHasValue Then

                            Cod_DGEEC = UtilServ.DaCodFreguesia(AlunoIdent.Id_Freguesia_Residencia, _ListaFreguesias)
                            CodAEsc0 = Mid(Cod_DGEEC, 1, 4)

                            CodMuni = Mid(Cod_DGEEC, 1, 2)

                        End If

                        ' IDEscola is the CodigoEscolaMISI of the agrupamento whose Numero equals
                        ' the turma's school id. It stays empty when that id is 0 or not found.
                        Dim IDEscola As String = ""
                        ID_Escola = CInt(Linha("IDEscola"))
                        If ID_Escola <> 0 Then
                            Dim Agrup As DALIDENT.EscolasAgrupamento = _ListaAgrupamentos.Find(Function(fa) fa.Numero = ID_Escola)
                            If Agrup IsNot Nothing Then
                                IDEscola = Agrup.CodigoEscolaMISI
                            End If
                        End If

                        Dim EntSubsidio As Integer = 0
                        Dim NumSubsidio As String = ""

                        ' NumSubsidio is copied even when SubsidioEntidade is unset.
                        If AlunoIdent.SubsidioEntidadeHasValue Then EntSubsidio = AlunoIdent.SubsidioEntidade
                        NumSubsidio = AlunoIdent.SubsidioNumero

                        Dim EscalaoEIniciativas As Integer
                        EscalaoEIniciativas = 0

                        ' After trimming, letter codes map to export values A→2, B→1 and C→3. Any
                        ' other value, lowercase letters included, or a null leaves 0.
                        If Linha("EscalaoEIniciativas") IsNot DBNull.Value Then
                            Select Case Trim(CStr(Linha("EscalaoEIniciativas")))
                                Case "A"
                                    EscalaoEIniciativas = 2

                                Case "B"
                                    EscalaoEIniciativas = 1

                                Case "C"
                                    EscalaoEIniciativas = 3

                            End Select
                        End If

                        Dim AbonoFamilia_Art4 As Integer = 0

                        If Linha("EscalaoAbonoFamilia") IsNot DBNull.Value Then
                            AbonoFamilia_Art4 = CInt(Linha("EscalaoAbonoFamilia"))
                        End If


                        ' Assigning Nothing to a Boolean gives False, so a null column is exported
                        ' as False, as with the other flags below.
                        Dim TemComputador As Boolean = Nothing

                        If Linha("TemComputador") IsNot DBNull.Value Then
                            TemComputador = CBool(Linha("TemComputador"))
                        End If

                        Dim TemInternet As Boolean = Nothing
                        If Linha("TemInternet") IsNot DBNull.Value Then
                            TemInternet = CBool(Linha("TemInternet"))
                        End If

                        Dim Trab_Estudante As Boolean = False

                        'o valor depois da Lei das GAF é 'NEEB' & NEEA; No inovar temos A & B
                        Dim Esc_Ase As Integer = 0


                        Dim Des_50_2005 As Integer = 0

                        Dim Currc_Alternat As Boolean = False
                        ' TryGetValue is given False as the fallback for AlunoPIEF. A PIEF student
                        ' is then dropped, before the key is recorded, when DataConclusaoPIEF is
                        ' earlier than dataMinimaParaPIEF. That read uses DataMaxima as its
                        ' fallback, and the comparison uses date parts only.
                        Dim Aluno_PIEF As Boolean = UtilServ.TryGetValue(Of Boolean)(Linha("AlunoPIEF"), False)
                        Dim Aluno_NEE As Boolean = False

                        Dim AnoTurma As Integer = 0
                        Dim NivelAno As Integer = 0

                        'So passamos os alunos que já concluíram o PIEF antes da data de PIEF
                        If Aluno_PIEF AndAlso MilaLia.Core.Extensions.Data.DataRows.Try(Of Date)(Linha, "DataConclusaoPIEF", UtilService.CDateMinha(DataMaxima)).Date < UtilService.CDateMinha(dataMinimaParaPIEF).Date Then Continue For

                        If Linha("TrabEstudante") IsNot DBNull.Value Then
                            Trab_Estudante = CBool(Linha("TrabEstudante"))
                        End If

                        If Linha("EscalaoAse") IsNot DBNull.Value Then

                            ' The trimmed, upper-cased text maps to 2 for the A forms (including
                            ' "NEEA") or 1 for the B forms (including "NEEB"). Anything else keeps
                            ' 0.
                            Select Case Trim(UCase(CStr(Linha("EscalaoAse"))))
                                Case "POPHA", "POPH A", "A", "NEEA"
                                    Esc_Ase = 2
                                Case "POPHB", "POPH B", "B", "NEEB"
                                    Esc_Ase = 1

                            End Select

                        End If

                        If Linha("Despacho50") IsNot DBNull.Value Then
                            Des_50_2005 = CInt(Linha("Despacho50"))
                        End If

                        If Linha("CurriculoAlternativo") IsNot DBNull.Value Then
                            Currc_Alternat = CBool(Linha("CurriculoAlternativo"))
                        End If

                        If Linha("NEE") IsNot DBNull.Value Then
                            Aluno_NEE = CBool(Linha("NEE"))
                        End If

                        If Linha("FKAnoTurma") IsNot DBNull.Value Then
                            AnoTurma = CInt(Linha("FKAnoTurma"))
                        End If

                        If Linha("FKNivelTurma") IsNot DBNull.Value Then
                            NivelAno = CInt(Linha("FKNivelTurma"))
                        End If

                        ' Kept as text, exactly as stored on the matrícula.
                        If Linha("IDMatriculaMISI") IsNot DBNull.Value Then
                            IDMatriculaMISI = CStr(Linha("IDMatriculaMISI"))
                        End If


                        Dim ID_Turma = CInt(Linha("IDTurma"))
                        ' CodTurma comes from ConstroiCodigoTurmaParaMISI for this school year and
                        ' turma, with all three option flags off.
                        Dim CodTurma = ConstroiCodigoTurmaParaMISI(AnoLectivo, ID_Turma, False, False, False)

                        ' The value 6 is used when the matrícula has no contract type or its id is
                        ' not in _ListaContratosME. Otherwise that list's CodME replaces it.
                        Dim Tipo_ContME As Integer = 6 'Outro
                        ID_ContratoME = 0
                        If Linha("IDContratoME") IsNot DBNull.Value Then
                            ID_ContratoME = CInt(Linha("IDContratoME"))
                        End If

                        If ID_ContratoME <> 0 Then
                            Dim TContME As DALMISI.TipoContratoME_Misi = _ListaContratosME.Find(Function(f) f.IDContrato = ID_ContratoME)
                            If TContME IsNot Nothing Then
                                Tipo_ContME = TContME.CodME
                            End If
                        End If


                        ' "999999999" is sent unless the social-service id is 1 to 5 and N_Benef
                        ' is numeric with exactly 9 characters; in that case Left(…, 9) returns
                        ' the whole value. Example: service 2 with "123456789" passes, while
                        ' "12345678" keeps the default.
                        Dim Num_Benef As String = "999999999"
                        If AlunoIdent.Id_Servico_Social.IsIn(New Integer() {1, 2, 3, 4, 5}) AndAlso IsNumeric(AlunoIdent.N_Benef) AndAlso AlunoIdent.N_Benef.Length = 9 Then
                            Num_Benef = Left(AlunoIdent.N_Benef, 9)
                        End If

                        ' Positional constructor, so the argument order must match
                        ' DTODadosAlunoMISI exactly; the literals 0, False, 2 and False fill fixed
                        ' positions. Line breaks in the residence become spaces and the
                        ' nationality and naturalidade strings are trimmed, while name and email
                        ' pass unchanged.
                        ListaAlunos.Add(New DTODadosAlunoMISI(CInt(Linha("IDAluno")), CInt(Linha("IDMatricula")), CInt(Linha("IDTurma")), CodTurma, IDEscola, AlunoIdent.Nome, _
                                                              AlunoIdent.NumeroProcesso, DocIdentEE, NumMembro, DataNascEE, Trim(Nacionalidade_MISI), Trim(Naturalidade_MISI), _
                                                              AlunoIdent.Sexo, Replace(AlunoIdent.Residencia, vbCrLf, " "), CLocal_MISI, EMP_Temp_MISI, AlunoIdent.Email, FaltaEEPai, Trim(NatuEEPai), _
                                                              Trim(NacioEEPai), EduEEPai, ProfissaoEEPai, SitEmpEEPai, FaltaEEMae, Trim(NatuEEMae), Trim(NacioEEMae), EduEEMae, _
                                                              ProfissaoEEMae, SitEmpEEMae, tee, Trim(Nacio_Prog_Edu), Trim(Nacio_Prog_EduNumInt), FormacaoANumInt, ProfissaoCodNumInt, SitEmprego_CodNum, _
                                                              CodMuni, CodAEsc0, Cod_DGEEC, EntSubsidio, NumSubsidio, EscalaoEIniciativas, AbonoFamilia_Art4, TemComputador, TemInternet, _
                                                              Trab_Estudante, Esc_Ase, Aluno_NEE, Des_50_2005, Currc_Alternat, AnoTurma, NivelAno, 0, Aluno_PIEF, IDMatriculaMISI, Tipo_ContME, False, _
                                                              2, False, AlunoIdent.NFiscal, Num_Benef, AlunoIdent.NumUnicoMISI, CodConcelho, CodDistrito))

                        ' The key is recorded only after a DTO is added. A row dropped by the PIEF
                        ' rule therefore leaves its key free, and a later row with the same key is
                        ' evaluated again.
                        ListaAlunosAExportar.Add(ChaveAluno)
                    End If
                End If
            Next

            ' Returned in the row order of dt, minus the dropped rows.
            Return ListaAlunos

        End Function
#End Region

    End Class

End Namespace
