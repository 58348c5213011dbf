' Builds the list of secondary-school student records for the MISI export of one school year. It
' first reloads the class-level lookup lists, then runs one SQL query on the Basico provider that
' returns enrolments in the chosen classes. It drops some rows with situation 7 and joins each
' remaining row to the caller's identification, postcode and guardian lists. The class-level
' lookups and helper methods turn internal IDs into the codes that go into each DTO. A composite
' key stops the same identification-and-enrolment pair from being added twice.
Option Strict Off

Imports InovarDal
Imports InovarDal.SubSonicHelper
Imports MilaLia.Core.SQL
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions
Imports InovarDal.DALIDENT


Namespace GLOBAL_

    Partial Public Class ExportacaoMISIService

        ''' <summary>
        ''' ListaIdentificacoes, ListaCP and _ListaEE are searched in memory with Find, so they must
        ''' already hold every student, postcode and guardian that the query can return. Only the
        ''' keys of ListaTurmasMatrizSecundarioExportar are read, as the class IDs to include.
        ''' DataMaxima is a date string parsed by UtilService.CDateMinha. It is used both as a SQL
        ''' parameter and when comparing situation dates.
        ''' </summary>
        Public Function DaListaAlunosParaExportacaoMISI_Secundario(AnoLectivo As Integer, DataMaxima As String, ListaIdentificacoes As List(Of InovarDal.DALIDENT.IdentAluno), ListaCP As List(Of InovarDal.DALMISI.T_Codigos_Postai), ListaTurmasMatrizSecundarioExportar As Dictionary(Of Integer, List(Of Integer)), _ListaEE As List(Of InovarDal.DALIDENT.EncarregadoEducacao)) As List(Of TalroZo.DALDTOs.DTODadosAlunoMISI)
            Dim Lista As New List(Of TalroZo.DALDTOs.DTODadosAlunoMISI)
            Dim objUtilService As New UtilService
            ' Holds keys of the form "IdentPK#MatriculaID" for the records already added. A later
            ' row with the same key is skipped.
            Dim ListaIDMatriculasParaNaoRepetir As New List(Of String)

            ' Called before anything else because the loop reads the class-level lists, such as
            ' _ListaNacionalidade, _ListaTipoParentescoME, _ListaFreguesias, _ListaAgrupamentos
            ' and _ListaContratosME.
            Call CarregaListasGenericas()

            'constroi a lista de turmas para o IN do SQL para vir apenas as incluidas
            Dim IncluiArray As String = "(-1"
            ' Builds the IN list for the SQL. For example, keys 12 and 40 give "(-1, 12, 40)". The
            ' leading -1 keeps the list syntactically valid when the dictionary is empty. Keys are
            ' integers, so only digits go into the string.
            For Each ChavePK As Integer In ListaTurmasMatrizSecundarioExportar.Keys
                IncluiArray += ", " & ChavePK
            Next
            ' The closing parenthesis finishes the IN list that is started with "(-1".
            IncluiArray += ")"

            ' Lower bound for the enrolment-date filter, bound to @dataInicioParaFiltro. For
            ' example, AnoLectivo 2015 gives 1 June 2015.
            Dim ComparisonDate As Date = New DateTime(AnoLectivo, 6, 1)

            'alunos com matricula ativa, alunos que desistiram em data posterior à data maxima
            Dim SQL1 As String = InovarDal.DALENSINOBASICO.DB.Select(InovarDal.DALENSINOBASICO.Turma.Columns.Pk_Turma & " AS IDTurma", _
                      InovarDal.DALENSINOBASICO.Turma.Columns.Designacao & " AS NomeTurma", _
                      InovarDal.DALENSINOBASICO.Turma.Columns.Fk_Ano & " AS IDAno", _
                      InovarDal.DALENSINOBASICO.Matricula.Columns.Pk_Matricula & " AS IDMatricula", _
                      InovarDal.DALENSINOBASICO.Matricula.Columns.Fk_Aluno & " AS IDAluno", _
                      InovarDal.DALENSINOBASICO.Matricula.Columns.Fk_EncarregadoEducacao & " AS IDEncarregadoEducacao", _
                      InovarDal.DALENSINOBASICO.Turma.Columns.Fk_Escola & " AS IDEscola", _
                      InovarDal.DALENSINOBASICO.Matricula.Columns.EscalaoEIniciativas & " AS EscalaoEIniciativas", _
                      InovarDal.DALENSINOBASICO.Matricula.Columns.EscalaoAbonoFamilia & " AS EscalaoAbonoFamilia", _
                      InovarDal.DALENSINOBASICO.Matricula.Columns.TemComputador & " AS TemComputador", _
                      InovarDal.DALENSINOBASICO.Matricula.Columns.TemInternet & " AS TemInternet", _
                      InovarDal.DALENSINOBASICO.Matricula.Columns.TrabalhadorEstudante & " AS TrabEstudante", _
                      InovarDal.DALENSINOBASICO.Matricula.Columns.EscalaoAse & " AS EscalaoAse", _
                      InovarDal.DALENSINOBASICO.Matricula.Columns.Despacho50_2005 & " AS Despacho50", _
                      InovarDal.DALENSINOBASICO.Matricula.Columns.CurriculoAlternativo & " AS CurriculoAlternativo", _
                      InovarDal.DALENSINOBASICO.Matricula.Columns.Fk_AnoNaTurma & " AS FKAnoTurma", _
                      InovarDal.DALENSINOBASICO.Matricula.Columns.Fk_Nivel & " AS FKNivelTurma", _
                      InovarDal.DALENSINOBASICO.Matricula.Columns.AlunoPIEF & " AS AlunoPIEF", _
                      InovarDal.DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula & " AS IDSituacaoMatricula", _
                      InovarDal.DALENSINOBASICO.Matricula.Columns.Fk_TipoContratoME & " AS IDContratoME", _
                      InovarDal.DALENSINOBASICO.Matricula.Columns.AlunoComNEE & " AS NEE", _
                      InovarDal.DALENSINOBASICO.Matricula.Columns.DataSituacaoDaMatricula & " AS DataSituacaoMatricula").From(InovarDal.DALENSINOBASICO.Turma.Schema).InnerJoin(InovarDal.DALENSINOBASICO.Matricula.Fk_TurmaColumn, InovarDal.DALENSINOBASICO.Turma.Pk_TurmaColumn).BuildSqlStatement()
            ' Keeps rows of this school year and of the listed classes only. It excludes
            ' situations 8 and 9, accepts only year IDs 14, 15 and 16, and needs the enrolment
            ' date between ComparisonDate and DataMaxima (clause built by SQLIsBetweenParam). The
            ' ExportaAlunoMISI flag must be non-zero. Situation 7 rows still arrive here and are
            ' filtered in code below.
            SQL1 += "WHERE (" & InovarDal.DALENSINOBASICO.Turma.Columns.AnoLectivo & " = @AnoLectivo) AND (" & InovarDal.DALENSINOBASICO.Tables.Turma & "." & InovarDal.DALENSINOBASICO.Turma.Columns.Pk_Turma & " IN " & IncluiArray & ") AND (" & InovarDal.DALENSINOBASICO.Tables.Matricula & "." & InovarDal.DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula & " NOT IN (8, 9)) AND (" & InovarDal.DALENSINOBASICO.Tables.Turma & "." & InovarDal.DALENSINOBASICO.Turma.Columns.Fk_Ano & " IN (14, 15, 16)) AND (" & objUtilService.SQLIsBetweenParam(DALENSINOBASICO.Matricula.DataMatriculaColumn.QualifiedName, "dataInicioParaFiltro", "DataMaxima") & ")" & " AND (" & InovarDal.DALENSINOBASICO.Matricula.Columns.ExportaAlunoMISI & " <> 0) "
            ' Groups by every selected column, which collapses identical rows produced by the
            ' Turma–Matricula join. If a column is added to the SELECT, it has to be added here
            ' too or the grouping query will fail.
            SQL1 += "GROUP BY " & DALENSINOBASICO.Turma.Columns.Pk_Turma & ", " & DALENSINOBASICO.Turma.Columns.Designacao & ", " & DALENSINOBASICO.Turma.Columns.Fk_Ano & ", " & DALENSINOBASICO.Matricula.Columns.Pk_Matricula & ", " & DALENSINOBASICO.Matricula.Columns.Fk_Aluno & ", " & DALENSINOBASICO.Matricula.Columns.Fk_EncarregadoEducacao & " , " & DALENSINOBASICO.Turma.Columns.Fk_Escola & ", " & DALENSINOBASICO.Matricula.Columns.EscalaoEIniciativas & ", " & DALENSINOBASICO.Matricula.Columns.TemComputador & ", " & DALENSINOBASICO.Matricula.Columns.TemInternet & ", " & DALENSINOBASICO.Matricula.Columns.EscalaoAbonoFamilia & ", " & DALENSINOBASICO.Matricula.Columns.TrabalhadorEstudante & ", " & DALENSINOBASICO.Matricula.Columns.EscalaoAse & ", " & DALENSINOBASICO.Matricula.Columns.Despacho50_2005 & ", " & DALENSINOBASICO.Matricula.Columns.CurriculoAlternativo & ", " & DALENSINOBASICO.Matricula.Columns.Fk_AnoNaTurma & ", " & DALENSINOBASICO.Matricula.Columns.Fk_Nivel & ", " & DALENSINOBASICO.Matricula.Columns.AlunoPIEF & ", " & DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula & ", " & DALENSINOBASICO.Matricula.Columns.Fk_TipoContratoME & ", " & DALENSINOBASICO.Matricula.Columns.AlunoComNEE & ", " & DALENSINOBASICO.Matricula.Columns.DataSituacaoDaMatricula
            ' The parameter names must match the @ placeholders in SQL1. Only the date part of
            ' each date is sent, so the time of day plays no part in the filter.
            Dim DT1 As DataTable = Q(ConnString.SubsonicProviderHelpers.Basico, SQL1, Parameter(Of Integer)("AnoLectivo", AnoLectivo), Parameter(Of DateTime)("dataInicioParaFiltro", ComparisonDate.Date), Parameter(Of DateTime)("DataMaxima", UtilService.CDateMinha(DataMaxima).Date))

            ' Each row is one enrolment in one class. A student can appear in several rows, which
            ' is why the situation-7 check below looks at the whole table.
            For Each DR As DataRow In DT1.Rows
                ' Rows with a null situation, or with any situation other than 7, go straight on
                ' to export.
                If Not DR("IDSituacaoMatricula") Is DBNull.Value Then
                    ' Situation 7 rows are exported only if both of the checks below pass.
                    If CInt(DR("IDSituacaoMatricula")) = 7 Then

                        'verificar se o aluno tem alguma matricula ativa e nesse caso n exportamos
                        If DT1.Select("IDAluno = " & CInt(DR("IDAluno")) & " AND IDSituacaoMatricula <> 7").Length > 0 Then
                            Continue For
                        End If

                        'verificar se o aluno desistiu até à data maxima porque nesse caso não o exportamos
                        If DR("DataSituacaoMatricula") Is DBNull.Value Then
                            ' With no situation date there is nothing to compare with DataMaxima,
                            ' so the row is dropped.
                            Continue For
                        End If

                        ' Keeps the row only when the situation date is strictly after DataMaxima.
                        ' For example, with DataMaxima 31/12/2015, a date of 15/01/2016 is
                        ' exported and a date of 10/12/2015 is skipped. Both strings go through
                        ' CDateMinha so they are compared as dates.
                        If UtilService.CDateMinha(CStr(DR("DataSituacaoMatricula"))) <= UtilService.CDateMinha(DataMaxima) Then
                            Continue For
                        End If
                    End If
                End If

                Dim DadosIdentificacao As InovarDal.DALIDENT.IdentAluno = Nothing
                Dim IDAluno As Integer = CInt(DR("IDAluno"))
                ' An ID of 0, or no match in the list, leaves DadosIdentificacao as Nothing. In
                ' that case the whole row is skipped at the next check.
                If IDAluno <> 0 Then DadosIdentificacao = ListaIdentificacoes.Find(Function(x) (x.Fk_Aluno = IDAluno))

                ' The export defaults: 0 for codes, "" for text and False for flags. Any value
                ' that cannot be resolved below is sent with these defaults.
                Dim EE_CodParentescoMisi As Integer = 0
                Dim EE_Naturalidade As String = ""
                Dim EE_Nacionalidade As String = ""
                Dim EE_FormacaoAcademica As Integer = 0
                Dim EE_Profissao As String = ""
                Dim EE_SitProf As Integer = 0
                Dim EE_Distrito As String = ""
                Dim EE_Concelho As String = ""

                Dim EE_DocIdent As String = ""
                Dim EE_TipoDocIdent As Integer = 0
                Dim EE_DataNasc As String = ""
                Dim EE_Nacionalidade2 As String = ""
                Dim EE_Naturalidade2 As String = ""
                Dim EE_LocalidadeCodPost As String = ""
                Dim EE_NumTelefone As String = ""
                ' PaiVivo and MaeVivo become True only when the matching Falecido flag is False or
                ' missing.
                Dim PaiVivo As Boolean = False
                Dim PaiNacionalidade As String = ""
                Dim PaiNaturalidade As String = ""
                Dim PaiNivelAcademico As Integer = 0
                Dim PaiSocioProf As String = ""
                Dim PaiSitProf As Integer = 0
                Dim MaeVivo As Boolean = False
                Dim MaeNacionalidade As String = ""
                Dim MaeNaturalidade As String = ""
                Dim MaeNivelAcademico As Integer = 0
                Dim MaeSocioProf As String = ""
                Dim MaeSitProf As Integer = 0

                ' Students with no identification record are left out of the result without any
                ' message.
                If Not DadosIdentificacao Is Nothing Then
                    ' For example, Pk_IdentAluno 55 with IDMatricula 310 gives "55#310".
                    Dim KeyMatricula As String = DadosIdentificacao.Pk_IdentAluno & "#" & CInt(DR("IDMatricula"))

                    ' Only the first row with a given key is exported. Later rows for the same
                    ' pair are ignored.
                    If Not ListaIDMatriculasParaNaoRepetir.Contains(KeyMatricula) Then
                        'todos os dados pessoais, morada e contactos são de identificacao dele
                        'os dados da mae e pai estao nos dados de identificacao no pai ou da mae
                        'qualificações e situações profissionais estao no ficheiro do enc de educa
                        '-----------ENCARREGADO DE EDUCAÇÃO-------------
                        Dim EncEduca As InovarDal.DALIDENT.EncarregadoEducacao = Nothing
                        ' The guardian comes from the enrolment row, not from the identification
                        ' record. A null or 0 ID leaves EncEduca as Nothing and all EE_ guardian
                        ' fields at their defaults.
                        If Not DR("IDEncarregadoEducacao") Is DBNull.Value Then
                            Dim IDEE As Integer = CInt(DR("IDEncarregadoEducacao"))
                            If IDEE <> 0 Then EncEduca = _ListaEE.Find(Function(x) (x.Pk_EncarregadoEducacao = IDEE))
                        End If

                        If Not EncEduca Is Nothing Then
                            ' Every guardian field is filled only inside this branch. If Tipo has
                            ' no value, nationality, profession and the other guardian fields stay
                            ' empty even when they are recorded.
                            If EncEduca.TipoHasValue Then
                                'com o EncEduca.Tipo vindo do ficheiro de identificacao a informação do codigo ministerial do encarregado de educação
                                'por exemplo 4 = avô, 8 = cuidador, 5 = tio, etc
                                '4	AVÔ
                                '29	CÔNJUGE
                                '28	FILHO
                                '31	IRMÃO
                                '27	MÃE
                                '26	PAI
                                '30	TIO
                                '32	Tutor/Instituição
                                Dim IDTipoParentesco As Integer = EncEduca.Tipo
                                Dim objParentesco As InovarDal.DALMISI.Parentesco_Misi = Nothing
                                ' Tipo 0, or a Tipo with no match in _ListaTipoParentescoME,
                                ' leaves EE_CodParentescoMisi at 0.
                                If IDTipoParentesco <> 0 Then
                                    objParentesco = _ListaTipoParentescoME.Find(Function(x) (x.ID_Parentesco = IDTipoParentesco))
                                    'esta tabela do ME da código ministerial
                                    If Not objParentesco Is Nothing Then EE_CodParentescoMisi = objParentesco.CodPar
                                End If

                                'com o id vindo do ficheiro de identificação a string da naturalidade/nacionalidade
                                If EncEduca.Fk_NaturalidadeHasValue Then EE_Naturalidade = DaAbreviaturaPaisNaturalidadeNacionalidade(EncEduca.Fk_Naturalidade, _ListaNacionalidade)
                                ' Nationality and naturality are both resolved against
                                ' _ListaNacionalidade. Naturality is therefore exported as a
                                ' country abbreviation, the same as nationality.
                                If EncEduca.Fk_NacionalidadeHasValue Then EE_Nacionalidade = DaAbreviaturaPaisNaturalidadeNacionalidade(EncEduca.Fk_Nacionalidade, _ListaNacionalidade)

                                'com o id vindo do ficheiro de identificação o Codigo_Nivel do ME
                                If EncEduca.Fk_FormacaoProfissionalHasValue Then EE_FormacaoAcademica = DaCodigoFormacaoAcademica(EncEduca.Fk_FormacaoProfissional, _ListaFormacaoAcademica)
                                If EncEduca.Fk_ProfissaoHasValue Then EE_Profissao = DaCodigoProfissao(EncEduca.Fk_Profissao, _ListaProfissao)
                                If EncEduca.Fk_SituacaoEmpregoHasValue Then EE_SitProf = DaCodigoSituacaoEmprego(EncEduca.Fk_SituacaoEmprego, _ListaSitEmprego)

                                ' District and municipality are looked up by ID through
                                ' GetDistrito and GetConcelho. They reach the DTO as EE_Distrito
                                ' and EE_Concelho.
                                If EncEduca.Fk_DistritoHasValue Then EE_Distrito = GetDistrito(EncEduca.Fk_Distrito)
                                If EncEduca.Fk_ConcelhoHasValue Then EE_Concelho = GetConcelho(EncEduca.Fk_Concelho)
                            Else
                                ' Sets the same value as the default; it makes explicit that a
                                ' guardian without Tipo has kinship code 0.
                                EE_CodParentescoMisi = 0
                            End If
                        End If

                        '---------------------------------------
                        'aqui temos de ir buscar os dados ao ficheiro de identificacao
                        If DadosIdentificacao.Id_TipoDocIdentHasValue Then
                            EE_TipoDocIdent = DadosIdentificacao.Id_TipoDocIdent
                            EE_DocIdent = DadosIdentificacao.OutroDocIdent
                        End If
                        ' The birth date is exported as a zero-padded day-month-year string. If no
                        ' birth date is recorded, it stays "".
                        If DadosIdentificacao.NascimentoHasValue Then EE_DataNasc = DadosIdentificacao.Nascimento.To_ddmmyyyy_ZeroPadded

                        'com o id vindo do ficheiro de identificação a string da naturalidade/nacionalidade
                        If DadosIdentificacao.Id_NacionalidadeHasValue Then EE_Nacionalidade2 = DaAbreviaturaPaisNaturalidadeNacionalidade(DadosIdentificacao.Id_Nacionalidade, _ListaNacionalidade)
                        ' Same lookup as for the guardian, here for the student's nationality and
                        ' country of birth.
                        If DadosIdentificacao.Id_NaturalidadePaisHasValue Then EE_Naturalidade2 = DaAbreviaturaPaisNaturalidadeNacionalidade(DadosIdentificacao.Id_NaturalidadePais, _ListaNacionalidade)

                        ' A postcode ID of 0 is treated as missing.
                        If DadosIdentificacao.Id_Codigo_PostalHasValue Then
                            If DadosIdentificacao.Id_Codigo_Postal <> 0 Then
                                Dim ObjCP As InovarDal.DALMISI.T_Codigos_Postai = Nothing
                                ObjCP = ListaCP.Find(Function(x) (x.ID = DadosIdentificacao.Id_Codigo_Postal))
                                ' For example, Codigo "4700", CP3 "123" and Localidade "Braga"
                                ' give "4700-123 Braga".
                                If Not ObjCP Is Nothing Then EE_LocalidadeCodPost = ObjCP.Codigo & "-" & ObjCP.CP3 & " " & ObjCP.Localidade
                            End If
                        End If

                        ' Prefers the mobile number and falls back to TELEFONE1. VB's Trim treats
                        ' Nothing as "", so a missing number counts as blank.
                        If Trim(DadosIdentificacao.Telemovel) <> "" Then
                            EE_NumTelefone = DadosIdentificacao.Telemovel
                        ElseIf Trim(DadosIdentificacao.TELEFONE1) <> "" Then
                            EE_NumTelefone = DadosIdentificacao.TELEFONE1
                        End If

                        '------------DADOS DOS PAIS-----------
                        If Not DadosIdentificacao.Falecido_PaiHasValue Then DadosIdentificacao.Falecido_Pai = False
                        ' For a deceased father, PaiVivo stays False and all of his fields stay
                        ' empty or 0.
                        If Not DadosIdentificacao.Falecido_Pai Then
                            PaiVivo = True

                            If DadosIdentificacao.Id_Nacionalidade_PaiHasValue Then PaiNacionalidade = DaAbreviaturaPaisNaturalidadeNacionalidade(DadosIdentificacao.Id_Nacionalidade_Pai, _ListaNacionalidade)
                            If DadosIdentificacao.Id_Naturalidade_PaiHasValue Then PaiNaturalidade = DaAbreviaturaPaisNaturalidadeNacionalidade(DadosIdentificacao.Id_Naturalidade_Pai, _ListaNacionalidade)
                            If DadosIdentificacao.Codigo_Nivel_PaiHasValue Then PaiNivelAcademico = DaCodigoFormacaoAcademica(DadosIdentificacao.Codigo_Nivel_Pai, _ListaFormacaoAcademica)
                            If DadosIdentificacao.Codigo_Socio_PaiHasValue Then PaiSocioProf = DaCodigoProfissao(DadosIdentificacao.Codigo_Socio_Pai, _ListaProfissao)
                            If DadosIdentificacao.Id_SituacaoEmp_PaiHasValue Then PaiSitProf = DaCodigoSituacaoEmprego(DadosIdentificacao.Id_SituacaoEmp_Pai, _ListaSitEmprego)
                        End If

                        ' Same rule as for the father: a missing flag is stored as False on the
                        ' shared object, and the mother's fields are filled only if she is not
                        ' marked deceased.
                        If Not DadosIdentificacao.Falecido_MaeHasValue Then DadosIdentificacao.Falecido_Mae = False
                        If Not DadosIdentificacao.Falecido_Mae Then
                            MaeVivo = True

                            If DadosIdentificacao.Id_Nacionalidade_MaeHasValue Then MaeNacionalidade = DaAbreviaturaPaisNaturalidadeNacionalidade(DadosIdentificacao.Id_Nacionalidade_Mae, _ListaNacionalidade)
                            If DadosIdentificacao.Id_Naturalidade_MaeHasValue Then MaeNaturalidade = DaAbreviaturaPaisNaturalidadeNacionalidade(DadosIdentificacao.Id_Naturalidade_Mae, _ListaNacionalidade)
                            If DadosIdentificacao.Codigo_Nivel_MaeHasValue Then MaeNivelAcademico = DaCodigoFormacaoAcademica(DadosIdentificacao.Codigo_Nivel_Mae, _ListaFormacaoAcademica)
                            If DadosIdentificacao.Codigo_Socio_MaeHasValue Then MaeSocioProf = DaCodigoProfissao(DadosIdentificacao.Codigo_Socio_Mae, _ListaProfissao)
                            If DadosIdentificacao.Id_SituacaoEmp_MaeHasValue Then MaeSitProf = DaCodigoSituacaoEmprego(DadosIdentificacao.Id_SituacaoEmp_Mae, _ListaSitEmprego)
                        End If

                        ' All three codes default to "0" when there is no parish of residence.
                        Dim CodFregResid As String = "0"
                        Dim CodConcelho As String = "0"
                        Dim CodDistrito As String = "0"
                        If DadosIdentificacao.Id_Freguesia_ResidenciaHasValue Then
                            CodFregResid = objUtilService.DaCodFreguesia(DadosIdentificacao.Id_Freguesia_Residencia, _ListaFreguesias)
                            ' The municipality and district codes are the first 4 and first 2
                            ' characters of the parish code. For example, "030512" gives "0305"
                            ' and "03". A shorter code gives whatever characters exist.
                            CodConcelho = Mid(CodFregResid, 1, 4)
                            CodDistrito = Mid(CodFregResid, 1, 2)
                        End If

                        '--------------------------------------------
                        Dim CodeEscola As String = ""
                        ' The school code is the CodigoEscolaMISI of the first _ListaAgrupamentos
                        ' entry for this class's school. It stays "" when the school ID is 0 or
                        ' has no entry.
                        Dim IDEscola As Integer = CInt(DR("IDEscola"))
                        If IDEscola <> 0 Then
                            Dim objAgrup As EscolasAgrupamento = _ListaAgrupamentos.Find(Function(x) (x.Fk_Escola = IDEscola))
                            If Not objAgrup Is Nothing Then CodeEscola = objAgrup.CodigoEscolaMISI
                        End If

                        'SubsidioEntidade e Numero Subsidio estao no ficheiro do aluno
                        Dim SubsidioEntidade As Integer = 0
                        Dim SubsidioNumero As String = ""

                        Dim Escalao As Integer = 0
                        Dim EscalaoAbonoFamilia As Integer = 0
                        Dim TemComputador As Boolean = False
                        Dim TemInternet As Boolean = False
                        Dim TrabEstudante As Boolean = False
                        Dim EscalaoAse As Integer = 0
                        Dim Despacho50 As Integer = 0
                        Dim CurriculoAlternativo As Boolean = False
                        Dim AnoNoAnoCivil As Integer = 0
                        Dim AnoInscritoNaTurma As Integer = 0
                        Dim CodigoTurmaParaMISI As String = ""
                        Dim TipoContratoME As Integer = 0
                        Dim TipoModalidadeEducacao As Boolean = False
                        ' The TryGetValue helper is given False as the value to use when the
                        ' column holds no usable Boolean.
                        Dim AlunoPIEF As Boolean = objUtilService.TryGetValue(Of Boolean)(DR("AlunoPIEF"), False)
                        Dim NumIdentSS As String = ""

                        ' SubsidioNumero is copied as it stands, with no HasValue check, unlike
                        ' SubsidioEntidade.
                        If DadosIdentificacao.SubsidioEntidadeHasValue Then SubsidioEntidade = DadosIdentificacao.SubsidioEntidade
                        SubsidioNumero = DadosIdentificacao.SubsidioNumero

                        If Not DR("EscalaoEIniciativas") Is DBNull.Value Then
                            ' Maps the stored letter to the export code: "A" gives 2, "B" gives 1,
                            ' "C" gives 3. Any other value, or null, gives 0.
                            Select Case Trim(CStr(DR("EscalaoEIniciativas")))
                                Case "A"
                                    Escalao = 2
                                Case "B"
                                    Escalao = 1
                                Case "C"
                                    Escalao = 3
                            End Select
                        End If

                        ' These columns are converted directly with CInt and CBool. Non-null
                        ' values must therefore be convertible.
                        If Not DR("EscalaoAbonoFamilia") Is DBNull.Value Then EscalaoAbonoFamilia = CInt(DR("EscalaoAbonoFamilia"))
                        If Not DR("TemComputador") Is DBNull.Value Then TemComputador = CBool(DR("TemComputador"))
                        If Not DR("TemInternet") Is DBNull.Value Then TemInternet = CBool(DR("TemInternet"))
                        If Not DR("TrabEstudante") Is DBNull.Value Then TrabEstudante = CBool(DR("TrabEstudante"))

                        If Not DR("EscalaoAse") Is DBNull.Value Then
                            ' The value is trimmed and upper-cased first, so "poph a" matches
                            ' "POPH A" and gives 2. Values in the B group give 1, and anything
                            ' else gives 0.
                            Select Case Trim(UCase(CStr(DR("EscalaoAse"))))
                                Case "POPHA", "POPH A", "A", "NEEA"
                                    EscalaoAse = 2
                                Case "POPHB", "POPH B", "B", "NEEB"
                                    EscalaoAse = 1
                            End Select
                        End If

                        If Not DR("Despacho50") Is DBNull.Value Then Despacho50 = CInt(DR("Despacho50"))
                        If Not DR("CurriculoAlternativo") Is DBNull.Value Then CurriculoAlternativo = CBool(DR("CurriculoAlternativo"))
                        ' The NEE flag of the enrolment is what fills TipoModalidadeEducacao.
                        If Not DR("NEE") Is DBNull.Value Then TipoModalidadeEducacao = CBool(DR("NEE"))

                        ' Both year values take the class's year ID (IDAno), which the SQL
                        ' restricts to 14, 15 or 16.
                        AnoInscritoNaTurma = CInt(DR("IDAno"))
                        AnoNoAnoCivil = CInt(DR("IDAno"))

                        '783536_CE__  8D2  A
                        '2008_CE__  8D2  A
                        CodigoTurmaParaMISI = ConstroiCodigoTurmaParaMISI(AnoLectivo, CInt(DR("IDTurma")), False, False, False)

                        '3	Estágio Profissional
                        '2	Contrato de Emprego
                        '1	Bolsa de Ensino
                        '7	Volon. Sem formação profis
                        '6	Voluntariado
                        '5	Tirocínio
                        TipoContratoME = 6
                        ' TipoContratoME starts at 6. It is replaced only when IDContratoME is
                        ' non-null, non-zero and found in _ListaContratosME. For example, a null
                        ' column, 0 or an unknown ID all export 6.
                        Dim TipoContrato As Integer = 0
                        If Not DR("IDContratoME") Is DBNull.Value Then TipoContrato = CInt(DR("IDContratoME"))
                        If TipoContrato <> 0 Then
                            Dim objTipoContratoME As InovarDal.DALMISI.TipoContratoME_Misi = _ListaContratosME.Find(Function(x) (x.ID_TipoContratoME = TipoContrato))
                            If Not objTipoContratoME Is Nothing Then TipoContratoME = objTipoContratoME.CodME
                        End If


                        '-------NUM IDENT SEG SOCIAL----------
                        '1	Sem Vínculo
                        '2	APEE
                        '4	Duvida
                        '5	Universal
                        NumIdentSS = "999999999"
                        If DadosIdentificacao.Id_Servico_Social.IsIn(1, 2, 3, 4, 5) Then
                            ' Because of AndAlso, Length is not read when IsNumeric fails,
                            ' including when N_Benef is Nothing.
                            If IsNumeric(DadosIdentificacao.N_Benef) AndAlso DadosIdentificacao.N_Benef.Length = 9 Then
                                ' Length is already known to be 9 here, so Left returns the whole
                                ' value.
                                NumIdentSS = Left(DadosIdentificacao.N_Benef, 9)
                            End If
                        End If

                        ' The DTO takes its values by position, so the order must match the
                        ' constructor exactly. The literals 0, "", False, 2 and False are the same
                        ' for every secondary-school record. Residence line breaks (vbCrLf) are
                        ' replaced with spaces so the address stays on one line.
                        Lista.Add(New TalroZo.DALDTOs.DTODadosAlunoMISI(CInt(DR("IDAluno")), _
                                                           CInt(DR("IDMatricula")), _
                                                           CInt(DR("IDTurma")), _
                                                           CodigoTurmaParaMISI, _
                                                           CodeEscola, _
                                                           DadosIdentificacao.Nome, _
                                                           DadosIdentificacao.NumeroProcesso, _
                                                           EE_DocIdent, _
                                                           EE_TipoDocIdent, _
                                                           EE_DataNasc, _
                                                           Trim(EE_Nacionalidade2), _
                                                           Trim(EE_Naturalidade2), _
                                                           DadosIdentificacao.Sexo, _
                                                           Replace(DadosIdentificacao.Residencia, vbCrLf, " "), _
                                                           EE_LocalidadeCodPost, _
                                                           EE_NumTelefone, _
                                                           DadosIdentificacao.Email, _
                                                           PaiVivo, _
                                                           Trim(PaiNaturalidade), _
                                                           Trim(PaiNacionalidade), _
                                                           PaiNivelAcademico, _
                                                           PaiSocioProf, _
                                                           PaiSitProf, _
                                                           MaeVivo, _
                                                           Trim(MaeNaturalidade), _
                                                           Trim(MaeNacionalidade), _
                                                           MaeNivelAcademico, _
                                                           MaeSocioProf, _
                                                           MaeSitProf, _
                                                           EE_CodParentescoMisi, _
                                                           Trim(EE_Naturalidade), _
                                                           Trim(EE_Nacionalidade), _
                                                           EE_FormacaoAcademica, _
                                                           EE_Profissao, _
                                                           EE_SitProf, _
                                                           CodDistrito, _
                                                           CodConcelho, _
                                                           CodFregResid, _
                                                           SubsidioEntidade, _
                                                           SubsidioNumero, _
                                                           Escalao, _
                                                           EscalaoAbonoFamilia, _
                                                           TemComputador, _
                                                           TemInternet, _
                                                           TrabEstudante, _
                                                           EscalaoAse, _
                                                           TipoModalidadeEducacao, _
                                                           Despacho50, _
                                                           CurriculoAlternativo, _
                                                           AnoNoAnoCivil, _
                                                           AnoInscritoNaTurma, _
                                                           0, _
                                                           AlunoPIEF, _
                                                           "", _
                                                           TipoContratoME, _
                                                           False, _
                                                           2, _
                                                           False, _
                                                           DadosIdentificacao.NFiscal, _
                                                           NumIdentSS, _
                                                           DadosIdentificacao.NumUnicoMISI, _
                                                           EE_Concelho, _
                                                           EE_Distrito))
                        ' The key is added only after the DTO is built, so a row dropped by an
                        ' earlier check never blocks a later row with the same key.
                        ListaIDMatriculasParaNaoRepetir.Add(KeyMatricula)
                    End If
                End If
            Next
            ' The records come in the order of the query rows. The SQL has no ORDER BY, so that
            ' order is whatever the database returns.
            Return Lista
        End Function

    End Class

End Namespace
