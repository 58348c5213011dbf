''' <summary>
''' Defines plain data holders for records about students, their enrolments, grades, absences and
''' support lessons, grouped as nested classes so callers refer to them through this one name.
''' Nearly all members are auto-properties with no logic or shared state, so instances are filled
''' and read freely in any order. Only three members compute anything: the two GetEscalaoAse
''' properties and the overloaded constructors of Notas. Grades come in two shapes: NotaDW holds one
''' grade per instance, tagged with its period, while Notas holds every period grade of one
''' enrolment and discipline in a single row, with Org saying which set of fields is filled.
''' </summary>
Public Class LoaderHelperDataStructs


    ''' <summary>
    ''' Holds one student enrolment together with discipline-level fields (Disciplina,
    ''' PK_Disciplina, OrdemDisciplina, SiglaDisciplina, the discipline's situation and option
    ''' group), so a student with several disciplines needs one instance per discipline.
    ''' </summary>
    Public Class DadosAluno
        Public Property Processo As Integer
        Public Property Aluno As String
        Public Property Turma As String
        Public Property Escola As String
        Public Property Disciplina As String
        Public Property PK_Matricula As Integer
        Public Property PK_Aluno As Integer
        Public Property PK_Disciplina As Integer
        Public Property PK_SituacaoMatricula As Integer
        Public Property FK_Nivel As Integer
        Public Property DataSituacao As Date
        Public Property Transita As Boolean
        Public Property PK_Turma As Integer
        Public Property PK_Escola As Integer
        Public Property OrdemDisciplina As Integer
        Public Property OrdemNaTurma As Integer
        Public Property Genero As String
        Public Property FormacaoAcademicaPai As Integer
        Public Property FormacaoAcademicaMae As Integer
        Public Property DataNascimento As Date
        Public Property FK_AnoTurma As Integer
        Public Property Curriculo As String
        Public Property IDCurriculo As Integer
        Public Property PK_GrupoOpcaoDisciplinar As Integer
        Public Property Fk_SituacaoMatriculaDisciplina As Integer
        ''' <summary>
        ''' Declared nullable so a value that was never supplied stays Nothing instead of collapsing
        ''' to False; DadosAlunoEFA declares the same two fields as plain Boolean, where an unset
        ''' value reads as False.
        ''' </summary>
        Public Property TemComputador As Boolean?
        Public Property TemInternet As Boolean?
        Public Property EscalaoAse As String
        Public Property ProfissaoMae As Integer
        Public Property ProfissaoPai As Integer
        Public Property IDNacionalidadePai As Integer
        Public Property IDNacionalidadeMae As Integer
        Public Property IDNacionalidade As Integer
        Public Property Mae As String
        Public Property Pai As String
        Public Property SiglaDisciplina As String
        Public Property DataStituacaoDisciplina As Date
        Public Property IDFregesiaNaturalidade As Integer
        Public Property IDFregesiaResidencia As Integer
        Public Property IDNaturalidade As Integer
        Public Property IDNaturalidadeMae As Integer
        Public Property IDNaturalidadePai As Integer
        Public Property IDEncarregadoEducacao As Integer
        Public Property Residencia As String
        Public Property NIF As Integer
        Public Property DataMatricula As Date
        Public Property IDCodigoPostal As Integer
        ''' <summary>
        ''' Uses the DW.TipoEnsino enumeration; an instance that never sets it holds that enum's
        ''' zero value.
        ''' </summary>
        Public Property TipoEnsino As DW.TipoEnsino
        Public Property NEE As Boolean
        Public Property CEI As Boolean
        Public Property MISI As Boolean
        Public Property PIEF As Boolean
        Public Property PCA As Boolean
        Public Property ComplementoCurricular As Boolean
        Public Property ReduzTurma As Integer
        Public Property CP4Mae As String
        Public Property CP3Mae As String
        Public Property CPLocalidadeMae As String
        Public Property CP4Pai As String
        Public Property CP3Pai As String
        Public Property CPLocalidadePai As String
        Public Property UsaTransporte As Boolean
        Public Property EscalaoAbonoFamilia As Integer
        Public Property EnsinoArticulado As Boolean
        Public Property AEC As Boolean
        Public Property Id_SituacaoEmp_Pai As Integer
        Public Property Id_SituacaoEmp_Mae As Integer
        Public Property NElementosAgregado As Integer
        Public Property DataNascimento_Mae As Date
        Public Property DataNascimento_Pai As Date
        Public Property OutroDocIdent As String
        Public Property Id_TipoDocIdent As Int32
        ''' <summary>
        ''' Trim returns an empty string for Nothing, so a missing or blank EscalaoAse yields "Sem
        ''' Escalão" and ToUpper is never reached on Nothing, because If evaluates only the chosen
        ''' branch. Otherwise the raw value is upper-cased without trimming: "a" gives "A", " b "
        ''' gives " B ", and "   " gives "Sem Escalão".
        ''' </summary>
        Public ReadOnly Property GetEscalaoAse() As String
            Get
                Return If(Trim(EscalaoAse) = "", "Sem Escalão", EscalaoAse.ToUpper())
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Same student and enrolment data as DadosAluno but with no discipline fields and without CEI,
    ''' ComplementoCurricular and ReduzTurma, so one instance describes the enrolment as a whole
    ''' rather than a single discipline of it.
    ''' </summary>
    Public Class DadosAlunoEFA

        Public Property Processo As Integer
        Public Property Aluno As String
        Public Property Turma As String
        Public Property Escola As String
        Public Property PK_Matricula As Integer
        Public Property PK_Aluno As Integer
        Public Property FK_Nivel As Integer
        Public Property DataSituacao As Date
        Public Property Transita As Boolean
        Public Property PK_Turma As Integer
        Public Property PK_Escola As Integer
        Public Property OrdemNaTurma As Integer
        Public Property Genero As String
        Public Property FormacaoAcademicaPai As Integer
        Public Property FormacaoAcademicaMae As Integer
        Public Property DataNascimento As Date
        Public Property FK_AnoTurma As Integer
        Public Property Curriculo As String
        Public Property IDCurriculo As Integer
        Public Property TemComputador As Boolean
        Public Property TemInternet As Boolean
        Public Property EscalaoAse As String
        Public Property ProfissaoMae As Integer
        Public Property ProfissaoPai As Integer
        Public Property IDNacionalidadePai As Integer
        Public Property IDNacionalidadeMae As Integer
        Public Property IDNacionalidade As Integer
        Public Property Mae As String
        Public Property Pai As String
        Public Property IDFregesiaNaturalidade As Integer
        Public Property IDFregesiaResidencia As Integer
        Public Property IDNaturalidade As Integer
        Public Property IDNaturalidadeMae As Integer
        Public Property IDNaturalidadePai As Integer
        Public Property IDEncarregadoEducacao As Integer
        Public Property Residencia As String
        Public Property NIF As Integer
        Public Property DataMatricula As Date
        Public Property PK_SituacaoMatricula As Integer
        Public Property IDCodigoPostal As Integer
        Public Property TipoEnsino As DW.TipoEnsino
        Public Property NEE As Boolean
        Public Property MISI As Boolean
        Public Property PIEF As Boolean
        Public Property PCA As Boolean
        Public Property CP4Mae As String
        Public Property CP3Mae As String
        Public Property CPLocalidadeMae As String
        Public Property CP4Pai As String
        Public Property CP3Pai As String
        Public Property CPLocalidadePai As String
        Public Property UsaTransporte As Boolean
        Public Property EscalaoAbonoFamilia As Integer
        Public Property EnsinoArticulado As Boolean
        Public Property AEC As Boolean

        Public Property Id_SituacaoEmp_Pai As Integer
        Public Property Id_SituacaoEmp_Mae As Integer
        Public Property NElementosAgregado As Integer
        Public Property DataNascimento_Mae As Date
        Public Property DataNascimento_Pai As Date
        Public Property OutroDocIdent As String
        Public Property Id_TipoDocIdent As Int32
        ''' <summary>
        ''' Same blank test as in DadosAluno, so Nothing or whitespace gives "Sem Escalão", but a
        ''' non-blank value is returned unchanged, not upper-cased: "a" stays "a" here, whereas
        ''' DadosAluno returns "A".
        ''' </summary>
        Public ReadOnly Property GetEscalaoAse() As String
            Get
                Return If(Trim(EscalaoAse) = "", "Sem Escalão", EscalaoAse)
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Carries a single grade for one enrolment, discipline and class, with Periodo and PeriodoOrg
    ''' identifying the period it belongs to and Org the period organisation; Modulo and
    ''' ModuloCodigo hold module data as strings. Ordem is an Integer here, whereas Notas stores it
    ''' as a Boolean.
    ''' </summary>
    Public Class NotaDW


        Public Property PK_Matricula As Integer
        Public Property PK_Disciplina As Integer
        Public Property PK_Turma As Integer
        Public Property Fk_GrupoOpcaoDisciplinar As Integer
        Public Property Ordem As Integer
        Public Property IDNivelEnsino As Integer
        ''' <summary>
        ''' The grade is kept as text, and NotaPositiva holds whether it counts as positive as a
        ''' separate flag; nothing here derives one from the other.
        ''' </summary>
        Public Property Nota As String
        Public Property NotaPositiva As Boolean
        Public Property Alinea As String
        Public Property Periodo As DW.PeriodsEnum
        Public Property PeriodoOrg As DW.PeriodsOrgEnum
        Public Property Modulo As String
        Public Property ModuloCodigo As String
        Public Property Org As DW.TipoOrganizacao

    End Class

    ''' <summary>
    ''' Flattens all grades of one enrolment and discipline into one row. Three layouts exist: Nota1
    ''' to Nota3 with Alinea1 to Alinea3, NotaS1 and NotaS2 with their alineas, and NotaT1 to NotaT4
    ''' with their alineas. Each parameterised constructor fills exactly one layout and sets Org to
    ''' match, leaving the other layouts at Nothing or False.
    ''' </summary>
    Public Class Notas
        Public Property PK_Matricula As Integer
        Public Property PK_Disciplina As Integer
        Public Property PK_Turma As Integer
        Public Property Nota1 As String
        Public Property Nota1Positiva As Boolean
        Public Property Nota2 As String
        Public Property Nota2Positiva As Boolean
        Public Property Nota3 As String
        Public Property Nota3Positiva As Boolean
        Public Property NotaExame As String
        Public Property Alinea1 As String
        Public Property Alinea2 As String
        Public Property Alinea3 As String
        Public Property Cif As String
        Public Property Fk_GrupoOpcaoDisciplinar As Integer
        ''' <summary>
        ''' Stored as a Boolean even though every constructor receives an Integer and converts it
        ''' with CBool.
        ''' </summary>
        Public Property Ordem As Boolean
        Public Property IDNivelEnsino As Integer
        Public Property CFD As String
        Public Property NotaS1 As String
        Public Property NotaS1Positiva As Boolean
        Public Property NotaS1Alinea As String
        Public Property NotaS2 As String
        Public Property NotaS2Positiva As Boolean
        Public Property NotaS2Alinea As String
        Public Property NotaT1 As String
        Public Property NotaT1Positiva As Boolean
        Public Property NotaT1Alinea As String
        Public Property NotaT2 As String
        Public Property NotaT2Positiva As Boolean
        Public Property NotaT2Alinea As String
        Public Property NotaT3 As String
        Public Property NotaT3Positiva As Boolean
        Public Property NotaT3Alinea As String
        Public Property NotaT4 As String
        Public Property NotaT4Positiva As Boolean
        Public Property NotaT4Alinea As String
        Public Property Org As DW.TipoOrganizacao

        ''' <summary>
        ''' Leaves every property at its default, including Org, which no assignment sets here;
        ''' callers building a Notas this way must set Org and the matching grade fields themselves.
        ''' </summary>
        Public Sub New()

        End Sub

        ''' <summary>
        ''' Fills the three-grade layout and tags Org as Período. Overload resolution tells this
        ''' constructor from the other two only by argument count (18 here, 15 and 21 there), so a
        ''' positional call must keep the exact order, including idTurma as the last argument even
        ''' though it is assigned first.
        ''' </summary>
        Public Sub New(ByVal pK_Matricula As Integer,
                       ByVal pK_Disciplina As Integer,
                       ByVal nota1 As String,
                       ByVal nota1Positiva As Boolean,
                       ByVal nota2 As String,
                       ByVal nota2Positiva As Boolean,
                       ByVal nota3 As String,
                       ByVal nota3Positiva As Boolean,
                       ByVal notaExame As String,
                       ByVal alinea1 As String,
                       ByVal alinea2 As String,
                       ByVal alinea3 As String,
                       ByVal cif As String,
                       ByVal cfd As String,
                       ByVal idGrupoOpcaoDisciplinar As Integer,
                       ByVal ordem As Integer,
                       ByVal fkNivel As Integer,
                       ByVal idTurma As Integer)
            Me.PK_Turma = idTurma
            Me.PK_Matricula = pK_Matricula
            Me.PK_Disciplina = pK_Disciplina
            Me.Nota1 = nota1
            Me.Nota1Positiva = nota1Positiva
            Me.Nota2 = nota2
            Me.Nota2Positiva = nota2Positiva
            Me.Nota3 = nota3
            Me.Nota3Positiva = nota3Positiva
            Me.NotaExame = notaExame
            Me.Cif = cif
            Me.Fk_GrupoOpcaoDisciplinar = idGrupoOpcaoDisciplinar
            ' CBool maps 0 to False and any non-zero value, such as 1, -1 or 5, to True, so values
            ' other than zero and nonzero cannot be told apart after construction.
            Me.Ordem = CBool(ordem)
            Me.IDNivelEnsino = fkNivel
            Me.CFD = cfd
            Me.Alinea1 = alinea1
            Me.Alinea2 = alinea2
            Me.Alinea3 = alinea3
            ' Marks which grade layout this instance uses; readers should check Org before reading
            ' the Nota1 to Nota3 fields.
            Me.Org = DW.TipoOrganizacao.Período
        End Sub

        ''' <summary>
        ''' Fills the two-semester layout (NotaS1, NotaS2 and their alineas) and tags Org as
        ''' Semestre. With 15 arguments it is chosen over the 18-argument overload, whose leading
        ''' parameters have the same types, so dropping or adding an argument would silently select
        ''' another layout.
        ''' </summary>
        Public Sub New(ByVal pK_Matricula As Integer,
                       ByVal pK_Disciplina As Integer,
                       ByVal notaS1 As String,
                       ByVal notaS1Positiva As Boolean,
                       ByVal notaS2 As String,
                       ByVal notaS2Positiva As Boolean,
                       ByVal notaExame As String,
                       ByVal alineaS1 As String,
                       ByVal alineaS2 As String,
                       ByVal cif As String,
                       ByVal cfd As String,
                       ByVal idGrupoOpcaoDisciplinar As Integer,
                       ByVal ordem As Integer,
                       ByVal fkNivel As Integer,
                       ByVal idTurma As Integer)
            Me.PK_Turma = idTurma
            Me.PK_Matricula = pK_Matricula
            Me.PK_Disciplina = pK_Disciplina
            Me.NotaS1 = notaS1
            Me.NotaS1Positiva = notaS1Positiva
            Me.NotaS2 = notaS2
            Me.NotaS2Positiva = notaS2Positiva
            Me.NotaExame = notaExame
            Me.Cif = cif
            Me.Fk_GrupoOpcaoDisciplinar = idGrupoOpcaoDisciplinar
            ' Same conversion as the other overloads: ordem 0 gives False, anything else gives
            ' True.
            Me.Ordem = CBool(ordem)
            Me.IDNivelEnsino = fkNivel
            Me.CFD = cfd
            Me.NotaS1Alinea = alineaS1
            Me.NotaS2Alinea = alineaS2
            Me.Org = DW.TipoOrganizacao.Semestre
        End Sub

        ''' <summary>
        ''' Fills the four-grade layout and tags Org as Trimestre. The parameters are named nota1 to
        ''' nota4 and alinea1 to alinea4, but they are stored in NotaT1 to NotaT4 and NotaT1Alinea
        ''' to NotaT4Alinea, never in Nota1 to Nota3 or Alinea1 to Alinea3, so readers of a
        ''' Trimestre row must use the T fields.
        ''' </summary>
        Public Sub New(ByVal pK_Matricula As Integer,
                       ByVal pK_Disciplina As Integer,
                       ByVal nota1 As String,
                       ByVal nota1Positiva As Boolean,
                       ByVal nota2 As String,
                       ByVal nota2Positiva As Boolean,
                       ByVal nota3 As String,
                       ByVal nota3Positiva As Boolean,
                       ByVal nota4 As String,
                       ByVal nota4Positiva As Boolean,
                       ByVal notaExame As String,
                       ByVal alinea1 As String,
                       ByVal alinea2 As String,
                       ByVal alinea3 As String,
                       ByVal alinea4 As String,
                       ByVal cif As String,
                       ByVal cfd As String,
                       ByVal idGrupoOpcaoDisciplinar As Integer,
                       ByVal ordem As Integer,
                       ByVal fkNivel As Integer,
                       ByVal idTurma As Integer)
            Me.PK_Turma = idTurma
            Me.PK_Matricula = pK_Matricula
            Me.PK_Disciplina = pK_Disciplina
            Me.NotaT1 = nota1
            Me.NotaT1Positiva = nota1Positiva
            Me.NotaT2 = nota2
            Me.NotaT2Positiva = nota2Positiva
            Me.NotaT3 = nota3
            Me.NotaT3Positiva = nota3Positiva
            Me.NotaT4 = nota4
            Me.NotaT4Positiva = nota4Positiva
            Me.NotaExame = notaExame
            Me.Cif = cif
            Me.Fk_GrupoOpcaoDisciplinar = idGrupoOpcaoDisciplinar
            Me.Ordem = CBool(ordem)
            Me.IDNivelEnsino = fkNivel
            Me.CFD = cfd
            Me.NotaT1Alinea = alinea1
            Me.NotaT2Alinea = alinea2
            Me.NotaT3Alinea = alinea3
            Me.NotaT4Alinea = alinea4
            Me.Org = DW.TipoOrganizacao.Trimestre
        End Sub
    End Class

    ''' <summary>
    ''' Describes one absence of one enrolment in one discipline and class, with its type key and
    ''' date. The start and end times are kept as unparsed strings, and the module fields hold a
    ''' code and a description as text.
    ''' </summary>
    Public Class Faltas
        Public Property Pk_LinhaMatriculaFalta As Integer
        Public Property PK_Matricula As Integer
        Public Property PK_Disciplina As Integer
        Public Property PK_TipoFalta As Integer
        Public Property DataFalta As Date
        Public Property HoraInicio As String
        Public Property HoraTermo As String
        Public Property PK_Turma As Integer
        Public Property ModuloCod As String
        Public Property ModuloDescr As String
    End Class

    ''' <summary>
    ''' Describes one support assignment linking a student, a discipline and a support professor,
    ''' with a Total count and a Grupo label. The student appears both as the PK_Aluno key and as
    ''' NumeroProcesso text.
    ''' </summary>
    Public Class Apoio
        Public Property PK_Apoio As Integer
        Public Property Total As Integer
        Public Property PK_Aluno As Integer
        Public Property PK_Disciplina As Integer
        Public Property Disciplina As String
        Public Property PK_ProfessorApoio As Integer
        Public Property Grupo As String
        Public Property NumeroProcesso As String
        ''' <summary>
        ''' Shared is a Visual Basic keyword, so it is bracketed to be used as a namespace segment
        ''' in this type name.
        ''' </summary>
        Public Property App As MilaLia.Core.[Shared].AppItem
    End Class

    ''' <summary>
    ''' Holds one dated text report for a support assignment, tied to it by PK_Apoio and to the
    ''' student by both key and process number.
    ''' </summary>
    Public Class RelatorioApoio
        Public Property PK_Apoio As Integer
        Public Property Data As Date
        Public Property Relatorio As String
        Public Property PK_Aluno As Integer
        Public Property NumeroProcesso As String
    End Class

    ''' <summary>
    ''' Holds a Total for a discipline, professor and group combination, naming the discipline both
    ''' by key and by text.
    ''' </summary>
    Public Class AulasApoio
        Public Property Total As Integer
        Public Property FK_Disciplina As Integer
        Public Property Disciplina As String
        Public Property Fk_Professor As Integer
        Public Property Grupo As String
    End Class

    ''' <summary>
    ''' Links a student, by process number and key, to a discipline, professor and group; it stores
    ''' no date or count, so each instance only identifies who and where.
    ''' </summary>
    Public Class FaltasAlunoApoio
        Public Property NumeroProcesso As String
        Public Property FK_Aluno As Integer
        Public Property FK_Disciplina As Integer
        Public Property FK_Professor As Integer
        Public Property Grupo As String
    End Class

End Class
