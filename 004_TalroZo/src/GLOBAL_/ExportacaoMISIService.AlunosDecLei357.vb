' Builds the rows for a MISI export of students enrolled through MatriculaDecLei357, and encodes
' enrolment situations as '#'-separated strings, as part of the partial class
' ExportacaoMISIService. DaListaAlunosParaExportacaoMISI_DecLei357 queries the year's
' registrations flagged for export, loads each student and turns stored IDs into export codes
' through the Da... lookup functions below. Those lookups search lists held in the class's _Lista
' fields, so CarregaListasGenericas has to run before them. DaValoresSituacaoMatriculaTodosAlunos
' picks one of four registration sources from its flags and maps each registration ID to a state,
' date, school name and school type code.
Imports InovarDal.DALENSINOBASICO

Namespace GLOBAL_

    Partial Public Class ExportacaoMISIService


        ''' <summary>
        ''' Returns one DTODadosAlunoMISI per registration row of the given school year that has
        ''' ExportarMISI set and a DataMatricula on or before DataMaxima. Fields the student record
        ''' lacks keep the defaults declared in the loop: empty strings or zeros.
        ''' </summary>
        Public Function DaListaAlunosParaExportacaoMISI_DecLei357(AnoLectivo As Integer, DataMaxima As String) As List(Of DALDTOs.DTODadosAlunoMISI)

            Dim ret As New List(Of DALDTOs.DTODadosAlunoMISI)
            Dim US As New UtilService
            Dim Lista As New List(Of String)

            '__________________________________________________________________
            'Carrega as listas 
            CarregaListasGenericas()

            '__________________________________________________________________
            'Lista os ALUNOS matriculados
            Dim SQL As String
            SQL = DB.Select().From(MatriculaDecLei357.Schema).BuildSqlStatement()
            ' The year is bound as the @AnoLectivo parameter. The date condition is written into
            ' the SQL text by SQLDateLessOrEqual, after DataMaxima is parsed by CDateMinha and cut
            ' to its date part, so a time in DataMaxima doesn't exclude registrations made later
            ' that same day.
            SQL = SQL &
                  "WHERE (" & MatriculaDecLei357.Columns.AnoLectivo & " = @AnoLectivo) AND " &
                  "(" & MatriculaDecLei357.Columns.ExportarMISI & " <> 0 ) AND " &
                  "(" & US.SQLDateLessOrEqual(MatriculaDecLei357.DataMatriculaColumn.QualifiedName, UtilService.CDateMinha(DataMaxima).Date) & ") "
            Dim DT As DataTable = MilaLia.Core.SQL.Q(InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico,
                                                SQL,
                                                MilaLia.Core.SQL.Parameter("AnoLectivo", AnoLectivo))

            ' Each registration row gives one DTO. A student with several matching registrations
            ' therefore appears once per registration.
            For Each rw As DataRow In DT.Rows

                ' The column is converted implicitly to Integer, so a DBNull FK_Aluno would make
                ' the conversion throw and stop the whole export.
                Dim IdAluno As Integer = rw("FK_Aluno")
                Dim Al As New InovarDal.DALIDENT.IdentAluno(IdAluno)

                '__________________________________________
                'Define alguns parâmetros
                Dim Id_Esc As Integer = 9
                Dim PaisNaturalidade As String = ""
                Dim Nacionalidade As String = ""
                Dim Id_TipoDoc As Integer = 7   'Por defeito é Passaporte pois este tipo de alunos não tem ID
                Dim OutroDocIdent As String = "9998"
                Dim Id_SitProf As Integer = 8   'Por defeito é desempregado
                Dim NumDocIdent As String = ""
                Dim Id_TipoDocIdent As Integer = 0
                Dim NascimentoAluno As String = ""
                Dim PaisNat As String = ""
                Dim PaisNac As String = ""
                Dim Localidade As String = ""
                Dim Telefone As String = ""
                Dim EnCEduFalecido As Boolean = False
                Dim PaisNaturalidadeEncEdu As String = ""
                Dim NacionalidadeEncEdu As String = ""
                Dim Id_NivelAcademicoEncEdu As Integer = 0
                Dim CodigoProfissaoEncEdu As String = ""
                Dim Id_SitProfEncEdu As Integer = 0
                Dim EncPElaFalecido As Boolean = False
                Dim PaisNaturalidadeEncPEla As String = ""
                Dim NacionalidadeEncPEla As String = ""
                Dim Id_NivelAcademicoEncPEla As Integer = 0
                Dim CodigoProfissaoEncPEla As String = ""
                Dim Id_SitProfEncPEla As Integer = 0
                Dim PObservacao As String = ""

                ' Used both as a DTO field and inside CodigoRegisto below.
                Dim CodEscola As String = MilaLia.Core.Extensions.Data.DataRows.Try(rw, MatriculaDecLei357.Columns.CodigoEscola)
                '__________________________________________
                'Se existir registo preenche os dados gerais
                If Al IsNot Nothing Then
                    ' The document number is only copied together with its type. A student without
                    ' Id_TipoDocIdent keeps type 0 and an empty number.
                    If Al.Id_TipoDocIdentHasValue Then
                        Id_TipoDocIdent = Al.Id_TipoDocIdent
                        NumDocIdent = Al.OutroDocIdent
                    End If
                    If Al.NascimentoHasValue Then
                        ' Produces a zero-padded day-month-year string; without a birth date the
                        ' field stays empty.
                        NascimentoAluno = MilaLia.Core.Extensions.Dates.To_ddmmyyyy_ZeroPadded(Al.Nascimento)
                    End If

                    'nacionalidade do aluno
                    If Al.Id_NacionalidadeHasValue Then
                        ' Nationality and birthplace country are both resolved against the same
                        ' nationality list, which gives each country's Sigla.
                        PaisNac = DaAbreviaturaPaisNaturalidadeNacionalidade(Al.Id_Nacionalidade, _ListaNacionalidade)
                    End If
                    If Al.Id_NaturalidadePaisHasValue Then
                        PaisNat = DaAbreviaturaPaisNaturalidadeNacionalidade(Al.Id_NaturalidadePais, _ListaNacionalidade)
                    End If
                    'Código Postal
                    If Al.Id_Codigo_PostalHasValue = True Then
                        ' A stored postal-code ID of 0 is treated like no value. The record is
                        ' used only when it exists (IsNew False); for example Codigo "1234", CP3
                        ' "567" and Localidade "Vila" give "1234-567 Vila".
                        If Al.Id_Codigo_Postal <> 0 Then
                            Dim CPA As New InovarDal.DALMISI.T_Codigos_Postai(Al.Id_Codigo_Postal)
                            If CPA.IsNew = False Then
                                Localidade = CPA.Codigo + "-" + CPA.CP3 + " " + CPA.Localidade
                            End If
                        End If
                    End If
                    Nacionalidade = PaisNac
                    PaisNaturalidade = PaisNat
                    ' The mobile number is preferred. TELEFONE1 is used only when the trimmed
                    ' mobile is blank, and if both are blank Telefone stays empty.
                    If Trim(Al.Telemovel) <> "" Then
                        Telefone = Al.Telemovel
                    ElseIf Trim(Al.TELEFONE1) <> "" Then
                        Telefone = Al.TELEFONE1
                    End If

                    '__________________________________________
                    'Seleciona o registo do Enc. Educação
                    If Al.Falecido_PaiHasValue Then
                        ' Only when Falecido_Pai has a value and that value is False is
                        ' EnCEduFalecido set to True and the father's nationality, birthplace,
                        ' academic level, profession and employment situation translated. If
                        ' Falecido_Pai is empty or True, all of these keep their empty or zero
                        ' defaults.
                        If Al.Falecido_Pai = False Then
                            EnCEduFalecido = True
                            'recolhe os dados do Encarregado de Educação do Pai
                            If Al.Id_Nacionalidade_PaiHasValue = True Then NacionalidadeEncEdu = DaAbreviaturaPaisNaturalidadeNacionalidade(Al.Id_Nacionalidade_Pai, _ListaNacionalidade)
                            If Al.Id_Naturalidade_PaiHasValue = True Then PaisNaturalidadeEncEdu = DaAbreviaturaPaisNaturalidadeNacionalidade(Al.Id_Naturalidade_Pai, _ListaNacionalidade)
                            If Al.Codigo_Nivel_PaiHasValue = True Then Id_NivelAcademicoEncEdu = DaCodigoFormacaoAcademica(Al.Codigo_Nivel_Pai, _ListaFormacaoAcademica)
                            If Al.Codigo_Socio_PaiHasValue = True Then CodigoProfissaoEncEdu = DaCodigoProfissao(Al.Codigo_Socio_Pai, _ListaProfissao)
                            If Al.Id_SituacaoEmp_PaiHasValue = True Then
                                Id_SitProfEncEdu = DaCodigoSituacaoEmprego(Al.Id_SituacaoEmp_Pai, _ListaSitEmprego)
                            End If
                        End If
                    End If
                    'recolhe os dados do Encarregado de Educação da Mãe
                    If Al.Falecido_MaeHasValue Then
                        ' Same pattern for the mother, filling the EncPEla variables and setting
                        ' EncPElaFalecido to True only when Falecido_Mae holds False.
                        If Al.Falecido_Mae = False Then
                            EncPElaFalecido = True
                            If Al.Id_Nacionalidade_MaeHasValue = True Then NacionalidadeEncPEla = DaAbreviaturaPaisNaturalidadeNacionalidade(Al.Id_Nacionalidade_Mae, _ListaNacionalidade)
                            If Al.Id_Naturalidade_MaeHasValue = True Then PaisNaturalidadeEncPEla = DaAbreviaturaPaisNaturalidadeNacionalidade(Al.Id_Naturalidade_Mae, _ListaNacionalidade)
                            If Al.Codigo_Nivel_MaeHasValue = True Then Id_NivelAcademicoEncPEla = DaCodigoFormacaoAcademica(Al.Codigo_Nivel_Mae, _ListaFormacaoAcademica)
                            If Al.Codigo_Socio_MaeHasValue = True Then CodigoProfissaoEncPEla = DaCodigoProfissao(Al.Codigo_Socio_Mae, _ListaProfissao)
                            If Al.Id_SituacaoEmp_MaeHasValue = True Then
                                Id_SitProfEncPEla = DaCodigoSituacaoEmprego(Al.Id_SituacaoEmp_Mae, _ListaSitEmprego)
                            End If
                        End If
                    End If

                    '__________________________________________
                    'Obtem o código da concelho e distrito
                    Dim ConResid As String = "0"
                    Dim ConResidCode As String = "0"
                    Dim DisResidCode As String = "0"
                    ' The parish code is cut into prefixes with the 1-based Mid, for example
                    ' "123456" gives ConResidCode "1234" and DisResidCode "12". A shorter code
                    ' yields whatever characters exist. Without a parish, all three stay "0".
                    If Al.Id_Freguesia_ResidenciaHasValue = True Then
                        ConResid = US.DaCodFreguesia(Al.Id_Freguesia_Residencia, _ListaFreguesias)
                        ConResidCode = Mid(ConResid, 1, 4)
                        DisResidCode = Mid(ConResid, 1, 2)
                    End If

                    '__________________________________________
                    'Define parâmetros referentes ao processo


                    Dim Id_CodSub As Integer = 0
                    Dim NumProcSub As String = ""
                    Dim SubMater As Integer = 0
                    Dim SubAct As Integer = 0

                    Dim SubSocEscalS1 As Boolean = False
                    Dim SubComSocS1 As Boolean = False
                    Dim SubEscInclusao As Boolean = False

                    ' The subsidy entity is copied only when it has a value, but the subsidy
                    ' number is copied as stored.
                    If Al.SubsidioEntidadeHasValue Then Id_CodSub = Al.SubsidioEntidade
                    NumProcSub = Al.SubsidioNumero

                    Dim PProgramaIndividualHab As Boolean = False
                    Dim PPlanoAcaoIndividual As Boolean = False

                    Dim PTipoCondeficiencia As Integer = 0
                    Dim PTipoApoioEdu As Integer = 0

                    Dim IDItinerarioEduc As Integer = 0

                    Dim IDVitimaRouboFurto As Integer = 0

                    Dim ProcessoAvaliacaoHomologado As Boolean = False

                    ' With AnoLectivo 2020 and CodEscola "123", this gives "DL357_2020_123".
                    Dim CodigoRegisto As String = "DL357_" & AnoLectivo & "_" & CodEscola

                    'Código de exportação alterado porque o código 5 já existe wtire e o certo é
                    'exportar o 6, este campo para exportação tinha de ser de valor númerico
                    Dim TipoServicoSocial As Integer = 6
                    Dim Estado_EstadoCivil As Integer = 0
                    ' Default value that stays unless the check below finds a usable N_Benef.
                    Dim Situacao_Aluno As String = "999999999"


                    '--corrigido a 9/2/2019
                    'porque estava obter o N_Benef do aluno errado
                    If MilaLia.Core.Extensions.Collections.Lists.IsIn(Al.Id_Servico_Social, {1, 2, 3, 4, 5}) AndAlso IsNumeric(Al.N_Benef) AndAlso Al.N_Benef.Length = 9 Then
                        Situacao_Aluno = Left(Al.N_Benef, 9)
                    End If


                    ' The arguments are positional, so their order must match the
                    ' DTODadosAlunoMISI constructor exactly. Line breaks in Residencia become
                    ' spaces, and ConResidCode and DisResidCode are passed a second time at the
                    ' end.
                    ret.Add(New DALDTOs.DTODadosAlunoMISI(Al.Pk_IdentAluno, rw("Pk_MatriculaDecLei357"), rw("FK_Modalidade"),
                           CodigoRegisto, CodEscola,
                           Al.Nome, Al.NumeroProcesso,
                           NumDocIdent, Id_TipoDocIdent, NascimentoAluno,
                           Trim(PaisNac), Trim(PaisNat), Al.Sexo,
                           Replace(Al.Residencia, vbCrLf, " "),
                           Localidade, Telefone, Al.Email,
                           EnCEduFalecido, Trim(PaisNaturalidadeEncEdu), Trim(NacionalidadeEncEdu), Id_NivelAcademicoEncEdu, CodigoProfissaoEncEdu, Id_SitProfEncEdu,
                           EncPElaFalecido, Trim(PaisNaturalidadeEncPEla), Trim(NacionalidadeEncPEla), Id_NivelAcademicoEncPEla, CodigoProfissaoEncPEla, Id_SitProfEncPEla,
                           Id_Esc, Trim(PaisNaturalidade), Trim(Nacionalidade),
                           Id_TipoDoc, OutroDocIdent, Id_SitProf,
                           DisResidCode, ConResidCode, ConResid,
                           Id_CodSub, NumProcSub, SubMater, SubAct,
                           SubSocEscalS1, SubComSocS1,
                           PProgramaIndividualHab, PTipoCondeficiencia, PPlanoAcaoIndividual, PTipoApoioEdu,
                           SubEscInclusao, IDItinerarioEduc, IDVitimaRouboFurto,
                           0, ProcessoAvaliacaoHomologado, PObservacao, TipoServicoSocial,
                           False, 2, False,
                           Al.NFiscal, Situacao_Aluno, Al.NumUnicoMISI,
                           ConResidCode, DisResidCode))
                End If
            Next

            'Retorna 

            Return ret

        End Function

        ''' <summary>
        ''' Returns the Sigla of the nationality whose key is ID, or an empty string when ID is 0 or
        ''' no entry matches.
        ''' </summary>
        Public Function DaAbreviaturaPaisNaturalidadeNacionalidade(ID As Integer, ListaNacionalidade As List(Of InovarDal.DALMISI.Nacionalidade_Misi)) As String

            With Me

                ' An Integer in a Boolean test is True for any nonzero value, so ID 0 skips the
                ' search.
                If ID Then
                    ' List.Find returns the first matching element or Nothing, which the next test
                    ' turns into an empty string.
                    Dim Nac As InovarDal.DALMISI.Nacionalidade_Misi = ListaNacionalidade.Find(Function(n) n.Pk_Nacionalidade = ID)
                    If Nac IsNot Nothing Then
                        Return Nac.Sigla
                    Else
                        Return ""
                    End If
                Else
                    Return ""
                End If

            End With

        End Function

        ''' <summary>
        ''' Loads a single FormacaoAcademica_Misi by key on each call instead of searching a
        ''' preloaded list, and returns its CodFormacao.
        ''' </summary>
        Public Function DaCodigoFormacaoAcademica(IDFormacao As Integer) As Integer
            Dim FormAcadeMISI As New InovarDal.DALMISI.FormacaoAcademica_Misi(IDFormacao)
            Return FormAcadeMISI.CodFormacao
        End Function

        ''' <summary>
        ''' Unlike the other list lookups this one has no zero guard. ID 0 is searched like any
        ''' other key, and 0 is returned when nothing matches.
        ''' </summary>
        Public Function DaCodigoFormacaoAcademica(ID As Integer, ListaFormacaoAcademica As List(Of InovarDal.DALMISI.FormacaoAcademica_Misi)) As Integer

            With Me

                Dim Formacao As InovarDal.DALMISI.FormacaoAcademica_Misi = ListaFormacaoAcademica.Find(Function(Form) Form.Pk_FormacaoAcademica_Misi = ID)
                If Formacao IsNot Nothing Then
                    Return Formacao.CodFormacao
                Else
                    Return 0
                End If

            End With

        End Function

        ''' <summary>
        ''' Loads a single Profissao_Misi by key on each call and returns its CodProf.
        ''' </summary>
        Public Function DaCodigoProfissao(IDProfissao As Integer) As String
            Dim ProfMISI As New InovarDal.DALMISI.Profissao_Misi(IDProfissao)
            Return ProfMISI.CodProf
        End Function

        ''' <summary>
        ''' Returns the profession code as text. Both a zero ID and a missing entry give the string
        ''' "0", not an empty string.
        ''' </summary>
        Public Function DaCodigoProfissao(ID As Integer, ListaProfissao As List(Of InovarDal.DALMISI.Profissao_Misi)) As String

            With Me

                If ID Then
                    Dim Prof As InovarDal.DALMISI.Profissao_Misi = ListaProfissao.Find(Function(p) p.Pk_Profissao_Misi = ID)
                    If Prof IsNot Nothing Then
                        Return Prof.CodProf
                    Else
                        Return "0"
                    End If
                Else
                    Return "0"
                End If

            End With

        End Function

        ''' <summary>
        ''' Loads a single SituacaoEmprego_Misi by key on each call and returns its CodSitEmp.
        ''' </summary>
        Public Function DaCodigoSituacaoEmprego(IDSituacao As Integer) As Integer
            Dim SitEmpMISI As New InovarDal.DALMISI.SituacaoEmprego_Misi(IDSituacao)
            Return SitEmpMISI.CodSitEmp
        End Function

        ''' <summary>
        ''' Returns 0 both for ID 0 and for an ID not in the list; otherwise the entry's CodSitEmp.
        ''' </summary>
        Public Function DaCodigoSituacaoEmprego(ID As Integer, ListaSitEmprego As List(Of InovarDal.DALMISI.SituacaoEmprego_Misi)) As Integer

            With Me

                If ID Then
                    Dim SitEmp As InovarDal.DALMISI.SituacaoEmprego_Misi = ListaSitEmprego.Find(Function(SitE) SitE.Pk_SituacaoEmprego_Misi = ID)
                    If SitEmp IsNot Nothing Then
                        Return SitEmp.CodSitEmp
                    Else
                        Return 0
                    End If
                Else
                    Return 0
                End If

            End With

        End Function


        ''' <summary>
        ''' Maps each registration ID to "Estado#Data#NomeEscola#CodigoMISI", four fields separated
        ''' by '#', with empty fields where a state has no school data. ProgramaProfissional is
        ''' checked first, then ProgramaRecorrente, then Secundario, so only the first true flag
        ''' chooses the source.
        ''' </summary>
        Public Function DaValoresSituacaoMatriculaTodosAlunos(AnoLectivo As Integer,
                                                              DataMaxima As String,
                                                              ProgramaProfissional As Boolean,
                                                              ProgramaRecorrente As Boolean,
                                                              Secundario As Boolean) As Dictionary(Of Integer, String)

            Dim Dic As New Dictionary(Of Integer, String)
            Dim DT As New DataSet

            '______________________________________________________________
            'Seleciona as matrículas adaptando à opção tomada
            If ProgramaProfissional Then

                ' Professional source: groups by situation, situation date, registration date and
                ' registration ID, across the registration lines of classes in the year, leaving
                ' out lines with situation 5.
                DT = BriteRix.DAL.DB.Select(New SubSonic.Aggregate() {
                                    New SubSonic.Aggregate(BriteRix.DAL.LinhaMatricula.Fk_SituacaoMatriculaColumn, "IDSituacao", SubSonic.AggregateFunction.GroupBy),
                                    New SubSonic.Aggregate(BriteRix.DAL.LinhaMatricula.DataSituacaoColumn, "DataSituacao", SubSonic.AggregateFunction.GroupBy),
                                    New SubSonic.Aggregate(BriteRix.DAL.Matricula.DataMatriculaColumn, "DataCriacao", SubSonic.AggregateFunction.GroupBy),
                                    New SubSonic.Aggregate(BriteRix.DAL.Matricula.Pk_MatriculaColumn, "IDMatricula", SubSonic.AggregateFunction.GroupBy)}).
                            From(BriteRix.DAL.LinhaMatricula.Schema).
                            InnerJoin(BriteRix.DAL.Matricula.Pk_MatriculaColumn, BriteRix.DAL.LinhaMatricula.Fk_MatriculaColumn).
                            InnerJoin(BriteRix.DAL.OfertaTurno.Pk_OfertaTurnoColumn, BriteRix.DAL.LinhaMatricula.Fk_OfertaTurnoColumn).
                            InnerJoin(BriteRix.DAL.OfertaCurricular.Pk_OfertaCurricularColumn, BriteRix.DAL.OfertaTurno.Fk_OfertaCurricularColumn).
                            InnerJoin(BriteRix.DAL.Turma.Pk_TurmaColumn, BriteRix.DAL.OfertaCurricular.Fk_TurmaColumn).
                            Where(BriteRix.DAL.Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo).
                            And(BriteRix.DAL.LinhaMatricula.Columns.Fk_SituacaoMatricula).IsNotEqualTo(5).
                            OrderAsc(New String() {BriteRix.DAL.LinhaMatricula.Columns.Fk_SituacaoMatricula}).
                            ExecuteDataSet()

            ElseIf ProgramaRecorrente Then

                ' Recurrent source: same grouping and joins as the professional query, without a
                ' situation filter.
                DT = InovarRecorrenteDAL.DAL.DB.Select(New SubSonic.Aggregate() {
                                    New SubSonic.Aggregate(InovarRecorrenteDAL.DAL.LinhaMatricula.Fk_SituacaoMatriculaColumn, "IDSituacao", SubSonic.AggregateFunction.GroupBy),
                                    New SubSonic.Aggregate(InovarRecorrenteDAL.DAL.LinhaMatricula.DataSituacaoColumn, "DataSituacao", SubSonic.AggregateFunction.GroupBy),
                                    New SubSonic.Aggregate(InovarRecorrenteDAL.DAL.Matricula.DataMatriculaColumn, "DataCriacao", SubSonic.AggregateFunction.GroupBy),
                                    New SubSonic.Aggregate(InovarRecorrenteDAL.DAL.Matricula.Pk_MatriculaColumn, "IDMatricula", SubSonic.AggregateFunction.GroupBy)}).
                            From(InovarRecorrenteDAL.DAL.LinhaMatricula.Schema).
                            InnerJoin(InovarRecorrenteDAL.DAL.Matricula.Pk_MatriculaColumn, InovarRecorrenteDAL.DAL.LinhaMatricula.Fk_MatriculaColumn).
                            InnerJoin(InovarRecorrenteDAL.DAL.OfertaTurno.Pk_OfertaTurnoColumn, InovarRecorrenteDAL.DAL.LinhaMatricula.Fk_OfertaTurnoColumn).
                            InnerJoin(InovarRecorrenteDAL.DAL.OfertaCurricular.Pk_OfertaCurricularColumn, InovarRecorrenteDAL.DAL.OfertaTurno.Fk_OfertaCurricularColumn).
                            InnerJoin(InovarRecorrenteDAL.DAL.Turma.Pk_TurmaColumn, InovarRecorrenteDAL.DAL.OfertaCurricular.Fk_TurmaColumn).
                            Where(InovarRecorrenteDAL.DAL.Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo).
                            OrderAsc(New String() {InovarRecorrenteDAL.DAL.LinhaMatricula.Columns.Fk_SituacaoMatricula}).
                            ExecuteDataSet()

            ElseIf Secundario Then
                ' Secondary source in this database: reaches Turma through LinhaMatricula and
                ' keeps only classes whose Fk_Ano is 14, 15 or 16.
                DT = DB.Select(New SubSonic.Aggregate() {
                                    New SubSonic.Aggregate(Matricula.Fk_SituacaoDaMatriculaColumn, "IDSituacao", SubSonic.AggregateFunction.GroupBy),
                                    New SubSonic.Aggregate(Matricula.DataSituacaoDaMatriculaColumn, "DataSituacao", SubSonic.AggregateFunction.GroupBy),
                                    New SubSonic.Aggregate(Matricula.DataMatriculaColumn, "DataCriacao", SubSonic.AggregateFunction.GroupBy),
                                    New SubSonic.Aggregate(Matricula.Pk_MatriculaColumn, "IDMatricula", SubSonic.AggregateFunction.GroupBy)}).
                            From(Matricula.Schema).
                            InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn).
                            InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).
                            InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
                            InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn).
                            Where(Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo).
                            And(Turma.Columns.Fk_Ano).In(New Object() {14, 15, 16}).
                            OrderAsc(New String() {Matricula.Columns.Fk_SituacaoDaMatricula}).
                            ExecuteDataSet()
            Else
                ' Remaining case: joins Turma straight from Matricula.Fk_Turma and keeps the
                ' classes whose Fk_Ano is not 14, 15 or 16. This is the complement of the
                ' secondary branch.
                DT = DB.Select(New SubSonic.Aggregate() {
                                    New SubSonic.Aggregate(Matricula.Fk_SituacaoDaMatriculaColumn, "IDSituacao", SubSonic.AggregateFunction.GroupBy),
                                    New SubSonic.Aggregate(Matricula.DataSituacaoDaMatriculaColumn, "DataSituacao", SubSonic.AggregateFunction.GroupBy),
                                    New SubSonic.Aggregate(Matricula.DataMatriculaColumn, "DataCriacao", SubSonic.AggregateFunction.GroupBy),
                                    New SubSonic.Aggregate(Matricula.Pk_MatriculaColumn, "IDMatricula", SubSonic.AggregateFunction.GroupBy)}).
                            From(Matricula.Schema).
                            InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn).
                            Where(Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo).
                            And(Turma.Columns.Fk_Ano).NotIn(New Object() {14, 15, 16}).
                            OrderAsc(New String() {Tables.Matricula & "." & Matricula.Columns.Fk_SituacaoDaMatricula}).
                            ExecuteDataSet()

            End If

            ' All four queries sort by situation ascending. So when a registration has rows with
            ' several situations, the one with the lowest situation ID is met first.
            For Each RW As DataRow In DT.Tables(0).Rows

                Dim Data As String = ""
                ' Only the first row seen for each registration is encoded. Later rows with the
                ' same ID are ignored, which keeps Dic.Add from throwing on duplicates.
                If Not Dic.ContainsKey(RW("IDMatricula")) Then

                    ' Kept when no Case below matches, so unknown situations are still exported as
                    ' state 0 with empty fields.
                    Dim Resultado As String = "0###"
                    Dim TipoSituacao As Integer = MilaLia.Core.Extensions.Data.DataRows.Try(RW, "IDSituacao", 0)
                    ' Select Case True runs the first Case whose expression is True, so the order
                    ' of the Cases decides which rule wins.
                    Select Case True

                        ' For example, situation 2 with a situation date gives "7#<date>##".
                        ' Without a date the result is "7###".
                        Case TipoSituacao = 2 'ANULADAS
                            If RW("DataSituacao") IsNot DBNull.Value Then Data = RW("DataSituacao")
                            Dim Estado As Integer = 7
                            Resultado = Estado & "#" & Data & "##"

                        Case TipoSituacao = 3 'TRANSFERIDAS
                            If RW("DataSituacao") IsNot DBNull.Value Then Data = RW("DataSituacao")
                            Dim Estado As Integer = 8

                            'preenchimento dos campos do estado 8 transferida
                            If ProgramaProfissional Then
                                ' The transfer details are read from the same data source as the
                                ' query. MT.NomeEscola and the CodigoMISI of its
                                ' TipologiaEscolaMISI fill the third and fourth fields.
                                Dim MT As New BriteRix.DAL.MatriculaTransferida(BriteRix.DAL.MatriculaTransferida.Columns.Fk_Matricula, CInt(RW("IDMatricula")))
                                Dim TEM As New BriteRix.DAL.TipologiaEscolaMISI(MT.Fk_TipologiaEscolaMISI)
                                Resultado = Estado & "#" & Data & "#" & MT.NomeEscola & "#" & TEM.CodigoMISI
                            ElseIf ProgramaRecorrente Then
                                Dim MT As New InovarRecorrenteDAL.DAL.MatriculaTransferida(InovarRecorrenteDAL.DAL.MatriculaTransferida.Columns.Fk_Matricula, CInt(RW("IDMatricula")))
                                Dim TEM As New InovarRecorrenteDAL.DAL.TipologiaEscolaMISI(MT.Fk_TipologiaEscolaMISI)
                                Resultado = Estado & "#" & Data & "#" & MT.NomeEscola & "#" & TEM.CodigoMISI
                            Else
                                Dim MT As New MatriculaTransferida(MatriculaTransferida.Columns.Fk_Matricula, CInt(RW("IDMatricula")))
                                Dim TEM As New InovarDal.DALMISI.TipologiaEscolaMISI(MT.Fk_TipologiaEscolaMISI)
                                Resultado = Estado & "#" & Data & "#" & MT.NomeEscola & "#" & TEM.CodigoMISI
                            End If

                        ' These situations take the registration's creation date instead of the
                        ' situation date, and are always exported as state 1.
                        Case {1, 6, 7}.Contains(TipoSituacao) 'MATRICULADAS
                            If RW("DataCriacao") IsNot DBNull.Value Then Data = RW("DataCriacao")
                            Resultado = "1#" & Data & "##"

                        Case TipoSituacao = 4 'CONCLUÍDAS
                            If RW("DataSituacao") IsNot DBNull.Value Then Data = RW("DataSituacao")
                            Dim Estado As Integer = 11
                            Resultado = Estado & "#" & Data & "##"

                        Case TipoSituacao = 5 AndAlso (ProgramaProfissional Or ProgramaRecorrente) 'APTAS
                            ' Counts the rows of the whole result that share this registration ID.
                            ' State "5###" is written only when that count is exactly 1; otherwise
                            ' the default "0###" stays.
                            Dim Matriculas As DataRow() = DT.Tables(0).Select("IDMatricula = " & CInt(RW("IDMatricula")) & "")
                            If Matriculas.Length = 1 Then '(ou seja, só tem uma Aptas)
                                Resultado = "5###"
                            End If

                        Case TipoSituacao = 10 'DESISTENTE
                            If RW("DataSituacao") IsNot DBNull.Value Then Data = RW("DataSituacao")
                            Dim Estado As Integer = 6
                            Resultado = Estado & "#" & Data & "##"

                        ' Placed before the general situation-11 Case, so recurrent registrations
                        ' match here first; both Cases produce state 15.
                        Case TipoSituacao = 11 And ProgramaRecorrente 'APTAS
                            If RW("DataSituacao") IsNot DBNull.Value Then Data = RW("DataSituacao")
                            Dim Estado As Integer = 15
                            Resultado = Estado & "#" & Data & "##"

                        ' In the professional program, situation 8 also maps to state 15. In the
                        ' other programs situation 8 falls through to the default "0###".
                        Case TipoSituacao = 8 And ProgramaProfissional 'APROVADOS
                            If RW("DataSituacao") IsNot DBNull.Value Then Data = RW("DataSituacao")
                            Dim Estado As Integer = 15
                            Resultado = Estado & "#" & Data & "##"

                        Case TipoSituacao = 11 'RETIDOS POR FALTA DE FREQUÊNCIA
                            If RW("DataSituacao") IsNot DBNull.Value Then Data = RW("DataSituacao")
                            Dim Estado As Integer = 15
                            Resultado = Estado & "#" & Data & "##"


                    End Select

                    ' The key is read through DataRows.Try with a default of 0, while the
                    ' ContainsKey check above uses the raw column value.
                    Dic.Add(MilaLia.Core.Extensions.Data.DataRows.Try(RW, "IDMatricula", 0), Resultado)

                End If


            Next

            ' Holds one entry per registration ID found by the chosen query.
            Return Dic

        End Function


        Public Function DaValoresSituacaoMatriculaTodosAlunosEFA(DataMaxima As String, ListaAlunos As List(Of DALDTOs.DTODadosAlunoMISI)) As Dictionary(Of Integer, String)

            Dim Dic As New Dictionary(Of Integer, String)
            Dim ListaIDAlunos As New List(Of Integer)

            Return Dic

        End Function

    End Class

End Namespace
