' Builds the pre-school student records for the MISI export of one school year. A single SQL query
' joins classes to enrolments for the chosen classes and year. Each returned row is matched by id
' against the caller's identification, postal-code and guardian lists, and against lookup lists
' held by the class, which CarregaListasGenericas is called to prepare before anything else.
' Helper methods turn nationality, education, profession, employment and parish ids into codes,
' and defaults cover every missing value. One DTODadosAlunoMISI is produced per student and
' enrolment pair, and rows in situation 7 are dropped except in one narrow case.
Imports System.Data.SqlClient

Imports TalroZo.GLOBAL_.UtilService
Imports TalroZo.GLOBAL_.ConsultasService
Imports TalroZo.DALDTOs

Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections.Lists

Imports InovarDal
Imports InovarDal.SubSonicHelper
Imports InovarDal.DALIDENT
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALENSINOESPECIAL
Imports InovarDal.DALMISI

Namespace GLOBAL_

Partial Public Class ExportacaoMISIService

    ''' <summary>
    ''' Only the keys of ListaTurmasMatrizPreEscolarExportar are read; its value lists are ignored
    ''' here. DataMaxima is a date string that CDateMinha converts both for the query parameter and
    ''' for the situation-date test in the loop, so both comparisons use the same parsing. The three
    ''' caller lists are searched with Find for each row, so an id missing from them yields Nothing
    ''' rather than an error.
    ''' </summary>
    Function DaListaAlunosParaExportacaoMISI_PreEscolar( _
                                                  ByVal AnoLectivo As Integer, _
                                                  ByVal DataMaxima As String, _
                                                  ByVal ListaIdentificacoes As List(Of IdentAluno), _
                                                  ByVal ListaCP As List(Of T_Codigos_Postai), _
                                                  ByVal ListaTurmasMatrizPreEscolarExportar As Dictionary(Of Integer, List(Of Integer)), _
                                                  ByVal _ListaEE As List(Of EncarregadoEducacao)) As List(Of DTODadosAlunoMISI)

        Dim util As New UtilService
        ' Keys of the form IDAluno#IDMatricula that have already become DTOs. A student and
        ' enrolment pair yields at most one entry: once "57#903" is recorded, a later row for
        ' student 57 with enrolment 903 is skipped.
        Dim ListaIdExportados As New List(Of String)

        ' Called before the query and the loop, which read the class's shared members
        ' _ListaTipoParentescoME, _ListaNacionalidade, _ListaFormacaoAcademica, _ListaProfissao,
        ' _ListaSitEmprego, _ListaFreguesias, _ListaAgrupamentos and _ListaContratosME.
        CarregaListasGenericas()

        ' Builds the class-id IN list. The leading -1 keeps it valid SQL when the dictionary is
        ' empty, giving "(-1)", while keys 10 and 12 give "(-1, 10, 12)". The keys are integers,
        ' so only digits are concatenated into the SQL.
        Dim FiltroTurmas As String = "(-1"
        For Each IDTurmaMatriz In ListaTurmasMatrizPreEscolarExportar.Keys
            FiltroTurmas += ", " & IDTurmaMatriz
        Next
        FiltroTurmas += ")"

        ' Lower bound for DataMatricula is the first of June of the year AnoLectivo, with
        ' DataMaxima as the upper bound in the between-clause built below.
        Dim dataInicio As Date = New Date(AnoLectivo, 6, 1)
        Dim Query As String
        ' SubSonic builds only the SELECT and the inner join from Turma to Matricula. The WHERE
        ' and GROUP BY are appended as raw text, so the aliases given here are the column names
        ' later read from each DataRow.
        Query = DB _
                          .Select( _
                                   Turma.Columns.Pk_Turma & " AS IDTurma", _
                                   Turma.Columns.Designacao & " AS NomeTurma", _
                                   Turma.Columns.Fk_Ano & " AS IDAno", _
                                   Matricula.Columns.Pk_Matricula & " AS IDMatricula", _
                                   Matricula.Columns.Fk_Aluno & " AS IDAluno", _
                                   Matricula.Columns.Fk_EncarregadoEducacao & " AS IDEncarregadoEducacao", _
                                   Turma.Columns.Fk_Escola & " AS IDEscola", _
                                   Matricula.Columns.EscalaoEIniciativas & " AS EscalaoEIniciativas", _
                                   Matricula.Columns.EscalaoAbonoFamilia & " AS EscalaoAbonoFamilia", _
                                   Matricula.Columns.TemComputador & " AS TemComputador", _
                                   Matricula.Columns.TemInternet & " AS TemInternet", _
                                   Matricula.Columns.TrabalhadorEstudante & " AS TrabEstudante", _
                                   Matricula.Columns.EscalaoAse & " AS EscalaoAse", _
                                   Matricula.Columns.Despacho50_2005 & " AS Despacho50", _
                                   Matricula.Columns.CurriculoAlternativo & " AS CurriculoAlternativo", _
                                   Matricula.Columns.Fk_AnoNaTurma & " AS FKAnoTurma", _
                                   Matricula.Columns.Fk_Nivel & " AS FKNivelTurma", _
                                   Matricula.Columns.AlunoPIEF & " AS AlunoPIEF", _
                                   Matricula.Columns.Fk_SituacaoDaMatricula & " AS IDSituacaoMatricula", _
                                   Matricula.Columns.IDMatriculaMISI & " AS IDMatriculaMISI", _
                                   Matricula.Columns.Fk_TipoContratoME & " AS IDContratoME", _
                                    Matricula.Columns.AlunoComNEE & " AS NEE ", _
                                    Matricula.Columns.DataSituacaoDaMatricula & " AS DataSituacaoMatricula", _
                                    Matricula.Columns.DataConclusaoPIEF & " DataConclusaoPIEF" _
                                    ) _
                          .From(Turma.Schema) _
                          .InnerJoin(Matricula.Fk_TurmaColumn, Turma.Pk_TurmaColumn) _
                          .BuildSqlStatement
        ' Filters on school year, the chosen classes, enrolment situation not 8 or 9, Fk_Ano in 1
        ' to 4, enrolment date inside the window, and ExportaAlunoMISI non-zero. The AnoLectivo,
        ' dataInicioParaFiltro and DataMaxima names must match the parameters passed to Sql.Q.
        Query += "WHERE (" & Turma.Columns.AnoLectivo & " = @AnoLectivo) " & _
                       "AND (" & Tables.Turma & "." & Turma.Columns.Pk_Turma & " IN " & FiltroTurmas & ") " & _
                        "AND (" & DALENSINOBASICO.Tables.Matricula & "." & _
                                  DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula & " NOT IN (8, 9)) " & _
                                  "AND (" & Tables.Turma & "." & Turma.Columns.Fk_Ano & " IN (1, 2, 3, 4)) " & _
                                  "AND (" & util.SQLIsBetweenParam(Tables.Matricula & "." & Matricula.Columns.DataMatricula, "dataInicioParaFiltro", "DataMaxima") & ") " & _
                                  "AND (" & Matricula.Columns.ExportaAlunoMISI & " <> 0) "

        ' Groups by every selected column, which collapses identical rows into one. Any column
        ' added to the Select must also be added here, or the server rejects the query for a
        ' non-aggregated column.
        Query += "GROUP BY " & Turma.Columns.Pk_Turma & ", " & Turma.Columns.Designacao & ", " & _
            Turma.Columns.Fk_Ano & ", " & Matricula.Columns.Pk_Matricula & ", " & _
            Matricula.Columns.Fk_Aluno & ", " & _
            Matricula.Columns.Fk_EncarregadoEducacao & " , " & Turma.Columns.Fk_Escola & ", " & _
            Matricula.Columns.EscalaoEIniciativas & ", " & Matricula.Columns.TemComputador & ", " & _
            Matricula.Columns.TemInternet & ", " & Matricula.Columns.EscalaoAbonoFamilia & ", " & _
            Matricula.Columns.TrabalhadorEstudante & ", " & _
            Matricula.Columns.EscalaoAse & ", " & _
            Matricula.Columns.Despacho50_2005 & ", "
        ' Continues the GROUP BY list. The preceding fragment ends with a comma, so this part must
        ' start with a column name.
        Query += Matricula.Columns.CurriculoAlternativo & ", " & Matricula.Columns.Fk_AnoNaTurma & ", " & Matricula.Columns.Fk_Nivel & ", " & Matricula.Columns.AlunoPIEF & ", " & Matricula.Columns.Fk_SituacaoDaMatricula & ", " & Matricula.Columns.IDMatriculaMISI & ", " & Matricula.Columns.Fk_TipoContratoME & ", " & Matricula.Columns.AlunoComNEE & ", " & Matricula.Columns.DataSituacaoDaMatricula & ", " & Matricula.Columns.DataConclusaoPIEF

        ' Runs against the Basico connection. DataMaxima is parsed with CDateMinha and truncated
        ' to its date, dropping any time component.
        Dim dt As DataTable = Sql.Q(ConnString.SubsonicProviderHelpers.Basico, Query _
                                    , Sql.Parameter(Of Integer)("AnoLectivo", AnoLectivo) _
                                    , Sql.Parameter(Of Date)("dataInicioParaFiltro", dataInicio.Date) _
                                    , Sql.Parameter(Of Date)("DataMaxima", CDateMinha(DataMaxima).Date) _
                                    )

        Dim lst As New List(Of DTODadosAlunoMISI)
        For Each dr As DataRow In dt.Rows
            '' não pode exportar o aluno, caso esteja RETIDO e exista um aluno que passe na matricula seguinte
            If dr("IDSituacaoMatricula") IsNot DBNull.Value Then
                ' A row in situation 7 is kept only when three things hold: no other row of the
                ' same student in this result has a different situation, the situation date is
                ' set, and that date is strictly later than DataMaxima. A situation date the day
                ' after DataMaxima keeps the row; a date on or before it drops the row.
                If CInt(dr("IDSituacaoMatricula")) = 7 Then
                    ' Searches the whole result, not only the rows handled so far. Another row of
                    ' the same student in a different situation therefore drops this one whatever
                    ' the row order.
                    Dim drs() As DataRow = dt.Select("IDAluno = " & CInt(dr("IDAluno")) & " AND IDSituacaoMatricula <> 7")
                    If drs.Length > 0 Then Continue For

                    If dr("DataSituacaoMatricula") Is DBNull.Value Then Continue For
                    If Not (CDateMinha(CStr(dr("DataSituacaoMatricula"))) > CDateMinha(DataMaxima)) Then Continue For
                End If
            End If
            '' ------------------------------------------------------------------------------------------------
            Dim IDAluno As Integer = CInt(dr("IDAluno"))
            Dim identAluno As IdentAluno = Nothing
            ' An Integer in a Boolean test: a zero IDAluno skips the lookup and leaves identAluno
            ' Nothing, so the row produces no DTO.
            If IDAluno Then identAluno = ListaIdentificacoes.Find(Function(x) x.Pk_IdentAluno = IDAluno)

            ' These defaults reach the DTO whenever the guardian, identification or parent data
            ' below is missing: 0 for numeric codes and empty strings for text.
            Dim CodParentescoEE As Integer = 0
            Dim CodNacionalidadeEE As String = ""
            Dim CodNaturalidadeEE As String = ""
            Dim CodFormacaoEE As Integer = 0
            Dim CodSituacaoProfissionalEE As Integer = 0
            Dim CodProfissaoEE As String = ""
            Dim DistritoEE As String = ""
            Dim ConcelhoEE As String = ""


            Dim TipoDocIdentificacao As Integer = 0
            Dim NumeroDocIdentificacao As String = ""

            Dim DataEntidade As String = ""
            Dim NacionalidadeEntidade As String = ""
            Dim NaturalidadeEntidade As String = ""
            Dim CodigoPostal As String = ""

            Dim TelefoneEntidade As String = ""

            Dim EntidadeMasculina As Boolean = False
            Dim NacionalidadeEntidadeMasculina As String = ""
            Dim NaturalidadeEntidadeMasculina As String = ""
            Dim LicenciaturaEntidadeMasculina As Integer = 0
            Dim SituacaoProfissionalMasculina As String = ""
            Dim SituacaoEmpregoMasculino As Integer = 0

            Dim EntidadeFeminina As Boolean = False
            Dim NacionalidadeEntidadeFeminina As String = ""
            Dim NaturalidadeEntidadeFeminina As String = ""
            Dim LicenciaturaEntidadeFeminina As Integer = 0
            Dim SituacaoProfissionalFeminina As String = ""
            Dim SituacaoEmpregoFeminino As Integer = 0

            Dim IDMatriculaMISI As String = ""

            If identAluno IsNot Nothing Then
                ' This key is checked against ListaIdExportados here and recorded only after the
                ' DTO has been added.
                Dim idExport As String = identAluno.Pk_IdentAluno & "#" & CInt(dr("IDMatricula"))
                If Not ListaIdExportados.Contains(idExport) Then

                    Dim encEducAluno As EncarregadoEducacao = Nothing
                    If dr("IDEncarregadoEducacao") IsNot DBNull.Value Then
                        Dim IDEncEducacao As Integer = CInt(dr("IDEncarregadoEducacao"))
                        ' A zero guardian id skips the lookup, as with IDAluno.
                        If IDEncEducacao Then encEducAluno = _ListaEE.Find(Function(x) x.Pk_EncarregadoEducacao = IDEncEducacao)
                    End If

                    If encEducAluno IsNot Nothing Then
                        ' When the guardian has no Tipo, every guardian field keeps its default.
                        ' Nationality, birthplace, education, profession, employment, district and
                        ' council are resolved only inside the Else branch.
                        If Not encEducAluno.TipoHasValue Then
                            CodParentescoEE = 0
                        Else
                            Dim tipoEE As Integer = encEducAluno.Tipo
                            Dim parentescoME As Parentesco_Misi = Nothing
                            If tipoEE Then
                                ' CodPar is searched for the guardian's Tipo and then copied back,
                                ' so the result equals Tipo when the list holds that code and
                                ' stays 0 otherwise. For example, Tipo 3 with no CodPar 3 in the
                                ' list exports 0.
                                parentescoME = _ListaTipoParentescoME.Find(Function(x) x.CodPar = tipoEE)
                                If parentescoME IsNot Nothing Then CodParentescoEE = parentescoME.CodPar
                            End If
                            If encEducAluno.Fk_NaturalidadeHasValue Then CodNaturalidadeEE = DaAbreviaturaPaisNaturalidadeNacionalidade(encEducAluno.Fk_Naturalidade, _ListaNacionalidade)
                            If encEducAluno.Fk_NacionalidadeHasValue Then CodNacionalidadeEE = DaAbreviaturaPaisNaturalidadeNacionalidade(encEducAluno.Fk_Nacionalidade, _ListaNacionalidade)
                            If encEducAluno.Fk_FormacaoProfissionalHasValue Then CodFormacaoEE = DaCodigoFormacaoAcademica(encEducAluno.Fk_FormacaoProfissional, _ListaFormacaoAcademica)
                            If encEducAluno.Fk_ProfissaoHasValue Then CodProfissaoEE = DaCodigoProfissao(encEducAluno.Fk_Profissao, _ListaProfissao)
                            If encEducAluno.Fk_SituacaoEmpregoHasValue Then CodSituacaoProfissionalEE = DaCodigoSituacaoEmprego(encEducAluno.Fk_SituacaoEmprego, _ListaSitEmprego)
                            If encEducAluno.Fk_DistritoHasValue Then DistritoEE = GetDistrito(encEducAluno.Fk_Distrito)
                            If encEducAluno.Fk_ConcelhoHasValue Then ConcelhoEE = GetConcelho(encEducAluno.Fk_Concelho)
                        End If
                    End If

                    '' identificação
                    If identAluno.Id_TipoDocIdentHasValue Then
                        ' Type and number are set together. The number comes from OutroDocIdent
                        ' and stays empty when no document type is recorded.
                        TipoDocIdentificacao = identAluno.Id_TipoDocIdent
                        NumeroDocIdentificacao = identAluno.OutroDocIdent
                    End If
                    If identAluno.NascimentoHasValue Then DataEntidade = identAluno.Nascimento.To_ddmmyyyy_ZeroPadded
                    If identAluno.Id_NacionalidadeHasValue Then NacionalidadeEntidade = DaAbreviaturaPaisNaturalidadeNacionalidade(identAluno.Id_Nacionalidade, _ListaNacionalidade)
                    If identAluno.Id_NaturalidadePaisHasValue Then NaturalidadeEntidade = DaAbreviaturaPaisNaturalidadeNacionalidade(identAluno.Id_NaturalidadePais, _ListaNacionalidade)


                    ' The postal-code id must be present and non-zero. A match is formatted as
                    ' code, dash, CP3, space, locality: Codigo 1234, CP3 567 and Localidade X give
                    ' "1234-567 X". An id not found in ListaCP leaves CodigoPostal empty.
                    If identAluno.Id_Codigo_PostalHasValue AndAlso identAluno.Id_Codigo_Postal Then
                        Dim cp As T_Codigos_Postai = Nothing

                        Dim ID_Codigo_Postal As Integer = identAluno.Id_Codigo_Postal

                        cp = ListaCP.Find(Function(x) x.Id_Codigo_Postal = ID_Codigo_Postal)

                        If cp IsNot Nothing Then
                            CodigoPostal = cp.Codigo & "-" & cp.CP3 & " " & cp.Localidade
                        End If
                    End If

                    ' The mobile number takes precedence. The first landline is used only when the
                    ' mobile is blank after trimming, and both blank leave the phone empty.
                    If Trim(identAluno.Telemovel) <> "" Then
                        TelefoneEntidade = identAluno.Telemovel
                    ElseIf Trim(identAluno.TELEFONE1) <> "" Then
                        TelefoneEntidade = identAluno.TELEFONE1
                    End If


                    '' pai
                    If Not identAluno.Falecido_PaiHasValue Then
                        ' Writes False into the IdentAluno instance itself, the same object held
                        ' in the caller's ListaIdentificacoes, so this default persists after the
                        ' method returns.
                        identAluno.Falecido_Pai = False
                    End If

                    ' The father's block is exported only for a father not marked deceased;
                    ' otherwise EntidadeMasculina stays False and all his codes keep their
                    ' defaults.
                    If Not identAluno.Falecido_Pai Then
                        EntidadeMasculina = True

                        If identAluno.Id_Nacionalidade_PaiHasValue Then NacionalidadeEntidadeMasculina = DaAbreviaturaPaisNaturalidadeNacionalidade(identAluno.Id_Nacionalidade_Pai, _ListaNacionalidade)
                        If identAluno.Id_Naturalidade_PaiHasValue Then NaturalidadeEntidadeMasculina = DaAbreviaturaPaisNaturalidadeNacionalidade(identAluno.Id_Naturalidade_Pai, _ListaNacionalidade)
                        If identAluno.Codigo_Nivel_PaiHasValue Then LicenciaturaEntidadeMasculina = DaCodigoFormacaoAcademica(identAluno.Codigo_Nivel_Pai, _ListaFormacaoAcademica)
                        If identAluno.Codigo_Socio_PaiHasValue Then SituacaoProfissionalMasculina = DaCodigoProfissao(identAluno.Codigo_Socio_Pai, _ListaProfissao)
                        If identAluno.Id_SituacaoEmp_PaiHasValue Then SituacaoEmpregoMasculino = DaCodigoSituacaoEmprego(identAluno.Id_SituacaoEmp_Pai, _ListaSitEmprego)
                    End If

                    '' mae
                    If Not identAluno.Falecido_MaeHasValue Then
                        ' Same default as for the father, also written into the shared IdentAluno
                        ' object.
                        identAluno.Falecido_Mae = False
                    End If

                    ' The mother's block mirrors the father's: EntidadeFeminina and her codes are
                    ' set only when she is not marked deceased.
                    If Not identAluno.Falecido_Mae Then
                        EntidadeFeminina = True

                        If identAluno.Id_Nacionalidade_MaeHasValue Then NacionalidadeEntidadeFeminina = DaAbreviaturaPaisNaturalidadeNacionalidade(identAluno.Id_Nacionalidade_Mae, _ListaNacionalidade)
                        If identAluno.Id_Naturalidade_MaeHasValue Then NaturalidadeEntidadeFeminina = DaAbreviaturaPaisNaturalidadeNacionalidade(identAluno.Id_Naturalidade_Mae, _ListaNacionalidade)
                        If identAluno.Codigo_Nivel_MaeHasValue Then LicenciaturaEntidadeFeminina = DaCodigoFormacaoAcademica(identAluno.Codigo_Nivel_Mae, _ListaFormacaoAcademica)
                        If identAluno.Codigo_Socio_MaeHasValue Then SituacaoProfissionalFeminina = DaCodigoProfissao(identAluno.Codigo_Socio_Mae, _ListaProfissao)
                        If identAluno.Id_SituacaoEmp_MaeHasValue Then SituacaoEmpregoFeminino = DaCodigoSituacaoEmprego(identAluno.Id_SituacaoEmp_Mae, _ListaSitEmprego)

                    End If
                    '------------------------------------------------------


                    Dim codFreguesiaOficial As String = "0"
                    Dim codConcelhoOficial As String = "0"
                    Dim codDistritoOficial As String = "0"

                    ' Without a residence parish, all three codes stay "0".
                    If identAluno.Id_Freguesia_ResidenciaHasValue Then

                        '' MISI = ConcelhoPostal + FreguesiaPostal i.e.
                        '' Se o ALUNO está registado em: ALEGRO DA PROVEDOSA, MOGADOURO, Bragança
                        '' Entao, o cod MISI da freg: 05060770 = 0506 (Distrito+Concelho Postais) + 0770 (freg. Postal)
                        codFreguesiaOficial = util.DaCodFreguesia(identAluno.Id_Freguesia_Residencia, _ListaFreguesias)
                        ' Concelho and distrito are prefixes of the parish code: an
                        ' eight-character code "12345678" gives concelho "1234" and distrito "12".
                        ' Mid returns whatever characters are available, so a shorter code yields
                        ' shorter prefixes rather than an error.
                        codConcelhoOficial = Mid(codFreguesiaOficial, 1, 4)
                        codDistritoOficial = Mid(codFreguesiaOficial, 1, 2)

                    End If

                    Dim EscolaDeReferencia As String = ""
                    ' A school id of 0 leaves EscolaDeReferencia empty, as does a school missing
                    ' from _ListaAgrupamentos.
                    If CInt(dr("IDEscola")) Then
                        Dim agr As EscolasAgrupamento = Nothing
                        Dim IDEscola As Integer = CInt(dr("IDEscola"))
                        agr = _ListaAgrupamentos.Find(Function(x) x.Pk_Escola = IDEscola)

                        If agr IsNot Nothing Then
                            EscolaDeReferencia = agr.CodigoEscolaMISI
                        End If
                    End If

                    Dim subsidioGlobalEntidade As Integer = 0
                    Dim subsidioNumeroCheque As String = ""

                    Dim EscalaoEscolaoEleicao As Integer = 0
                    Dim EscalaoAbonoFamilia As Integer = 0
                    Dim PosseComputador As Boolean = False
                    Dim PosseInternet As Boolean = False
                    Dim TrabalhadorEstudante As Boolean = False
                    Dim CodigoEscalaoASE As Integer = 0
                    Dim Despacho50_2005 As Integer = 0
                    Dim CurriculoAlternativo As Boolean = False
                    Dim NEEAluno As Boolean = False
                    Dim AnoTurma As Integer = 0
                    Dim NivelTurma As Integer = 0 'Por defeito Nível Normal

                    ' util.TryGetValue receives False as the fallback for the AlunoPIEF column.
                    Dim AlunoDoPIEF As Boolean = util.TryGetValue(dr("AlunoPIEF"), False)

                    If identAluno.SubsidioEntidadeHasValue Then subsidioGlobalEntidade = identAluno.SubsidioEntidade
                    ' SubsidioNumero is copied as it stands, while SubsidioEntidade falls back to
                    ' 0 when absent.
                    subsidioNumeroCheque = identAluno.SubsidioNumero

                    If dr("EscalaoEIniciativas") IsNot DBNull.Value Then
                        ' The mapping trims but is case-sensitive: "A" becomes 2, "B" becomes 1
                        ' and "C" becomes 3. Any other value, including a lowercase "a", leaves 0.
                        Select Case Trim(CStr(dr("EscalaoEIniciativas")))
                            Case "A"
                                EscalaoEscolaoEleicao = 2
                            Case "B"
                                EscalaoEscolaoEleicao = 1
                            Case "C"
                                EscalaoEscolaoEleicao = 3
                        End Select
                    End If

                    ' Each of these columns keeps its default when the database value is null;
                    ' non-null values are converted with CInt or CBool.
                    If dr("EscalaoAbonoFamilia") IsNot DBNull.Value Then EscalaoAbonoFamilia = CInt(dr("EscalaoAbonoFamilia"))
                    If dr("TemComputador") IsNot DBNull.Value Then PosseComputador = CBool(dr("TemComputador"))
                    If dr("TemInternet") IsNot DBNull.Value Then PosseInternet = CBool(dr("TemInternet"))

                    If dr("TrabEstudante") IsNot DBNull.Value Then TrabalhadorEstudante = CBool(dr("TrabEstudante"))

                    If dr("EscalaoAse") IsNot DBNull.Value Then
                        ' Values are upper-cased and trimmed before matching, so " popha " maps to
                        ' 2 just like "A". The B variants map to 1, and anything else leaves 0.
                        Select Case Trim(UCase(CStr(dr("EscalaoAse"))))
                            Case "POPHA", "POPH A", "A", "NEEA"
                                CodigoEscalaoASE = 2
                            Case "POPHB", "POPH B", "B", "NEEB"
                                CodigoEscalaoASE = 1
                        End Select
                    End If

                    'despacho
                    If dr("Despacho50") IsNot DBNull.Value Then
                        Despacho50_2005 = CInt(dr("Despacho50"))
                    End If
                    If dr("CurriculoAlternativo") IsNot DBNull.Value Then CurriculoAlternativo = CBool(dr("CurriculoAlternativo"))
                    If dr("NEE") IsNot DBNull.Value Then NEEAluno = CBool(dr("NEE"))

                    ' Ano que o aluno está a frequentar
                    If dr("FKAnoTurma") IsNot DBNull.Value Then AnoTurma = CInt(dr("FKAnoTurma"))
                    If dr("FKNivelTurma") IsNot DBNull.Value Then NivelTurma = CInt(dr("FKNivelTurma"))
                    If dr("IDMatriculaMISI") IsNot DBNull.Value Then IDMatriculaMISI = CStr(dr("IDMatriculaMISI"))

                    ' Class code built from the year and the class id, with all three flags passed
                    ' as False.
                    Dim codigoTurma As String = ConstroiCodigoTurmaParaMISI(AnoLectivo, CInt(dr("IDTurma")), False, False, False)


                    '' TIPO CONTRATO SUPLETIVO PRÉESCOLAR
                    'contrato
                    Dim TipoContratoSupletivoPreEscolar As Integer = 6


                    ' The contract code defaults to 6. It is replaced by CodME only when
                    ' IDContratoME is non-null, non-zero and found in _ListaContratosME, so a null
                    ' or unknown contract id exports 6.
                    Dim EncTipoContSup As Integer = 0

                    If Not dr("IDContratoME") Is DBNull.Value Then _
                    EncTipoContSup = CInt(dr("IDContratoME"))

                    If EncTipoContSup Then
                        Dim myCEME As TipoContratoME_Misi = _ListaContratosME.Find( _
                                                    Function(x) x.Id_TipoContratoME = EncTipoContSup)
                        '' necessita do COD ME paar exportar....
                        If myCEME IsNot Nothing Then
                            TipoContratoSupletivoPreEscolar = myCEME.CodME
                        End If
                    End If

                    ' This placeholder is exported unless the conditions below hold.
                    Dim Ass_Social_Code As String = "999999999"

                    ' N_Benef is used only when Id_Servico_Social is one of 1 to 5, the value
                    ' passes IsNumeric and it has exactly nine characters. IsNumeric rejects
                    ' Nothing, so AndAlso stops before Length is read on a missing number. Left
                    ' with 9 then returns the whole value.
                    If identAluno.Id_Servico_Social.IsIn({1, 2, 3, 4, 5}) _
                        AndAlso IsNumeric(identAluno.N_Benef) AndAlso identAluno.N_Benef.Length() = 9 Then
                        Ass_Social_Code = Left(identAluno.N_Benef, 9)
                    End If

                    ' Arguments are positional and must follow the order of the DTODadosAlunoMISI
                    ' constructor. For the parents, birthplace comes before nationality, while for
                    ' the student nationality comes before birthplace. Line breaks in the address
                    ' are replaced with spaces.
                    lst.Add(New DTODadosAlunoMISI( _
                                                             CInt(dr("IDAluno")), _
                                                             CInt(dr("IDMatricula")), _
                                                             CInt(dr("IDTurma")), _
                                                             codigoTurma, _
                                                             EscolaDeReferencia, _
                                                             identAluno.Nome, _
                                                             identAluno.NumeroProcesso, _
                                                             NumeroDocIdentificacao, _
                                                             TipoDocIdentificacao, _
                                                             DataEntidade, _
                                                             Trim(NacionalidadeEntidade), _
                                                             Trim(NaturalidadeEntidade), _
                                                             identAluno.Sexo, _
                                                             Replace(identAluno.Residencia, vbCrLf, " "), _
                                                             CodigoPostal, _
                                                             TelefoneEntidade, _
                                                             identAluno.Email, _
                                                             EntidadeMasculina, _
                                                             Trim(NaturalidadeEntidadeMasculina), _
                                                             Trim(NacionalidadeEntidadeMasculina), _
                                                             LicenciaturaEntidadeMasculina, _
                                                             SituacaoProfissionalMasculina, _
                                                             SituacaoEmpregoMasculino, _
                                                             EntidadeFeminina, _
                                                             Trim(NaturalidadeEntidadeFeminina), _
                                                             Trim(NacionalidadeEntidadeFeminina), _
                                                             LicenciaturaEntidadeFeminina, _
                                                             SituacaoProfissionalFeminina, _
                                                             SituacaoEmpregoFeminino, _
                                                             CodParentescoEE, _
                                                             Trim(CodNaturalidadeEE), _
                                                             Trim(CodNacionalidadeEE), _
                                                             CodFormacaoEE, _
                                                             CodProfissaoEE, _
                                                             CodSituacaoProfissionalEE, _
                                                             codDistritoOficial, _
                                                             codConcelhoOficial, _
                                                             codFreguesiaOficial, _
                                                             subsidioGlobalEntidade, _
                                                             subsidioNumeroCheque, _
                                                             EscalaoEscolaoEleicao, _
                                                             EscalaoAbonoFamilia, _
                                                             PosseComputador, _
                                                             PosseInternet, _
                                                             TrabalhadorEstudante, _
                                                             CodigoEscalaoASE, _
                                                             NEEAluno, _
                                                             Despacho50_2005, _
                                                             CurriculoAlternativo, _
                                                             AnoTurma, _
                                                             NivelTurma, _
                                                             0, _
                                                             AlunoDoPIEF, _
                                                             IDMatriculaMISI, _
                                                             TipoContratoSupletivoPreEscolar, _
                                                            False, _
                                                            2, _
                                                            False, _
                                                            identAluno.NFiscal, _
                                                            Ass_Social_Code, _
                                                            identAluno.NumUnicoMISI, _
                                                            ConcelhoEE, _
                                                            DistritoEE))

                    ' The key is recorded only after the DTO is added, so an exception while
                    ' building it leaves the key unrecorded.
                    ListaIdExportados.Add(idExport)
                End If
            End If

        Next

        ' Holds one entry per kept student and enrolment pair and may be empty. Its order follows
        ' the rows returned by the query, which has no ORDER BY.
        Return lst
    End Function


End Class

End Namespace
