' Plain data-transfer classes carry rows between the data layer and its callers: subjects and
' their grades, subject offers per school year, schedule cells, enrolments, absences, school
' years, areas and evaluations. No class runs queries or validates input. Each constructor copies
' its arguments into backing fields or auto-properties, and the properties read and write them
' with no checks, so keeping values consistent is the caller's job. The only computed member is
' DTODisciplinaOferta.Key, which joins three integers into one composite string. Two of the
' classes have a parameterless constructor and can be filled through setters; the others need
' every value at creation.
Namespace DALDTOs
''' <summary>
''' DTO para disciplinas de 10ano lidas do Galmelio
''' </summary>
Public Class DTODisciplinaAlunoPossui
    ''' <summary>
    ''' The backing fields are private, so the public property names are what callers use, and some
    ''' differ from the field names: the Pk_Disciplina property reads and writes _IdDisciplina, and
    ''' NomeExtenso reads and writes _nomeDisciplina.
    ''' </summary>
    Private _IdDisciplina As Integer
    Private _nomeDisciplina As String
    Private _pkMatrizCurricular As Integer
    Private _fkGrupoOpcaoDisciplinar As Integer
    Private _fkTipoDisciplina As Integer
    Private _AnoEscolarMatriculaDisciplina As Integer
    ''' <summary>
    ''' Grades for years 10, 11 and 12 are kept as strings rather than numbers, so a blank or
    ''' non-numeric grade can be stored unchanged. Callers must parse these values before any
    ''' comparison or arithmetic.
    ''' </summary>
    Private _Nota10 As String
    Private _Nota11 As String
    Private _Nota12 As String

    Public Property Pk_Disciplina As Integer
        Get
            Return _IdDisciplina
        End Get
        Set(ByVal value As Integer)
            _IdDisciplina = value
        End Set
    End Property

    Public Property NomeExtenso As String
        Get
            Return _nomeDisciplina
        End Get
        Set(ByVal value As String)
            _nomeDisciplina = value
        End Set
    End Property

    Public Property pkMatrizCurricular As Integer
        Get
            Return _pkMatrizCurricular
        End Get
        Set(ByVal value As Integer)
            _pkMatrizCurricular = value
        End Set
    End Property

    Public Property fkGrupoOpcaoDisciplinar As Integer
        Get
            Return _fkGrupoOpcaoDisciplinar
        End Get
        Set(ByVal value As Integer)
            _fkGrupoOpcaoDisciplinar = value
        End Set
    End Property

    Public Property fkTipoDisciplina As Integer
        Get
            Return _fkTipoDisciplina
        End Get
        Set(ByVal value As Integer)
            _fkTipoDisciplina = value
        End Set
    End Property

    Public Property AnoEscolarMatriculaDisciplina As Integer
        Get
            Return _AnoEscolarMatriculaDisciplina
        End Get
        Set(ByVal value As Integer)
            _AnoEscolarMatriculaDisciplina = value
        End Set
    End Property

    Public Property Nota10 As String
        Get
            Return _Nota10
        End Get
        Set(ByVal value As String)
            _Nota10 = value
        End Set
    End Property

    Public Property Nota11 As String
        Get
            Return _Nota11
        End Get
        Set(ByVal value As String)
            _Nota11 = value
        End Set
    End Property

    Public Property Nota12 As String
        Get
            Return _Nota12
        End Get
        Set(ByVal value As String)
            _Nota12 = value
        End Set
    End Property

    ''' <summary>
    ''' Every value is assigned by position. Four consecutive Integer parameters (matrix, option
    ''' group, type, year) and three String grades follow one another, so swapping two of them still
    ''' compiles and silently stores the values in the wrong fields.
    ''' </summary>
    Public Sub New(iddisciplina As Integer, nomedisciplina As String, pkMatrizCurricular As Integer, fkGrupoOpcaoDiscplinar As Integer, fkTipoDisciplina As Integer, anoEscolarMatriculaDisciplina As Integer, nota10 As String, nota11 As String, nota12 As String)
        _IdDisciplina = iddisciplina
        _nomeDisciplina = nomedisciplina
        _pkMatrizCurricular = pkMatrizCurricular
        _fkGrupoOpcaoDisciplinar = fkGrupoOpcaoDiscplinar
        _fkTipoDisciplina = fkTipoDisciplina
        _AnoEscolarMatriculaDisciplina = anoEscolarMatriculaDisciplina
        _Nota10 = nota10
        _Nota11 = nota11
        _Nota12 = nota12
    End Sub
End Class

''' <summary>
''' One subject offer, identified by the combination of subject, option group and type that Key
''' exposes as a single string.
''' </summary>
Public Class DTODisciplinaOferta

    Private _Fk_Disciplina As Integer

    Public Property Fk_Disciplina() As Integer
        Get
            Return _Fk_Disciplina
        End Get
        Set(ByVal value As Integer)
            _Fk_Disciplina = value
        End Set
    End Property

    Private _Fk_GrupoOpcaoDisciplinar As Integer
    Public Property Fk_GrupoOpcaoDisciplinar() As Integer
        Get
            Return _Fk_GrupoOpcaoDisciplinar
        End Get
        Set(ByVal value As Integer)
            _Fk_GrupoOpcaoDisciplinar = value
        End Set
    End Property

    Private _Tipo As Integer
    Public Property Tipo() As Integer
        Get
            Return _Tipo
        End Get
        Set(ByVal value As Integer)
            _Tipo = value
        End Set
    End Property

    Private _Nome As String

    Public Property Nome() As String
        Get
            Return _Nome
        End Get
        Set(ByVal value As String)
            _Nome = value
        End Set
    End Property

    ''' <summary>
    ''' Only stored and returned; nothing in this class reads the flag.
    ''' </summary>
    Private _Estrangeiro As Boolean

    Public Property Estrangeiro() As Boolean
        Get
            Return _Estrangeiro
        End Get
        Set(ByVal value As Boolean)
            _Estrangeiro = value
        End Set
    End Property

    ''' <summary>
    ''' Built again on every read from the three integer fields, joined with "#". For example,
    ''' subject 12, group 3 and type 1 give "12#3#1". The separator keeps subject 1 with group 23
    ''' ("1#23#…") distinct from subject 12 with group 3 ("12#3#…"). Because the value depends on
    ''' mutable properties, changing any of them after Key has been used as a dictionary or set key
    ''' makes the stored key stale.
    ''' </summary>
    Public ReadOnly Property Key() As String
        Get
            Return _Fk_Disciplina & "#" & _Fk_GrupoOpcaoDisciplinar & "#" & _Tipo
        End Get
    End Property

    ''' <summary>
    ''' The parameter names differ from the property names only by case, and VB is case-insensitive.
    ''' That is why the body writes the underscore fields directly instead of the properties.
    ''' </summary>
    Public Sub New(ByVal fkDisciplina As Integer, _
                   ByVal fkGrupoOpcaoDisciplinar As Integer, _
                   ByVal tipo As Integer, _
                   ByVal nome As String, _
                   ByVal estrangeiro As Boolean)

        _Fk_Disciplina = fkDisciplina
        _Fk_GrupoOpcaoDisciplinar = fkGrupoOpcaoDisciplinar
        _Tipo = tipo
        _Nome = nome
        _Estrangeiro = estrangeiro

    End Sub

End Class

''' <summary>
''' Subject available in a given secondary course, held only in auto-properties with no backing
''' fields.
''' </summary>
Public Class DTODisciplinasDisponiveisCursoSecundario
    Public Property Fk_Curso As Integer

    Public Property Fk_Disciplina As Integer

    Public Property NomeExtenso As String

    Public Property Fk_GrupoOpcaoDisciplinar As Integer

    Public Property Tipo As Integer

    Public Sub New(ByVal fkCurso As Integer, _
                   ByVal fkDisciplina As Integer, _
                   ByVal nomeExtenso As String, _
                   ByVal fkGrupoOpcaoDisciplinar As Integer, Tipo As Integer)

        ' Me. is required here. The parameters nomeExtenso and Tipo match the properties
        ' NomeExtenso and Tipo case-insensitively, so they shadow them, and without the qualifier
        ' those lines would assign a parameter to itself and leave the property unset.
        Me.Fk_Curso = fkCurso
        Me.Fk_Disciplina = fkDisciplina
        Me.NomeExtenso = nomeExtenso
        Me.Fk_GrupoOpcaoDisciplinar = fkGrupoOpcaoDisciplinar
        Me.Tipo = Tipo
    End Sub

End Class

''' <summary>
''' Subject offer with two independent sets of year flags for years 7 to 9: Uso7Ano to Uso9Ano,
''' backed by fields, and Uso7AnoComp to Uso9AnoComp, held in auto-properties.
''' </summary>
Public Class DTODisciplinasOferta
    Private _PK_DiscOferta As Integer


    Private _Pk_disciplina As Integer
    Private _Disciplina As String
    Private _Uso7ano As Boolean
    Private _Uso8Ano As Boolean
    Private _Uso9Ano As Boolean

    ''' <summary>
    ''' These flags share no storage with Uso7Ano, Uso8Ano and Uso9Ano, so setting one set never
    ''' changes the other.
    ''' </summary>
    Public Property Uso7AnoComp As Boolean

    Public Property Uso8AnoComp As Boolean

    Public Property Uso9AnoComp As Boolean

    Public Property PK_DiscOFerta() As Integer
        Get
            Return _PK_DiscOferta
        End Get
        Set(value As Integer)
            _PK_DiscOferta = value
        End Set
    End Property

    Public Property Pk_Disciplina() As Integer
        Get
            Return _Pk_disciplina
        End Get
        Set(value As Integer)
            _Pk_disciplina = value
        End Set
    End Property

    Public Property Disciplina() As String
        Get
            Return _Disciplina
        End Get
        Set(value As String)
            _Disciplina = value
        End Set
    End Property

    Public Property Uso7Ano() As Boolean
        Get
            Return _Uso7ano
        End Get
        Set(value As Boolean)
            _Uso7ano = value
        End Set
    End Property

    Public Property Uso8Ano() As Boolean
        Get
            Return _Uso8Ano
        End Get
        Set(value As Boolean)
            _Uso8Ano = value
        End Set
    End Property

    Public Property Uso9Ano() As Boolean
        Get
            Return _Uso9Ano
        End Get
        Set(value As Boolean)
            _Uso9Ano = value
        End Set
    End Property

    Public Property DisciplinaEmUso As Boolean

    ''' <summary>
    ''' Leaves integers at 0, Disciplina at Nothing and every flag False, so an instance can be
    ''' built empty and then filled through the property setters.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Each parameter name matches a property name case-insensitively. The body therefore writes
    ''' the first six values into backing fields and uses Me. for the auto-properties. An
    ''' unqualified Uso7AnoComp = Uso7Anocomp would assign the parameter to itself.
    ''' </summary>
    Public Sub New(ByVal Pk_DiscOFerta As Integer, _
                   ByVal Pk_Disciplina As Integer, _
                   ByVal Disciplina As String, _
                   ByVal Uso7Ano As Boolean, _
                   ByVal Uso8Ano As Boolean, _
                   ByVal Uso9Ano As Boolean, _
                   ByVal Uso7Anocomp As Boolean, _
                   ByVal Uso8Anocomp As Boolean, _
                   ByVal Uso9Anocomp As Boolean, _
                   disciplinaEmUso As Boolean)

        _PK_DiscOferta = Pk_DiscOFerta
        _Pk_disciplina = Pk_Disciplina
        _Disciplina = Disciplina
        _Uso7ano = Uso7Ano
        _Uso8Ano = Uso8Ano
        _Uso9Ano = Uso9Ano
        Me.Uso7AnoComp = Uso7Anocomp
        Me.Uso8AnoComp = Uso8Anocomp
        Me.Uso9AnoComp = Uso9Anocomp
        Me.DisciplinaEmUso = disciplinaEmUso

    End Sub

End Class

''' <summary>
''' Secondary-level subject offer for one course, with a usage flag and a separate blocking flag for
''' each of years 10, 11 and 12, plus option group and subject type.
''' </summary>
Public Class DTODisciplinasSecundarioOferta
    Private _PK_DiscSecOferta As Integer


    Private _Pk_disciplina As Integer
    Private _Disciplina As String
    Private _Uso10ano As Boolean
    Private _Uso11Ano As Boolean
    Private _Uso12Ano As Boolean
    Private _FK_Curso As Integer

    ''' <summary>
    ''' The blocking flags are stored separately from the Uso flags of the same year. No code here
    ''' relates them, so any rule linking the two sets lives with the callers.
    ''' </summary>
    Private _Bloq10ano As Boolean
    Private _Bloq11ano As Boolean
    Private _Bloq12ano As Boolean

    Public Property PK_DiscSecOferta() As Integer
        Get
            Return _PK_DiscSecOferta
        End Get
        Set(value As Integer)
            _PK_DiscSecOferta = value
        End Set
    End Property

    Public Property Pk_Disciplina() As Integer
        Get
            Return _Pk_disciplina
        End Get
        Set(value As Integer)
            _Pk_disciplina = value
        End Set
    End Property

    Public Property Disciplina() As String
        Get
            Return _Disciplina
        End Get
        Set(value As String)
            _Disciplina = value
        End Set
    End Property

    Public Property Uso10ano() As Boolean
        Get
            Return _Uso10ano
        End Get
        Set(value As Boolean)
            _Uso10ano = value
        End Set
    End Property

    Public Property Uso11ano() As Boolean
        Get
            Return _Uso11Ano
        End Get
        Set(value As Boolean)
            _Uso11Ano = value
        End Set
    End Property

    Public Property Uso12ano() As Boolean
        Get
            Return _Uso12Ano
        End Get
        Set(value As Boolean)
            _Uso12Ano = value
        End Set
    End Property

    Public Property FK_Curso() As Integer
        Get
            Return _FK_Curso
        End Get
        Set(value As Integer)
            _FK_Curso = value
        End Set
    End Property

    Public Property Bloq10ano() As Boolean
        Get
            Return _Bloq10ano
        End Get
        Set(value As Boolean)
            _Bloq10ano = value
        End Set
    End Property

    Public Property Bloq11ano() As Boolean
        Get
            Return _Bloq11ano
        End Get
        Set(value As Boolean)
            _Bloq11ano = value
        End Set
    End Property

    Public Property Bloq12ano() As Boolean
        Get
            Return _Bloq12ano
        End Get
        Set(value As Boolean)
            _Bloq12ano = value
        End Set
    End Property

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Takes id first and the offer key second, followed by eleven more values. ID and
    ''' PK_DiscSecOferta are two separate stored integers, so passing the same number twice or
    ''' swapping them is not detected.
    ''' </summary>
    Public Sub New(ByVal id As Integer,
                   ByVal Pk_DiscSecOFerta As Integer, _
                   ByVal Pk_Disciplina As Integer, _
                   ByVal Disciplina As String, _
                   ByVal Uso10Ano As Boolean, _
                   ByVal Uso11Ano As Boolean, _
                   ByVal Uso12Ano As Boolean, _
                   ByVal Fk_curso As Integer,
                   ByVal bloq10ano As Boolean, _
                   ByVal bloq11ano As Boolean, _
                   ByVal bloq12ano As Boolean, _
                   fk_grupoopcaodisciplinar As Integer, fk_tipodisciplina As Integer)
        _ID = id
        _PK_DiscSecOferta = Pk_DiscSecOFerta
        _Pk_disciplina = Pk_Disciplina
        _Disciplina = Disciplina
        _Uso10ano = Uso10Ano
        _Uso11Ano = Uso11Ano
        _Uso12Ano = Uso12Ano
        _FK_Curso = Fk_curso
        _Bloq10ano = bloq10ano
        _Bloq11ano = bloq11ano
        _Bloq12ano = bloq12ano
        ' The parameter fk_grupoopcaodisciplinar has the same name as the property, so the value
        ' must go to the underscore field. An unqualified assignment to that name would only
        ' change the parameter.
        _FK_GrupoOpcaoDisciplinar = fk_grupoopcaodisciplinar
        _FK_TipoDisciplina = fk_tipodisciplina
    End Sub

    ''' <summary>
    ''' Declared after the constructor. VB makes class members visible regardless of their order, so
    ''' the constructor above can still assign it.
    ''' </summary>
    Private _FK_GrupoOpcaoDisciplinar As Integer

    Public Property fk_grupoopcaodisciplinar() As Integer
        Get
            Return _FK_GrupoOpcaoDisciplinar
        End Get
        Set(ByVal value As Integer)
            _FK_GrupoOpcaoDisciplinar = value
        End Set
    End Property

    Private _FK_TipoDisciplina As Integer

    Public Property fk_tipodisciplina() As Integer
        Get
            Return _FK_TipoDisciplina
        End Get
        Set(ByVal value As Integer)
            _FK_TipoDisciplina = value
        End Set
    End Property

    Private _ID As Integer

    Public Property ID() As Integer
        Get
            Return _ID
        End Get
        Set(ByVal value As Integer)
            _ID = value
        End Set
    End Property
End Class

''' <summary>
''' One schedule cell's text with its start and end times. Nothing checks that DataInicio comes
''' before DataTermo.
''' </summary>
Public Class DTOHorarioConsulta
    Private _Celula As String
    Private _DataInicio As DateTime
    Private _DataTermo As DateTime

    Public Property Celula() As String
        Get
            Return _Celula
        End Get
        Set(value As String)
            _Celula = value
        End Set
    End Property

    Public Property DataInicio() As DateTime
        Get
            Return _DataInicio
        End Get
        Set(value As DateTime)
            _DataInicio = value
        End Set
    End Property

    Public Property DataTermo() As DateTime
        Get
            Return _DataTermo
        End Get
        Set(value As DateTime)
            _DataTermo = value
        End Set
    End Property

    Public Sub New(celula As String, datainicio As DateTime, datatermo As DateTime)
        _Celula = celula
        _DataInicio = datainicio
        _DataTermo = datatermo
    End Sub
End Class

''' <summary>
''' Enrolment row for one student, with order number, situation and export flag.
''' </summary>
Public Class DTOAlunosMatricula

    Public Property NumOrdem As Integer

    ''' <summary>
    ''' Completion and situation dates are nullable so a missing date is held as Nothing.
    ''' DataNascimento and Data are plain Date values that fall back to the type's default when
    ''' unset.
    ''' </summary>
    Public Property DataConclusao As Nullable(Of Date)
    Public Property Pk_Matricula As Integer
    Public Property Nome As String
    Public Property DataNascimento As Date
    Public Property Processo As Integer
    Public Property Data As Date
    Public Property DataSituacao As Nullable(Of Date)
    Public Property Situacao As Integer

    Public Property ExportarMISI As Boolean

    Public Property idAluno As Integer
    ''' <summary>
    ''' Not set by the constructor, so it stays 0 until a caller assigns it.
    ''' </summary>
    Public Property idEncarregadoEducacao As Integer
    ''' <summary>
    ''' Parameter order differs from property order: NOrdem goes to NumOrdem and id_Aluno goes to
    ''' idAluno. Because several Integer and Date parameters sit next to each other, positional
    ''' calls must follow this exact order.
    ''' </summary>
    Public Sub New(Pk_Matricula As Integer, _
                   Nome As String, _
                   DataNascimento As Date, _
                   Processo As Integer, _
                   Data As Date, _
                   DataSituacao As Nullable(Of Date), _
                   Situacao As Integer, _
                   DataConclusao As Nullable(Of Date), _
                   NOrdem As Integer, _
                   ExportarMISI As Boolean, _
                   id_Aluno As Integer)
        Me.idAluno = id_Aluno
        Me.NumOrdem = NOrdem
        Me.Pk_Matricula = Pk_Matricula
        Me.Nome = Nome
        Me.DataNascimento = DataNascimento
        Me.Processo = Processo
        Me.Data = Data
        Me.DataSituacao = DataSituacao
        Me.Situacao = Situacao
        Me.DataConclusao = DataConclusao
        Me.ExportarMISI = ExportarMISI
    End Sub
End Class
''' <summary>
''' Absence row for one student. Ordem, Terminou and Certificado are not set by the constructor and
''' stay 0 or False until assigned.
''' </summary>
Public Class DTOAlunosSumario
    Public Property Pk_Ausencia As Integer
    Public Property Fk_aluno As Integer
    Public Property Processo As Integer
    Public Property Nome As String
    Public Property Ausencia As String
    Public Property Matriculado As Boolean
    Public Property Justificada As Boolean
    Public Property Ordem As Integer
    Public Property Terminou As Boolean
    Public Property Certificado As Boolean
    Public Property Pk_Matricula As Integer
    ''' <summary>
    ''' The short parameter fj fills Justificada and idMatricula fills Pk_Matricula. The other
    ''' parameters match their properties by name, which is why the body qualifies them with Me.
    ''' </summary>
    Public Sub New(ByVal Pk_Ausencia As Integer, ByVal Fk_Aluno As Integer, ByVal Processo As Integer, _
                   ByVal Nome As String, ByVal Ausencia As String, ByVal matriculado As Boolean, ByVal fj As Boolean, ByVal idMatricula As Integer)
        Me.Pk_Ausencia = Pk_Ausencia
        Me.Fk_aluno = Fk_Aluno
        Me.Processo = Processo
        Me.Nome = Nome
        Me.Ausencia = Ausencia
        Me.Matriculado = matriculado
        Me.Justificada = fj
        Me.Pk_Matricula = idMatricula
    End Sub
End Class
''' <summary>
''' School year as a key plus display text. The year label is kept as a string, so its format is
''' whatever the caller supplies.
''' </summary>
Public Class DTOAnoLectivoEFA
    Private _Pk_AnoLectivo As Integer
    Private _AnoLectivo As String

    Public Property Pk_AnoLectivo As Integer
        Get
            Return _Pk_AnoLectivo
        End Get
        Set(value As Integer)
            _Pk_AnoLectivo = value
        End Set
    End Property

    Public Property AnoLectivo As String
        Get
            Return _AnoLectivo
        End Get
        Set(value As String)
            _AnoLectivo = value
        End Set
    End Property


    ''' <summary>
    ''' A Sub New with no access modifier is Public in a VB class, so callers outside the namespace
    ''' can construct this type.
    ''' </summary>
    Sub New(Pk_AnoLectivo As Integer, AnoLectivo As String)
        _Pk_AnoLectivo = Pk_AnoLectivo
        _AnoLectivo = AnoLectivo
    End Sub
End Class

Public Class DTOArea

    Private _Area As String
    ''' <summary>
    ''' Hours are stored as a string, so callers must convert them before summing or comparing.
    ''' </summary>
    Private _Horas As String

    Public Property Area As String
        Get
            Return _Area
        End Get
        Set(ByVal value As String)
            _Area = value
        End Set
    End Property

    Public Property Horas As String
        Get
            Return _Horas
        End Get
        Set(ByVal value As String)
            _Horas = value
        End Set
    End Property

    Sub New(Area As String, horas As String)
        _Area = Area
        _Horas = horas
    End Sub
End Class

''' <summary>
''' Evaluation record linked to an enrolment, with certification flag, date, descriptive text,
''' process number and student key.
''' </summary>
Public Class DTOAvaliacao

    Public Property Pk_Avaliacao As Integer

    Public Property Fk_Matricula As Integer

    Public Property Nome As String

    Public Property Certificacao As Boolean

    Public Property Data As DateTime

    Public Property AvaliacaoDescritiva As String
    Public Property processo As Integer
    Public Property idAluno As Integer
    Public Property habiliacao As Boolean
    ''' <summary>
    ''' Three parameters are renamed on assignment: numProcesso goes to processo, pkAluno to idAluno
    ''' and fromHabilitacao to habiliacao. Searches by parameter name will not find the property.
    ''' </summary>
    Sub New(ByVal Pk_Avaliacao As Integer, ByVal Fk_Matricula As Integer, ByVal Nome As String, ByVal Certificacao As Boolean, ByVal Data As DateTime, ByVal AvaliacaoDescritiva As String, ByVal numProcesso As Integer, pkAluno As Integer, fromHabilitacao As Boolean)
        Me.habiliacao = fromHabilitacao
        Me.processo = numProcesso
        Me.idAluno = pkAluno
        Me.Pk_Avaliacao = Pk_Avaliacao
        Me.Fk_Matricula = Fk_Matricula
        Me.Nome = Nome
        Me.Certificacao = Certificacao
        Me.Data = Data
        Me.AvaliacaoDescritiva = AvaliacaoDescritiva
    End Sub
End Class

End Namespace
