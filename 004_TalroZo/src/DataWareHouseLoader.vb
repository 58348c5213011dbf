' Builds a data warehouse for one school year. The constructor fixes the year, the school and the
' level filters. GetWareHouse stores the caller's load options in fields and then fills the WH
' field, optionally followed by the Apoios warehouse and the consultation statistics. Each shorter
' GetWareHouse overload forwards to the next longer one and fills in defaults, so every call ends
' in the nine-argument version. DaAlunosEFA reads the year's EFA enrolments from the
' identification and EFA databases, and GetOrdemAvaliacaoQualitativa ranks the Valor entries of
' the qualitative assessment table. The option fields are shared state, so they must be set before
' the warehouse is initialised.
Imports System.Linq
Imports System.Linq.Expressions
Imports System.Runtime.CompilerServices
Imports DW.WareHouse
Imports InovarDal.DALENSINO
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports TalroZo.GLOBAL_.JsonHelpers
Imports MilaLia.Core
Imports MilaLia.Core.Debug
Imports MilaLia.Core.Extensions.Barramento
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Utilities
Imports MilaLia.Core.Extensions.Text
Imports MilaLia.Core.Extensions.Sistema
Imports MilaLia.Core.Extensions.Web.Utils
Imports MilaLia.Core.SQL
Imports MilaLia.Core.Utils
Imports TalroZo.GLOBAL_.Debug
Imports TalroZo.GLOBAL_.Utils
Imports TalroZo.GLOBAL_.UtilService
Imports StructDatas = TalroZo.LoaderHelperDataStructs
Imports ConversionHelper = TalroZo.LoaderHelperDataStructs.ConversionHelper
Imports Newtonsoft.Json
Imports Beef2DAL.Rh_Contrato
Imports InovarDal
Imports Beef2 = DW.GalmelioDados.DadosIdentificacao
Imports InovarDal.DALRecorrente
Imports InovarDal.DALEducacaoFormacaoAdultos
Imports InovarDal.SCOL_Online
Imports System.Security.Cryptography
Imports MilaLia.Datas
Imports MilaLia.Core.Text
Imports Newtonsoft.Json.Linq
Imports TalroZo.DataWareHouseV2


Partial Public Class DataWareHouseLoader
    ''' <summary>
    ''' The school year being loaded; it is also passed to the consultation statistics and used to
    ''' look up the AnoLectivo boundaries for the EFA query.
    ''' </summary>
    Private Year As Integer
    Private PK_Alunos As List(Of List(Of Integer))
    Private PK_Matriculas As List(Of List(Of Integer))
    Private PK_MatriculasProfissional As List(Of List(Of Integer))
    ''' <summary>
    ''' Level IDs chosen in the constructor: the supplied levels, or every LevelEnum ID when none
    ''' are given.
    ''' </summary>
    Private niveis As IEnumerable(Of Integer)
    ''' <summary>
    ''' Matches niveis when levels are supplied; otherwise it holds every level ID except those in
    ''' AnosProfissional.
    ''' </summary>
    Private niveisRegular As IEnumerable(Of Integer)
    Private WH As DW.WareHouse
    Private AWH As DW.ApoiosWareHouse
    Private NIFEscola As String
    Private escolaAcores As Boolean
    ''' <summary>
    ''' True only when the school uses semesters and the loaded year is not earlier than its first
    ''' semester year; worked out once in the constructor.
    ''' </summary>
    Private escolaUsaSemestres As Boolean
    ''' <summary>
    ''' Taken from SubSistema.TemProfissional(False) at construction, independently of the
    ''' carregaProfissional load option.
    ''' </summary>
    Private haveProfissional As Boolean
    ''' <summary>
    ''' Load options: the constructor sets them to True (notasProfissionalModulos to False), and
    ''' every GetWareHouse call overwrites them before the warehouse is built.
    ''' </summary>
    Private carregaProfissional As Boolean
    Private carregaRecorrente As Boolean
    Private carregaEfa As Boolean
    Private calculaPDAs As Boolean
    Private carregaFaltas As Boolean
    Private carregaComportamentos As Boolean
    Private notasProfissionalModulos As Boolean
    Private _mapper As DataWareHouseV2.LoaderMapper
    Private _dadosExtraLoader As DataWareHouseV2.DadosExtraTurmasLoader
    Private _dadosExtraLoaderPro As DataWareHouseV2.DadosExtraTurmasLoader

    ''' <summary>
    ''' Queries distinct (Valor, Ordem) pairs that have a non-null Ordem and are linked to a level
    ''' other than 5, sorted by Ordem. It then numbers the values 1, 2, 3… in that order. A value
    ''' that appears with several Ordem numbers keeps the rank of its lowest one. For example, rows
    ''' (A,1), (B,2), (A,4), (C,7) give A=1, B=2, C=3, so the ranks have no gaps even when Ordem
    ''' does.
    ''' </summary>
    Public Shared Function GetOrdemAvaliacaoQualitativa() As Dictionary(Of String, Integer)
        Dim Result As New Dictionary(Of String, Integer)
        Dim Data = DALENSINOBASICO.DB.Select("Distinct " & TabelaAvaliacaoQuantitativaQualitativa.Columns.Valor, TabelaAvaliacaoQuantitativaQualitativa.Columns.Ordem) _
                    .From(TabelaAvaliacaoQuantitativaQualitativa.Schema) _
                    .InnerJoin(AvaliacaoQualitativaNivelEnsino.Fk_TabelaAvaliacaoQuantitativaQualitativaColumn, TabelaAvaliacaoQuantitativaQualitativa.Pk_TabelaAvaliacaoQuantitativaQualitativaColumn) _
                    .Where(TabelaAvaliacaoQuantitativaQualitativa.Columns.Ordem).IsNotNull() _
                    .And(AvaliacaoQualitativaNivelEnsino.Columns.Fk_NivelEnsino).IsNotEqualTo(5) _
                    .OrderAsc(TabelaAvaliacaoQuantitativaQualitativa.Columns.Ordem) _
                    .ExecuteDataSet().Tables(0)

        Dim Ordem = 1
        ' LstValores records values already ranked, so Ordem only advances when a new value
        ' appears.
        Dim LstValores As New List(Of String)
        For Each Row As DataRow In Data.Rows
            Dim Valor = Row.Try(TabelaAvaliacaoQuantitativaQualitativa.Columns.Valor)
            If LstValores.Contains(Valor) Then
                Continue For
            End If
            LstValores.Add(Valor)
            Result(Valor) = Ordem
            Ordem += 1
        Next

        Return Result
    End Function

    ''' <summary>
    ''' Sets the year, school NIF, Açores flag and level filters; passing levels as Nothing means
    ''' all levels.
    ''' </summary>
    Public Sub New(ByVal yearToLoad As Integer, ByVal escolaAcores As Boolean, ByVal nifEscola As String, Optional ByVal levels As DW.LevelEnum() = Nothing)
        niveis = DW.LevelEnum.All.Select(Function(x) x.ID)
        niveisRegular = DW.LevelEnum.All.Select(Function(x) x.ID)
        haveProfissional = SubSistema.TemProfissional(False)
        Me.carregaProfissional = True
        Me.carregaRecorrente = True
        Me.carregaEfa = True
        Me.calculaPDAs = True
        Me.carregaFaltas = True
        Me.carregaComportamentos = True
        Me.notasProfissionalModulos = False
        niveis = If(levels Is Nothing, DW.LevelEnum.All.Select(Function(x) x.ID), levels.Select(Function(x) x.ID))
        ' When levels is given, both filters receive exactly those IDs, so professional years stay
        ' in niveisRegular only if the caller lists them.
        niveisRegular = If(levels Is Nothing, DW.LevelEnum.All.Select(Function(x) x.ID).Except(DW.LevelEnum.AnosProfissional.Select(Function(x) x.ID)), levels.Select(Function(x) x.ID))
        Me.NIFEscola = nifEscola
        Dim conId As String = GetType(DW.WareHouse).FullName & "#" & CStr(yearToLoad)
        Me.Year = yearToLoad
        Me.escolaAcores = escolaAcores

        ' The Escola record with key 1 supplies the semester settings. For example, with
        ' UsaSemestres True and AnoInicialSemestres equal to yearToLoad the flag is True; for the
        ' year before, it is False.
        Dim escola As DALIDENT.Escola = New DALIDENT.Escola(1)
        escolaUsaSemestres = escola.UsaSemestres AndAlso Not yearToLoad < escola.AnoInicialSemestres
    End Sub

    Private Function HaveEFA() As Boolean
        Return SubSistema.TemEfa()
    End Function

    Private Function HaveRecorrente() As Boolean
        Return SubSistema.TemRecorrente()
    End Function


    ''' <summary>
    ''' Full load with every option on: statistics, apoios, PDAs, behaviour and absences, while
    ''' module grades for profissional stay off through the overload chain.
    ''' </summary>
    Public Function GetWareHouse() As DW.WareHouse
        Return GetWareHouse(True, True, True, True, True, True)
    End Function

    ''' <summary>
    ''' Defaults calculaApoios and calculaPDAs to True, then forwards the call.
    ''' </summary>
    Public Function GetWareHouse(comProfissional As Boolean, comRecorrente As Boolean, comEFA As Boolean, calculaEstatisticaParaGalmelioConsulta As Boolean) As DW.WareHouse
        Return GetWareHouse(comProfissional, comRecorrente, comEFA, calculaEstatisticaParaGalmelioConsulta, True, True)
    End Function

    ''' <summary>
    ''' Defaults carregaComportamentos and carregaFaltas to True and notasProfissionalComModulos to
    ''' False.
    ''' </summary>
    Public Function GetWareHouse(comProfissional As Boolean, comRecorrente As Boolean, comEFA As Boolean, calculaEstatisticaParaGalmelioConsulta As Boolean, calculaApoios As Boolean, calculaPDAs As Boolean) As DW.WareHouse
        Return GetWareHouse(comProfissional, comRecorrente, comEFA, calculaEstatisticaParaGalmelioConsulta, calculaApoios, calculaPDAs, True, True, False)
    End Function

    Public Function GetWareHouse(comProfissional As Boolean, comRecorrente As Boolean, comEFA As Boolean, calculaEstatisticaParaGalmelioConsulta As Boolean, calculaApoios As Boolean, calculaPDAs As Boolean, carregaComportamentos As Boolean, _
                                 carregaFaltas As Boolean, notasProfissionalComModulos As Boolean) As DW.WareHouse
        ' The options are written to fields before InitializeWareHouse runs, so the load sees this
        ' call's choices. A second call on the same loader replaces them and rebuilds WH.
        Me.carregaProfissional = comProfissional
        Me.carregaRecorrente = comRecorrente
        Me.carregaEfa = comEFA
        Me.calculaPDAs = calculaPDAs
        Me.carregaComportamentos = carregaComportamentos
        Me.carregaFaltas = carregaFaltas
        notasProfissionalModulos = notasProfissionalComModulos
        InitializeWareHouse()
        ' The Apoios warehouse is built only after the main warehouse has been initialised.
        If calculaApoios Then
            InitializeApoiosWareHouse()
        End If
        ' Statistics run last because they are computed over the already filled WH.
        If calculaEstatisticaParaGalmelioConsulta Then
            DataWareHouseLoaderConsulta.CalculaEstatisticaParaConsultaV2(Year, WH)
        End If
        Return WH
    End Function

    ''' <summary>
    ''' Returns an empty list rather than Nothing when EFA loading is off or the school has no EFA
    ''' subsystem, so callers can enumerate the result either way.
    ''' </summary>
    Private Function DaAlunosEFA() As List(Of StructDatas.DadosAlunoEFA)
        If Not carregaEfa OrElse Not HaveEFA() Then
            Return New List(Of StructDatas.DadosAlunoEFA)
        End If
        ' The bare database names prefix QualifiedName values, which already carry schema and
        ' table. The ".dbo" forms prefix raw EFA table names. Together they let one query on the
        ' Ident connection read both databases.
        Dim bdNameAbs = GetBdName(SubSonicHelper.ConnString.SubsonicProviderHelpers.Ident)
        Dim bdName = bdNameAbs & ".dbo"
        Dim bdNameEfa = GetBdName(SubSonicHelper.ConnString.SubsonicProviderHelpers.Efa) & ".dbo"

        Dim Utils As UtilService = New UtilService()

        Dim bdNameEfaAbs = GetBdName(SubSonicHelper.ConnString.SubsonicProviderHelpers.Efa)

        Dim ano = New AnoLectivo(AnoLectivo.Columns.Ano, Year)

        ' ISNULL turns nulls into 0 or '' so each column has a value. Every EFA row gets the
        ' constant FK_Nivel 100 and TipoEnsino 3, plus an empty varchar(2) EscalaoAse. DISTINCT
        ' collapses rows that repeat after the joins.
        Dim sqlQ = "SELECT DISTINCT " &
            IdentAluno.Columns.Pk_IdentAluno & " PK_Aluno, ISNULL(" & IdentAluno.Columns.NumeroProcesso & ", 0) Processo, " &
            "ISNULL(" & bdNameAbs & "." & IdentAluno.NomeColumn.QualifiedName & ", '') Aluno, " &
            "ISNULL(" & IdentAluno.Columns.Sexo & ", '') Genero, " &
            "ISNULL(" & IdentAluno.Columns.Nascimento & ", '') DataNascimento, " &
            "ISNULL(" & IdentAluno.Columns.Codigo_Nivel_Pai & ", 0) FormacaoAcademicaPai, " &
            "ISNULL(" & IdentAluno.Columns.Codigo_Nivel_Mae & ", 0) FormacaoAcademicaMae, " &
            "ISNULL(" & IdentAluno.Columns.Codigo_Prof_Mae & ", '') ProfissaoMae, " &
            "ISNULL(" & IdentAluno.Columns.Codigo_Prof_Pai & ", '') ProfissaoPai, " &
            "ISNULL(" & IdentAluno.Columns.Id_Nacionalidade_Pai & ", 0) IDNacionalidadePai, " &
            "ISNULL(" & IdentAluno.Columns.Id_Nacionalidade_Mae & ", 0) IDNacionalidadeMae, " &
            "ISNULL(" & IdentAluno.Columns.Id_Nacionalidade & ", 0) IDNacionalidade, " &
            "ISNULL(" & IdentAluno.Columns.Id_NaturalidadePais & ", 0) IDNaturalidade , " &
            "ISNULL(" & IdentAluno.Columns.Id_Freguesia_Residencia & ", 0) IDFregesiaResidencia, " &
            "ISNULL(" & IdentAluno.Columns.Residencia & ", 0) Residencia , " &
             "ISNULL(" & IdentAluno.Columns.Id_Naturalidade & ", 0) IDFregesiaNaturalidade , " &
            "ISNULL(" & IdentAluno.Columns.NFiscal & ", 0) NIF, " &
            "ISNULL(" & IdentAluno.Columns.Mae & ", '') Mae, " &
            "ISNULL(" & IdentAluno.Columns.Pai & ", '') Pai, " &
            "ISNULL(" & bdNameEfa & ".EFA_Matricula.IdEncarregadoEduc, '') IDEncarregadoEducacao , " &
            "ISNULL(" & IdentAluno.Columns.Id_Naturalidade_Pai & ", '') IDNaturalidadePai, " &
            "ISNULL(" & IdentAluno.Columns.Id_Naturalidade_Mae & ", '') IDNaturalidadeMae, " &
            "ISNULL(" & IdentAluno.Columns.Id_Codigo_Postal & ", '') IDCodigoPostal, " &
            "ISNULL(" & IdentAluno.Columns.CP4Mae & ", '') CP4Mae, " &
            "ISNULL(" & IdentAluno.Columns.CP3Mae & ", '') CP3Mae, " &
            "ISNULL(" & IdentAluno.Columns.CPLocalidadeMae & ", '') CPLocalidadeMae, " &
            "ISNULL(" & IdentAluno.Columns.CP4Pai & ", '') CP4Pai, " &
            "ISNULL(" & IdentAluno.Columns.CP3Pai & ", '') CP3Pai, " &
            "ISNULL(" & IdentAluno.Columns.CPLocalidadePai & ", '') CPLocalidadePai, " &
            "ISNULL(" & IdentAluno.Columns.DataNascimento_Pai & ", '') DataNascimento_Pai, " &
            "ISNULL(" & IdentAluno.Columns.DataNascimento_Mae & ", '') DataNascimento_Mae, " &
            "ISNULL(" & IdentAluno.Columns.NElementosAgregado & ", '') NElementosAgregado, " &
            "ISNULL(" & IdentAluno.Columns.OutroDocIdent & ", '') OutroDocIdent, " &
            "ISNULL(" & IdentAluno.Columns.Id_TipoDocIdent & ", 0) Id_TipoDocIdent, " &
            bdNameEfa & ".EFA_Turma.IdEscola PK_Escola, " &
            bdNameEfaAbs & "." & DALEducacaoFormacaoAdultos.Curso.DesignacaoColumn.QualifiedName & "   Curriculo, " &
            bdNameEfaAbs & "." & DALEducacaoFormacaoAdultos.Curso.Pk_CursoColumn.QualifiedName & "   IDCurriculo , " &
            bdNameEfa & ".EFA_Matricula.Id PK_Matricula, " &
            bdNameEfa & ".EFA_Matricula.TemComputador TemComputador, " &
            bdNameEfa & ".EFA_Matricula.TemInternet TemInternet, " &
            " cast('' as varchar(2)) EscalaoAse , " &
            bdNameEfa & ".EFA_Matricula.Fk_Situacao PK_SituacaoMatricula, " &
            bdNameEfa & ".EFA_Matricula.DataSituacao DataSituacao, " &
            "ISNULL(" & bdNameEfa & ".EFA_Matricula.NumOrdem, 0) OrdemNaTurma, " &
            bdNameEfa & ".EFA_Matricula.DataMatricula DataMatricula, " &
            " 100 FK_Nivel , " &
            bdNameEfa & ".EFA_Turma.Id PK_Turma, " &
            " ISNULL(" & bdNameEfa & ".EFA_Turma.Designacao, '') + ' - ' + ISNULL(" & bdNameEfa & ".EFA_Turma.NomeReferencial, 'Escolar') Turma, " &
            " cast(3 as int) TipoEnsino, " &
             " ISNULL(" & IdentAluno.Columns.Id_SituacaoEmp_Pai & ", '') Id_SituacaoEmp_Pai, " &
            "ISNULL(" & IdentAluno.Columns.Id_SituacaoEmp_Mae & ", '') Id_SituacaoEmp_Mae " &
            " from " & DALIDENT.Tables.IdentAluno & " join " & bdNameEfa & ".EFA_Matricula on " & IdentAluno.Pk_IdentAlunoColumn.QualifiedName & " = " & bdNameEfa & ".EFA_Matricula.IdAluno" &
            " join " & bdNameEfa & ".EFA_Turma on " & bdNameEfa & ".EFA_Matricula.IdTurma = " & bdNameEfa & ".EFA_Turma.Id" &
            " join " & bdNameEfa & "." & DALEducacaoFormacaoAdultos.Tables.Curso & " on " & bdNameEfa & ".EFA_Turma.IdTipologia = " & bdNameEfaAbs & "." & DALEducacaoFormacaoAdultos.Curso.Pk_CursoColumn.QualifiedName &
            " where ( " & bdNameEfa & ".EFA_Turma.Inicio <= @P1DataInicio And " & bdNameEfa & ".EFA_Turma.Fim >= @P1DataInicio )" &
            " Or " &
            " ( " & bdNameEfa & ".EFA_Turma.Inicio < @P3DataFim And " & bdNameEfa & ".EFA_Turma.Fim >= @P1DataInicio ) " &
            " "

        ' A turma is selected when it is running on P1DataInicio, or when it began before
        ' P3DataFim and ends on or after P1DataInicio. In effect this picks any turma that
        ' overlaps the year; one that starts after P1DataInicio and ends after P3DataFim still
        ' qualifies. Both dates are passed with .Date, so the time of day is dropped.
        Using dtCur As DataTable = Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Ident, sqlQ,
                                     Parameter(Of DateTime)("P1DataInicio", ano.P1DataInicio.Date),
                                     Parameter(Of DateTime)("P3DataFim", ano.P3DataFim.Date)
                                     )
            ' Each value reaches ToTypedList under its column alias, so renaming an alias changes
            ' what the DadosAlunoEFA conversion receives. The DataTable is disposed when the Using
            ' block exits, after the list has been built.
            Return ToTypedList(Of StructDatas.DadosAlunoEFA)(dtCur)
        End Using

    End Function

End Class
