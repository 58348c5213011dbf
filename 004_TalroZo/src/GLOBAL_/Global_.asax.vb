' Builds the list of student records exported to MISI for one school and academic year, and
' exposes a second export entry point that yields no records. The first method runs one grouped
' SQL query over classes, curricular offers, shifts and enrolments. It then merges each result row
' with the caller's student identification records and postal codes. Guardian, parent, address,
' social support and course fields are converted into the codes carried by DTODadosAlunoMISI.
' Lookups read class-level lists (_ListaNacionalidade, _ListaFormacaoAcademica, _ListaProfissao,
' _ListaSitEmprego, _ListaFreguesias) and run after CarregaListasGenericas has been called.
Imports DAL = InovarRecorrenteDAL.DAL

Namespace GLOBAL_

    Partial Public Class ExportacaoMISIService

#Region "Dados Aluno"


        ''' <summary>
        ''' Returns one DTODadosAlunoMISI per distinct student identification whose enrolment
        ''' matches the query and has a record in ListaIdentificacoes. Query rows with no matching
        ''' identification are dropped silently, so the result can be shorter than the row count.
        ''' DataMaxima arrives as text and is parsed by UtilService.CDateMinha. ListaCP is only
        ''' searched when the student has a non-zero postal code id.
        ''' </summary>
        Public Function DaListaAlunosParaExportacaoMISI_Recorrente(IDEscola As Integer,
                                          CodigoEscola As String,
                                          AnoLectivo As Integer,
                                          DataMaxima As String,
                                          ListaIdentificacoes As List(Of InovarDal.DALIDENT.IdentAluno),
                                          ListaCP As List(Of InovarDal.DALMISI.T_Codigos_Postai)) As List(Of TalroZo.DALDTOs.DTODadosAlunoMISI)

            ' Accumulates the DTOs in query-row order; it is returned as is, empty when nothing
            ' matches.
            Dim _Lista As New List(Of TalroZo.DALDTOs.DTODadosAlunoMISI)
            Dim _cUtil As New UtilService
            ' Holds the Pk_IdentAluno of every student already turned into a DTO, so a student met
            ' again in a later row is skipped.
            Dim _AIdentificacoesCarregadas As New List(Of Integer)


            ' Runs before the query; the lookup calls inside the loop read class-level lists that
            ' this method never loads itself.
            CarregaListasGenericas()

            ' Loads every contract type once, so each row resolves IDContratoME by searching this
            ' list in memory instead of querying again.
            Dim ListaTipoContratoME As List(Of InovarDal.DALMISI.TipoContratoME_Misi) = (New InovarDal.DALMISI.TipoContratoME_MisiCollection).Load.GetList

            ' Lower bound of the enrolment-date filter: 1 June of the AnoLectivo year, passed
            ' below with its time part stripped.
            Dim DData1 As New DateTime(AnoLectivo, 6, 1)


            ' The inner joins reach enrolments only through an offer, a shift and an enrolment
            ' line, so one enrolment can yield several raw rows. The guardian uses a left outer
            ' join, so a missing guardian gives DBNull guardian columns rather than dropping the
            ' enrolment.
            Dim _strSQLR As String = DAL.DB.Select(DAL.Turma.Columns.Pk_Turma & " AS IDTurma",
                                                  DAL.Tables.Turma & "." & DAL.Turma.Columns.Designacao & " AS NomeTurma",
                                                  DAL.Matricula.Columns.Pk_Matricula & " AS IDMatricula",
                                                  DAL.Matricula.Columns.Fk_Aluno & " AS IDAluno",
                                                  DAL.EncarregadoEducacao.Columns.Tipo & " AS TipoEE",
                                                  DAL.EncarregadoEducacao.Columns.Fk_Nacionalidade & " AS NacionalidadeEE",
                                                  DAL.EncarregadoEducacao.Columns.Fk_Naturalidade & " AS NaturalidadeEE",
                                                  DAL.EncarregadoEducacao.Columns.Fk_FormacaoProfissional & " AS FormacaoEE",
                                                  DAL.EncarregadoEducacao.Columns.Fk_Profissao & " AS ProfissaoEE",
                                                  DAL.EncarregadoEducacao.Columns.Fk_SituacaoEmprego & " AS SituacaoEE",
                                                  DAL.Matricula.Columns.EscalaoEIniciativas & " AS EscalaoEIniciativas",
                                                  DAL.Matricula.Columns.EscalaoAbonoFamilia & " AS EscalaoAbonoFamilia",
                                                  DAL.Matricula.Columns.TemComputador & " AS TemComputador",
                                                  DAL.Matricula.Columns.TemInternet & " AS TemInternet",
                                                  DAL.Matricula.Columns.TrabalhadorEstudante & " AS TrabEstudante",
                                                  DAL.Matricula.Columns.EscalaoAse & " AS EscalaoAse",
                                                  DAL.Matricula.Columns.Despacho50_2005 & " AS Despacho50",
                                                  DAL.Matricula.Columns.AlunoComNEE & " AS NEE",
                                                  DAL.Turma.Columns.Fk_Ano & " AS IDAno",
                                                  DAL.Curso.Columns.Cod_Me & " AS CodCursoME",
                                                  DAL.Matricula.Columns.Fk_ContratoME & " AS IDContratoME",
                                                  DAL.Matricula.Columns.ReduzTurma & " AS ReduzTurma",
                                                  DAL.EncarregadoEducacao.Fk_DistritoColumn.QualifiedName,
                                                  DAL.EncarregadoEducacao.Fk_ConcelhoColumn.QualifiedName).From(DAL.Turma.Schema).
                                                  InnerJoin(DAL.OfertaCurricular.Fk_TurmaColumn, DAL.Turma.Pk_TurmaColumn).
                                                  InnerJoin(DAL.MatrizCurricular.Pk_MatrizCurricularColumn, DAL.OfertaCurricular.Fk_MatrizCurricularColumn).
                                                  InnerJoin(DAL.Curso.Pk_CursoColumn, DAL.MatrizCurricular.Fk_CursoColumn).
                                                  InnerJoin(DAL.OfertaTurno.Fk_OfertaCurricularColumn, DAL.OfertaCurricular.Pk_OfertaCurricularColumn).
                                                  InnerJoin(DAL.LinhaMatricula.Fk_OfertaTurnoColumn, DAL.OfertaTurno.Pk_OfertaTurnoColumn).
                                                  InnerJoin(DAL.Matricula.Pk_MatriculaColumn, DAL.LinhaMatricula.Fk_MatriculaColumn).
                                                  LeftOuterJoin(DAL.EncarregadoEducacao.Pk_EncarregadoEducacaoColumn, DAL.Matricula.EncarregadoEducacaoColumn).
                                                  BuildSqlStatement()

            ' The parameter names dataInicioParaFiltro and DataMaxima given to SQLIsBetweenParam
            ' must match the parameters supplied at execution. Enrolment lines in situation 10 are
            ' excluded, and the class and the enrolment must each have their export flag non-zero.
            ' The clause ends in a space because GROUP BY is appended straight after it.
            _strSQLR &= "WHERE (" & DAL.Tables.OfertaCurricular & "." & DAL.OfertaCurricular.Columns.Fk_Escola & " = @IDEscola)" &
                " AND (" & DAL.Turma.Columns.AnoLectivo & " = @AnoLectivo)" &
                " AND (" & _cUtil.SQLIsBetweenParam(DAL.Matricula.DataMatriculaColumn.QualifiedName, "dataInicioParaFiltro", "DataMaxima") & ")" &
                " AND (" & DAL.Tables.Turma & "." & DAL.Turma.Columns.ExportarMISI & " <> 0)" &
                " AND (" & DAL.Tables.LinhaMatricula & "." & DAL.LinhaMatricula.Columns.Fk_SituacaoMatricula & " <> 10)" &
                " AND (" & DAL.Tables.Matricula & "." & DAL.Matricula.Columns.ExportarAlunoMISI & " <> 0) "
            ' There are no aggregates, so grouping by every selected column collapses the
            ' duplicate rows produced by several shifts or enrolment lines of the same enrolment.
            ' Any column added to the select list must also be added here, or the statement
            ' becomes invalid grouped SQL.
            _strSQLR &= "GROUP BY " & DAL.Turma.Columns.Pk_Turma & ", " & DAL.Tables.Turma & "." & DAL.Turma.Columns.Designacao & ", " &
                DAL.Matricula.Columns.Pk_Matricula & ", " & DAL.Matricula.Columns.Fk_Aluno & ", " & DAL.EncarregadoEducacao.Columns.Tipo & ", " &
                DAL.EncarregadoEducacao.Columns.Fk_Nacionalidade & ", " & DAL.EncarregadoEducacao.Columns.Fk_Naturalidade & ", " &
                DAL.EncarregadoEducacao.Columns.Fk_FormacaoProfissional & ", " & DAL.EncarregadoEducacao.Columns.Fk_Profissao & ", " &
                DAL.EncarregadoEducacao.Columns.Fk_SituacaoEmprego & ", " &
                DAL.Matricula.Columns.EscalaoEIniciativas & ", " & DAL.Matricula.Columns.TemComputador & ", " &
                DAL.Matricula.Columns.TemInternet & ", " & DAL.Matricula.Columns.EscalaoAbonoFamilia & ", " &
                DAL.Matricula.Columns.TrabalhadorEstudante & ", " & DAL.Matricula.Columns.EscalaoAse & ", " &
                DAL.Matricula.Columns.Despacho50_2005 & ", " & DAL.Matricula.Columns.AlunoComNEE & ", " &
                DAL.Turma.Columns.Fk_Ano & ", " & DAL.Curso.Columns.Cod_Me & ", " &
                DAL.Matricula.Columns.Fk_ContratoME & ", " & DAL.Matricula.Columns.ReduzTurma & " "

            ' Distrito and concelho are appended apart from the main list. They use plain column
            ' names here but qualified names in the select, and the row reader fetches them as
            ' Fk_Distrito and Fk_Concelho.
            _strSQLR &= ", " & DAL.EncarregadoEducacao.Columns.Fk_Distrito & ", " & DAL.EncarregadoEducacao.Columns.Fk_Concelho & " "

            ' Runs on the InovarRecorrente connection with four named parameters. Both date bounds
            ' use .Date, so the range compares whole days, from 1 June of AnoLectivo to the parsed
            ' DataMaxima.
            Dim _tabR As DataTable = MilaLia.Core.SQL.Q(SubSonic.DataService.GetInstance("SubSonicProviderInovarRecorrente").DefaultConnectionString, _strSQLR,
                                        MilaLia.Core.SQL.Parameter("IDEscola", IDEscola),
                                        MilaLia.Core.SQL.Parameter("AnoLectivo", AnoLectivo),
                                        MilaLia.Core.SQL.Parameter("dataInicioParaFiltro", DData1.Date),
                                        MilaLia.Core.SQL.Parameter("DataMaxima", UtilService.CDateMinha(DataMaxima).Date))

            For Each rowR As DataRow In _tabR.Rows

                Dim _IdentAluno As InovarDal.DALIDENT.IdentAluno = Nothing
                ' An IDAluno of 0 skips the identification search, leaving _IdentAluno Nothing so
                ' the row produces no DTO.
                Dim _IDAluno As Integer = rowR("IDAluno")

                ' Find returns the first identification with that Fk_Aluno, or Nothing when none
                ' matches.
                If _IDAluno <> 0 Then _IdentAluno = ListaIdentificacoes.Find(Function(f) f.Fk_Aluno = _IDAluno)

                ' Every value below is declared inside the loop, so each row starts from these
                ' defaults; they are what the DTO carries when the source has no data.
                Dim _TipoEE As Integer = 0
                Dim _NaturalidadeEE As String = ""
                Dim _NacionalidadeEE As String = ""
                Dim _CodigoFormacaoEE As Integer = 0
                Dim _CodigoProfissaoEE As String = ""
                Dim _CodSituacoesEE As Integer = 0
                Dim _strDist As String = ""
                Dim _strConc As String = ""

                Dim _TipoDocIdent As Integer = 0
                Dim _OutroDocIdent As String = ""

                Dim _Nascimento As String = ""
                Dim _Nacionalidade As String = ""
                Dim _NaturalidadePais As String = ""

                Dim _CodigoPostal As String = ""

                Dim _Telefone As String = ""

                Dim _PaiFalecido As Boolean = False
                Dim _PaiNacionalidade As String = ""
                Dim _PaiNaturalidade As String = ""
                Dim _PaiCodigoFormacao As Integer = 0
                Dim _PaiCodigoProfissao As String = ""
                Dim _PaiSituacaoEmprego As Integer = 0

                Dim _MaeFalecida As Boolean = False
                Dim _MaeNacionalidade As String = ""
                Dim _MaeNaturalidade As String = ""
                Dim _MaeCodigoFormacao As Integer = 0
                Dim _MaeCodigoProfissao As String = ""
                Dim _MaeSituacaoEmprego As Integer = 0

                Dim _CodFregEncEducacao As String = "0"
                Dim _CodMunicEncEducacao As String = "0"
                Dim _CodDistrEncEducacao As String = "0"

                Dim _ApoioSocial As Integer = 0
                Dim _NumeroApoioSocial As String = ""
                Dim _EscalonamentoEE_EI As Integer = 0
                Dim _Escalon_Abono As Integer = 0
                Dim _TemComputadorHabitacao As Boolean = False
                Dim _TemInternet As Boolean = False

                Dim _TrabalhadorEstudante As Boolean = False
                Dim _AlunoComNEE As Boolean = False
                Dim _CodigoApoioSocialAE As Integer = 0
                Dim _Despacho50_2005 As Integer = 0

                Dim _IDAno As Integer = 0
                ' 19 is the course code used when the row gives no CodCursoME or gives 0.
                Dim _IDCursoMISI As Integer = 19

                Dim _CodCursoMISI As String = ""
                Dim _TipoCurso As Integer = 0

                Dim _Tuno As Integer

                ' Default social security number, replaced only by a valid nine-character N_Benef
                ' further down.
                Dim _CodigoNISS As String = "999999999"

                If _IdentAluno IsNot Nothing Then
                    ' The query has no ORDER BY, so when one student appears in several rows,
                    ' which row becomes the DTO depends on the order the database returns.
                    If Not _AIdentificacoesCarregadas.Contains(_IdentAluno.Pk_IdentAluno) Then

                        ' DBNull here means the left join found no guardian; the guardian
                        ' nationality, training, profession, employment, district and municipality
                        ' values then all stay at their empty defaults.
                        If rowR("TipoEE") Is DBNull.Value Then
                            _TipoEE = 0
                        Else
                            ' The relation code sent is CodPar of the Parentesco_Misi built from
                            ' the guardian type id, not the id itself.
                            Dim itemParentesco As New InovarDal.DALMISI.Parentesco_Misi(CInt(rowR("TipoEE")))
                            _TipoEE = itemParentesco.CodPar

                            _NaturalidadeEE = DaAbreviaturaPaisNaturalidadeNacionalidade(rowR("NaturalidadeEE"), _ListaNacionalidade)
                            _NacionalidadeEE = DaAbreviaturaPaisNaturalidadeNacionalidade(rowR("NacionalidadeEE"), _ListaNacionalidade)
                            ' Training goes through DataRows.Try with 0 as the fallback, while
                            ' profession and employment situation pass the raw row values, DBNull
                            ' included, to their lookups.
                            _CodigoFormacaoEE = DaCodigoFormacaoAcademica(MilaLia.Core.Extensions.Data.DataRows.Try(rowR, "FormacaoEE", 0), _ListaFormacaoAcademica)
                            _CodigoProfissaoEE = DaCodigoProfissao(rowR("ProfissaoEE"), _ListaProfissao)
                            _CodSituacoesEE = DaCodigoSituacaoEmprego(rowR("SituacaoEE"), _ListaSitEmprego)

                            ' District and municipality are looked up by the guardian's own
                            ' foreign keys, with 0 as the fallback, independently of the student's
                            ' parish codes computed below.
                            _strDist = GetDistrito(MilaLia.Core.Extensions.Data.DataRows.Try(rowR, "Fk_Distrito", 0))
                            _strConc = GetConcelho(MilaLia.Core.Extensions.Data.DataRows.Try(rowR, "Fk_Concelho", 0))
                        End If

                        ' Both the document type and the other-document text are taken only when
                        ' the document type has a value; otherwise they stay 0 and empty.
                        If _IdentAluno.Id_TipoDocIdentHasValue Then _TipoDocIdent = _IdentAluno.Id_TipoDocIdent
                        If _IdentAluno.Id_TipoDocIdentHasValue Then _OutroDocIdent = _IdentAluno.OutroDocIdent

                        ' Birth date goes out as zero-padded day, month, year text; without a
                        ' value it stays an empty string.
                        If _IdentAluno.NascimentoHasValue Then _Nascimento = MilaLia.Core.Extensions.Dates.To_ddmmyyyy_ZeroPadded(_IdentAluno.Nascimento)
                        If _IdentAluno.Id_NacionalidadeHasValue Then _Nacionalidade = DaAbreviaturaPaisNaturalidadeNacionalidade(_IdentAluno.Id_Nacionalidade, _ListaNacionalidade)
                        If _IdentAluno.Id_NaturalidadePaisHasValue Then _NaturalidadePais = DaAbreviaturaPaisNaturalidadeNacionalidade(_IdentAluno.Id_NaturalidadePais, _ListaNacionalidade)

                        ' A postal code id of 0 is treated like no value, and an id missing from
                        ' ListaCP also leaves the field empty.
                        If _IdentAluno.Id_Codigo_PostalHasValue Then
                            If _IdentAluno.Id_Codigo_Postal <> 0 Then
                                Dim _objCodPostal As InovarDal.DALMISI.T_Codigos_Postai = Nothing

                                _objCodPostal = ListaCP.Find(Function(f) f.ID = _IdentAluno.Id_Codigo_Postal)

                                If _objCodPostal IsNot Nothing Then

                                    ' Formats as code, dash, CP3, space, locality; for example
                                    ' Codigo "4000", CP3 "123" and Localidade "Porto" give
                                    ' "4000-123 Porto".
                                    _CodigoPostal = _objCodPostal.Codigo & "-" & _objCodPostal.CP3 & " " & _objCodPostal.Localidade

                                End If

                            End If
                        End If

                        ' The mobile number takes priority; TELEFONE1 is used only when the mobile
                        ' is blank after trimming, and the result stays empty if both are blank.
                        If Trim(_IdentAluno.Telemovel) <> "" Then
                            _Telefone = _IdentAluno.Telemovel
                        ElseIf Trim(_IdentAluno.TELEFONE1) <> "" Then
                            _Telefone = _IdentAluno.TELEFONE1
                        End If


                        ' Writes False back into the IdentAluno object, which belongs to the
                        ' caller's ListaIdentificacoes, so the caller sees the change afterwards.
                        If Not _IdentAluno.Falecido_PaiHasValue Then _IdentAluno.Falecido_Pai = False
                        ' The flag passed as _PaiFalecido ends True only when Falecido_Pai is
                        ' False and both nationality and birthplace resolve to non-empty
                        ' abbreviations. The remaining father fields are filled whenever
                        ' Falecido_Pai is False, even if the flag is later cleared.
                        If Not _IdentAluno.Falecido_Pai Then
                            _PaiFalecido = True

                            If _IdentAluno.Id_Nacionalidade_PaiHasValue Then _PaiNacionalidade = DaAbreviaturaPaisNaturalidadeNacionalidade(_IdentAluno.Id_Nacionalidade_Pai, _ListaNacionalidade)
                            If _IdentAluno.Id_Naturalidade_PaiHasValue Then _PaiNaturalidade = DaAbreviaturaPaisNaturalidadeNacionalidade(_IdentAluno.Id_Naturalidade_Pai, _ListaNacionalidade)
                            If _IdentAluno.Codigo_Nivel_PaiHasValue Then _PaiCodigoFormacao = DaCodigoFormacaoAcademica(_IdentAluno.Codigo_Nivel_Pai, _ListaFormacaoAcademica)
                            If _IdentAluno.Codigo_Socio_PaiHasValue Then _PaiCodigoProfissao = DaCodigoProfissao(_IdentAluno.Codigo_Socio_Pai, _ListaProfissao)
                            If _IdentAluno.Id_SituacaoEmp_PaiHasValue Then _PaiSituacaoEmprego = DaCodigoSituacaoEmprego(_IdentAluno.Id_SituacaoEmp_Pai, _ListaSitEmprego)

                            ' Either abbreviation being empty, because the id was missing or the
                            ' lookup returned nothing, clears the flag.
                            If String.IsNullOrEmpty(_PaiNacionalidade) OrElse String.IsNullOrEmpty(_PaiNaturalidade) Then
                                _PaiFalecido = False
                            End If
                        End If

                        ' Same rule as for the father: the value is written back to the shared
                        ' object, and _MaeFalecida stays True only with both nationality and
                        ' birthplace resolved.
                        If Not _IdentAluno.Falecido_MaeHasValue Then _IdentAluno.Falecido_Mae = False
                        If Not _IdentAluno.Falecido_Mae Then
                            _MaeFalecida = True
                            If _IdentAluno.Id_Nacionalidade_MaeHasValue Then _MaeNacionalidade = DaAbreviaturaPaisNaturalidadeNacionalidade(_IdentAluno.Id_Nacionalidade_Mae, _ListaNacionalidade)
                            If _IdentAluno.Id_Naturalidade_MaeHasValue Then _MaeNaturalidade = DaAbreviaturaPaisNaturalidadeNacionalidade(_IdentAluno.Id_Naturalidade_Mae, _ListaNacionalidade)
                            If _IdentAluno.Codigo_Nivel_MaeHasValue Then _MaeCodigoFormacao = DaCodigoFormacaoAcademica(_IdentAluno.Codigo_Nivel_Mae, _ListaFormacaoAcademica)
                            If _IdentAluno.Codigo_Socio_MaeHasValue Then _MaeCodigoProfissao = DaCodigoProfissao(_IdentAluno.Codigo_Socio_Mae, _ListaProfissao)
                            If _IdentAluno.Id_SituacaoEmp_MaeHasValue Then _MaeSituacaoEmprego = DaCodigoSituacaoEmprego(_IdentAluno.Id_SituacaoEmp_Mae, _ListaSitEmprego)

                            If String.IsNullOrEmpty(_MaeNacionalidade) OrElse String.IsNullOrEmpty(_MaeNaturalidade) Then
                                _MaeFalecida = False
                            End If
                        End If

                        ' The location codes are text, and "0" is sent when the student has no
                        ' parish of residence.
                        _CodFregEncEducacao = "0"
                        _CodMunicEncEducacao = "0"
                        _CodDistrEncEducacao = "0"

                        ' Municipality and district are prefixes of the parish code; for example,
                        ' parish "110608" gives municipality "1106" and district "11". A shorter
                        ' code gives shorter prefixes, because Mid does not pad.
                        If _IdentAluno.Id_Freguesia_ResidenciaHasValue Then
                            _CodFregEncEducacao = _cUtil.DaCodFreguesia(_IdentAluno.Id_Freguesia_Residencia, _ListaFreguesias)
                            _CodMunicEncEducacao = Mid(_CodFregEncEducacao, 1, 4)
                            _CodDistrEncEducacao = Mid(_CodFregEncEducacao, 1, 2)
                        End If

                        _ApoioSocial = 0
                        _NumeroApoioSocial = ""
                        _EscalonamentoEE_EI = 0
                        _Escalon_Abono = 0
                        _TemComputadorHabitacao = False
                        _TemInternet = False
                        ' SubsidioEntidade is used when present, but SubsidioNumero is copied
                        ' unconditionally, so it can carry Nothing into the DTO.
                        If _IdentAluno.SubsidioEntidadeHasValue Then _ApoioSocial = _IdentAluno.SubsidioEntidade
                        _NumeroApoioSocial = _IdentAluno.SubsidioNumero


                        ' Letters map to codes in this order: "A" to 2, "B" to 1, "C" to 3. Any
                        ' other text, including lower case, leaves 0.
                        If rowR("EscalaoEIniciativas") IsNot DBNull.Value Then
                            Select Case CStr(rowR("EscalaoEIniciativas"))
                                Case "A"
                                    _EscalonamentoEE_EI = 2
                                Case "B"
                                    _EscalonamentoEE_EI = 1
                                Case "C"
                                    _EscalonamentoEE_EI = 3
                            End Select
                        End If

                        ' The abono level is copied as stored, with an implicit conversion to
                        ' Integer; DBNull leaves 0.
                        If rowR("EscalaoAbonoFamilia") IsNot DBNull.Value Then _Escalon_Abono = rowR("EscalaoAbonoFamilia")

                        If rowR("TemComputador") IsNot DBNull.Value Then _TemComputadorHabitacao = rowR("TemComputador")
                        If rowR("TemInternet") IsNot DBNull.Value Then _TemInternet = rowR("TemInternet")

                        _TrabalhadorEstudante = False
                        _AlunoComNEE = False
                        _CodigoApoioSocialAE = 0
                        _Despacho50_2005 = 0
                        _IDCursoMISI = 19

                        If rowR("TrabEstudante") IsNot DBNull.Value Then _TrabalhadorEstudante = rowR("TrabEstudante")
                        If rowR("NEE") IsNot DBNull.Value Then _AlunoComNEE = rowR("NEE")
                        If rowR("EscalaoAse") IsNot DBNull.Value Then

                            ' Upper-casing before the Select lets "popha" or "neeb" match. Both
                            ' spellings with and without the space are listed, and values outside
                            ' the two groups leave 0.
                            Dim _EscalaoAse As String = UCase(rowR("EscalaoAse"))

                            Select Case _EscalaoAse

                                Case "POPHA", "POPH A", "A", "NEEA" : _CodigoApoioSocialAE = 2
                                Case "POPHB", "POPH B", "B", "NEEB" : _CodigoApoioSocialAE = 1

                            End Select

                        End If
                        If rowR("Despacho50") IsNot DBNull.Value Then _Despacho50_2005 = rowR("Despacho50")
                        ' A non-zero disability code forces the NEE flag to True, even when the
                        ' enrolment column said False or was null.
                        If _IdentAluno.Codigo_DeficienciaHasValue Then
                            If _IdentAluno.Codigo_Deficiencia <> 0 Then _AlunoComNEE = True

                        End If

                        If rowR("IDAno") IsNot DBNull.Value Then _IDAno = rowR("IDAno")

                        ' Takes the course's Cod_Me as an Integer; a value of 0 is turned back
                        ' into 19 a few lines below.
                        If rowR("CodCursoME") IsNot DBNull.Value Then _IDCursoMISI = rowR("CodCursoME")


                        ' The course code sent to MISI is built from the academic year and the
                        ' class id, not from the course row.
                        _CodCursoMISI = ConstroiCodigoTurmaParaMISI(AnoLectivo, rowR("IDTurma"), False, False, True)

                        ' 6 is the course type used when the enrolment has no contract id, or its
                        ' id is absent from ListaTipoContratoME.
                        _TipoCurso = 6


                        _Tuno = 0
                        If rowR("IDContratoME") IsNot DBNull.Value Then _Tuno = rowR("IDContratoME")

                        ' For example, IDContratoME 3 whose contract type has CodME 1 gives
                        ' _TipoCurso 1, while an unknown id 3 keeps 6.
                        If _Tuno <> 0 Then
                            Dim itemTuno As InovarDal.DALMISI.TipoContratoME_Misi = ListaTipoContratoME.Find(Function(f) f.Pk_TipoContratoME = _Tuno)

                            If itemTuno IsNot Nothing Then
                                _TipoCurso = itemTuno.CodME
                            End If
                        End If


                        If _IDCursoMISI = 0 Then _IDCursoMISI = 19

                        ' The beneficiary number is considered only for Id_Servico_Social values 1
                        ' to 5.
                        If MilaLia.Core.Extensions.Collections.Lists.IsIn(_IdentAluno.Id_Servico_Social, 1, 2, 3, 4, 5) Then

                            If IsNumeric(_IdentAluno.N_Benef) Then

                                ' IsNumeric must accept the text and its length must be exactly
                                ' nine, so "123456789" replaces the default, while "12345678"
                                ' keeps "999999999".
                                If _IdentAluno.N_Benef.Length = 9 Then
                                    _CodigoNISS = Left(_IdentAluno.N_Benef, 9)
                                End If

                            End If

                        End If

                        ' Arguments are positional and follow the DTO constructor's order. _IDAno
                        ' is passed twice, and line breaks in the address become spaces so the
                        ' value stays on one line. ReduzTurma is read through DataRows.Try with 2
                        ' as the fallback. Abbreviations are trimmed here, and the district and
                        ' municipality names come from the guardian lookups.
                        _Lista.Add(New TalroZo.DALDTOs.DTODadosAlunoMISI(rowR("IDAluno"), rowR("IDMatricula"), rowR("IDTurma"), _CodCursoMISI,
                                                                                CodigoEscola, _IdentAluno.Nome, _IdentAluno.NumeroProcesso,
                                                                                _OutroDocIdent, _TipoDocIdent,
                                                                                _Nascimento, Trim(_Nacionalidade), Trim(_NaturalidadePais),
                                                                                _IdentAluno.Sexo, Replace(_IdentAluno.Residencia, vbCrLf, " "),
                                                                                _CodigoPostal, _Telefone, _IdentAluno.Email,
                                                                                _PaiFalecido, Trim(_PaiNaturalidade), Trim(_PaiNacionalidade),
                                                                                _PaiCodigoFormacao, _PaiCodigoProfissao, _PaiSituacaoEmprego,
                                                                                _MaeFalecida, Trim(_MaeNaturalidade), Trim(_MaeNacionalidade),
                                                                                _MaeCodigoFormacao, _MaeCodigoProfissao, _MaeSituacaoEmprego,
                                                                                _TipoEE, Trim(_NaturalidadeEE), Trim(_NacionalidadeEE),
                                                                                _CodigoFormacaoEE, _CodigoProfissaoEE, _CodSituacoesEE,
                                                                                _CodDistrEncEducacao, _CodMunicEncEducacao, _CodFregEncEducacao,
                                                                                _ApoioSocial, _NumeroApoioSocial, _EscalonamentoEE_EI, _Escalon_Abono,
                                                                                _TemComputadorHabitacao, _TemInternet, _TrabalhadorEstudante,
                                                                                _CodigoApoioSocialAE, _AlunoComNEE, _Despacho50_2005, False,
                                                                                _IDAno, _IDAno, _IDCursoMISI,
                                                                                False, "", _TipoCurso, False, MilaLia.Core.Extensions.Data.DataRows.Try(rowR, "ReduzTurma", 2),
                                                                                False, _IdentAluno.NFiscal, _CodigoNISS, _IdentAluno.NumUnicoMISI,
                                                                                _strConc, _strDist))


                        ' The identification is marked only after its DTO has been added, so a
                        ' failed row does not block that student in later rows.
                        _AIdentificacoesCarregadas.Add(_IdentAluno.Pk_IdentAluno)
                    End If
                End If
            Next

            Return _Lista
        End Function

        ''' <summary>
        ''' Accepts period dates, a class dictionary, identifications, postal codes and guardians,
        ''' but builds no rows from them: the result is a new empty list whatever the arguments.
        ''' </summary>
        Public Function DaListaAlunosParaExportacaoMISI_EFA(DataInicioAnoLectivo As Date,
                                              DataInicioPeriodo As Date, DataFimPeriodo As Date,
                                              ListaIDTurmas As System.Collections.Generic.Dictionary(Of Integer, Integer),
                                              ListaIdentificacoes As List(Of InovarDal.DALIDENT.IdentAluno),
                                              ListaCP As List(Of InovarDal.DALMISI.T_Codigos_Postai),
                                              _ListaEE As List(Of InovarDal.DALIDENT.EncarregadoEducacao)) As List(Of TalroZo.DALDTOs.DTODadosAlunoMISI)

            Dim _Lista As New List(Of TalroZo.DALDTOs.DTODadosAlunoMISI)
            Return _Lista
        End Function


#End Region

    End Class


End Namespace
