' Plain data holders for report rows and special-education records; apart from two computed sums,
' they only store what callers pass in. DTOQTR1, DTOQTR2 and DTOQTR3 group students into
' categories, and each category is a nested Alunos object of counters; DTOQTR4 and DTOQTR5 hold
' flat integer counts for a year. The special-education classes cover a proposed student, a
' catalogue of factors grouped under a chapter, per-student factor rows with approval flags and a
' difficulty level, and a decision record. Most types can only be built through a long positional
' constructor, so argument order matters. None of them validates, copies or cross-checks its
' inputs.
Namespace DALDTOs
''' <summary>
''' Holds one row of category counts for a year, keyed by PK_Ano with DesignacaoAno as its label.
''' Each category is its own DTOQTR1.Alunos object, so the sexes and the percentages stay separate
''' inside each category.
''' </summary>
Public Class DTOQTR1
    ''' <summary>
    ''' Stays 0, and _DesignacaoAno stays Nothing, when the parameterless constructor is used and
    ''' the setters are not called afterwards.
    ''' </summary>
    Private _PK_Ano As Integer
    Private _DesignacaoAno As String
    ''' <summary>
    ''' Each category field refers to a distinct Alunos object, or to Nothing if the full
    ''' constructor or a setter supplied Nothing.
    ''' </summary>
    Private _Inscritos As Alunos
    Private _Avaliados As Alunos
    Private _NaoAvaliados As Alunos
    Private _Transitam As Alunos
    Private _Reprovam As Alunos
    Private _Transferidos As Alunos
    Private _ExcluidosPorFaltas As Alunos
    Private _AM As Alunos
    
    ''' <summary>
    ''' The argument order is not the field order: alunosAM comes before alunosExcluidoPorFaltas,
    ''' and both come last. Both parameters share a type, so swapping them still compiles. Each
    ''' reference is stored as passed, Nothing included, so the caller and this object share the
    ''' same Alunos instances.
    ''' </summary>
    Public Sub New(pkAno As Integer, designacaoAno As String, alunosInscritos As Alunos, alunosAvaliados As Alunos, alunosNAvaliados As Alunos, alunosTrasitam As Alunos, alunosReprovam As Alunos, alunosTranferidos As Alunos, alunosAM As Alunos, alunosExcluidoPorFaltas As Alunos)
        _PK_Ano = pkAno
        _DesignacaoAno = designacaoAno
        _Inscritos = alunosInscritos
        _Avaliados = alunosAvaliados
        _NaoAvaliados = alunosNAvaliados
        _Transitam = alunosTrasitam
        _Reprovam = alunosReprovam
        _Transferidos = alunosTranferidos
        _AM = alunosAM
        _ExcluidosPorFaltas = alunosExcluidoPorFaltas 
    End Sub
    
    ''' <summary>
    ''' Gives every category its own zeroed Alunos so that callers can add to counters such as
    ''' Inscritos.TotalMasculino without a null check. Because the instances are separate, adding to
    ''' one category leaves the others unchanged.
    ''' </summary>
    Public Sub New()
        
        _Inscritos = new Alunos
        _Avaliados = new Alunos
        _NaoAvaliados = new Alunos
        _Transitam = new Alunos
        _Reprovam = new Alunos
        _Transferidos = new Alunos
        _ExcluidosPorFaltas = new Alunos
        _AM = new Alunos
        
    End Sub
    
    Property DesignacaoAno As String
        Get
            Return _DesignacaoAno
        End Get
        Set(value As String)
            _DesignacaoAno = value
        End Set
    End Property
    Property PK_Ano As Integer
        Get
            Return _PK_Ano
        End Get
        Set(value As Integer)
            _PK_Ano = value
        End Set
    End Property

    ''' <summary>
    ''' Like every category setter below, this replaces the reference outright. Assigning Nothing
    ''' makes the next read of a counter through this property throw NullReferenceException.
    ''' </summary>
    Property ExcluidosPorFaltas As Alunos
        Get
            Return _ExcluidosPorFaltas
        End Get
        Set(value As Alunos)
            _ExcluidosPorFaltas = value
        End Set
    End Property

    Property Reprovam As Alunos
        Get
            Return _Reprovam
        End Get
        Set(value As Alunos)
            _Reprovam = value
        End Set
    End Property

    Property Transitam As Alunos
        Get
            Return _Transitam
        End Get
        Set(value As Alunos)
            _Transitam = value
        End Set
    End Property

    Property Avaliados As Alunos
        Get
            Return _Avaliados
        End Get
        Set(value As Alunos)
            _Avaliados = value
        End Set
    End Property

    Property Inscritos As Alunos
        Get
            Return _Inscritos
        End Get
        Set(value As Alunos)
            _Inscritos = value
        End Set
    End Property

    Property NaoAvaliados As Alunos
        Get
            Return _NaoAvaliados
        End Get
        Set(value As Alunos)
            _NaoAvaliados = value
        End Set
    End Property

    Property Transferidos As Alunos
        Get
            Return _Transferidos
        End Get
        Set(value As Alunos)
            _Transferidos = value
        End Set
    End Property

    Property AM As Alunos
        Get
            Return _AM
        End Get
        Set(value As Alunos)
            _AM = value
        End Set
    End Property
    
    ''' <summary>
    ''' Counter set for one category, split by sex. The raw counts and percentages are public
    ''' fields, and the two read-only properties derive the combined figures from them on each read.
    ''' </summary>
    Public Class Alunos
        Public TotalMasculino As Integer
        Public TotalFeminino As Integer
        ''' <summary>
        ''' The percentage fields are Integer, so they can only hold whole-number percentages.
        ''' </summary>
        Public TotalPercentagemMasculino As Integer
        Public TotalPercentagemFeminino As Integer

        ''' <summary>
        ''' Adds the two Integer counts and then converts the sum to String implicitly. That
        ''' conversion compiles only while Option Strict is off. For example, 12 males and 15
        ''' females give "27". Because the result is text, sorting or comparing Total values orders
        ''' them as strings, so "9" sorts after "27".
        ''' </summary>
        Public ReadOnly Property Total As String
            Get
                Return TotalMasculino + TotalFeminino
            End Get
        End Property

        ''' <summary>
        ''' Sums the two percentages the same way Total does: 48 and 52 give "100". Nothing checks
        ''' that the result is 100 or that it stays within 0 to 100.
        ''' </summary>
        Public ReadOnly Property TotalPercentagem As String
            Get
                Return TotalPercentagemMasculino + TotalPercentagemFeminino
            End Get
        End Property

        ''' <summary>
        ''' Takes the female values before the male ones, which is the reverse of the field order.
        ''' Passing the arguments in field order would silently swap the sexes.
        ''' </summary>
        Public Sub New(totalFeminino As Integer, totalMasculino As Integer, totalPercentagemFeminino As Integer, totalPercentagemMasculino As Integer)
            Me.TotalMasculino = totalMasculino
            Me.TotalFeminino = totalFeminino
            Me.TotalPercentagemMasculino = totalPercentagemMasculino
            Me.TotalPercentagemFeminino = totalPercentagemFeminino
        End Sub
        ''' <summary>
        ''' Leaves all four counters at 0, so Total and TotalPercentagem both read "0" until the
        ''' fields are set.
        ''' </summary>
        Public Sub New()
            
        End Sub

    End Class
End Class

''' <summary>
''' Same category layout as DTOQTR1, but for one class within a year, identified by PK_Turma and
''' DesignacaoTurma. It has only the full constructor, so every instance starts with whatever Alunos
''' references the caller supplies.
''' </summary>
Public Class DTOQTR2
    Private _PK_Ano As Integer
    Private _PK_Turma As Integer
    Private _DesignacaoTurma As String
    Private _DesignacaoAno As String

    ''' <summary>
    ''' Year data comes first and class data second, followed by the eight categories in the same
    ''' order as DTOQTR1. Here too alunosAM comes before alunosExcluidoPorFaltas.
    ''' </summary>
    Public Sub New(pkAno As Integer, designacaoAno As String, pkTurma As Integer, designacaoTurma As String, alunosInscritos As Alunos, alunosAvaliados As Alunos, alunosNAvaliados As Alunos, alunosTrasitam As Alunos, alunosReprovam As Alunos, alunosTranferidos As Alunos, alunosAM As Alunos, alunosExcluidoPorFaltas As Alunos)
        _PK_Ano = pkAno
        _DesignacaoAno = designacaoAno
        _Inscritos = alunosInscritos
        _Avaliados = alunosAvaliados
        _NaoAvaliados = alunosNAvaliados
        _Transitam = alunosTrasitam
        _Reprovam = alunosReprovam
        _Transferidos = alunosTranferidos
        _AM = alunosAM
        _ExcluidosPorFaltas = alunosExcluidoPorFaltas
        _PK_Turma = pkTurma
        _DesignacaoTurma = designacaoTurma
    End Sub

    Property DesignacaoAno As String
        Get
            Return _DesignacaoAno
        End Get
        Set(value As String)
            _DesignacaoAno = value
        End Set
    End Property

    Property DesignacaoTurma As String
        Get
            Return _DesignacaoTurma
        End Get
        Set(value As String)
            _DesignacaoTurma = value
        End Set
    End Property
    Property PK_Ano As Integer
        Get
            Return _PK_Ano
        End Get
        Set(value As Integer)
            _PK_Ano = value
        End Set
    End Property

    Property PK_Turma As Integer
        Get
            Return _PK_Turma
        End Get
        Set(value As Integer)
            _PK_Turma = value
        End Set
    End Property
    
    Property ExcluidosPorFaltas As Alunos
        Get
            Return _ExcluidosPorFaltas
        End Get
        Set(value As Alunos)
            _ExcluidosPorFaltas = value
        End Set
    End Property

    Property Reprovam As Alunos
        Get
            Return _Reprovam
        End Get
        Set(value As Alunos)
            _Reprovam = value
        End Set
    End Property

    Property Transitam As Alunos
        Get
            Return _Transitam
        End Get
        Set(value As Alunos)
            _Transitam = value
        End Set
    End Property

    Property Avaliados As Alunos
        Get
            Return _Avaliados
        End Get
        Set(value As Alunos)
            _Avaliados = value
        End Set
    End Property

    Property Inscritos As Alunos
        Get
            Return _Inscritos
        End Get
        Set(value As Alunos)
            _Inscritos = value
        End Set
    End Property

    Property NaoAvaliados As Alunos
        Get
            Return _NaoAvaliados
        End Get
        Set(value As Alunos)
            _NaoAvaliados = value
        End Set
    End Property

    Property Transferidos As Alunos
        Get
            Return _Transferidos
        End Get
        Set(value As Alunos)
            _Transferidos = value
        End Set
    End Property

    Property AM As Alunos
        Get
            Return _AM
        End Get
        Set(value As Alunos)
            _AM = value
        End Set
    End Property

    ''' <summary>
    ''' These are declared after the properties, which Visual Basic allows. They hold
    ''' DTOQTR2.Alunos, a type separate from DTOQTR1.Alunos, so an object of one cannot be assigned
    ''' to the other.
    ''' </summary>
    Private _Inscritos As Alunos
    Private _Avaliados As Alunos
    Private _NaoAvaliados As Alunos
    Private _Transitam As Alunos
    Private _Reprovam As Alunos
    Private _Transferidos As Alunos
    Private _ExcluidosPorFaltas As Alunos
    Private _AM As Alunos

    ''' <summary>
    ''' Matches DTOQTR1.Alunos member for member. It has no parameterless constructor, so each
    ''' instance needs all four values up front.
    ''' </summary>
    Public Class Alunos
        Public TotalMasculino As Integer
        Public TotalFeminino As Integer
        Public TotalPercentagemMasculino As Integer
        Public TotalPercentagemFeminino As Integer

        ''' <summary>
        ''' Integer sum converted to String, for example 3 + 4 gives "7". The caveats about Option
        ''' Strict and string ordering from DTOQTR1.Alunos.Total apply here as well.
        ''' </summary>
        Public ReadOnly Property Total As String
            Get
                Return TotalMasculino + TotalFeminino
            End Get
        End Property

        Public ReadOnly Property TotalPercentagem As String
            Get
                Return TotalPercentagemMasculino + TotalPercentagemFeminino
            End Get
        End Property

        ''' <summary>
        ''' Female values come first, as in DTOQTR1.Alunos, even though the fields declare male
        ''' first.
        ''' </summary>
        Public Sub New(totalFeminino As Integer, totalMasculino As Integer, totalPercentagemFeminino As Integer, totalPercentagemMasculino As Integer)
            Me.TotalMasculino = totalMasculino
            Me.TotalFeminino = totalFeminino
            Me.TotalPercentagemMasculino = totalPercentagemMasculino
            Me.TotalPercentagemFeminino = totalPercentagemFeminino
        End Sub
    End Class
End Class

''' <summary>
''' One row per year and age, with a separate Alunos counter set for each sex. Unlike the other
''' report classes, the split by sex is done here with two objects rather than inside the counter
''' class.
''' </summary>
Public Class DTOQTR3
    Private _Masculinos As Alunos
    Private _Femininos As Alunos
    Private _PK_Ano As Integer
    ''' <summary>
    ''' The age is kept both as an Integer and as display text. Both are set independently, and
    ''' nothing checks that they agree.
    ''' </summary>
    Private _Idade As Integer
    Private _IdadeString As String
    Private _DesignacaoAno As String

    ''' <summary>
    ''' The parameter names do not match the properties: IdAno fills PK_Ano, Ano fills DesignacaoAno
    ''' and idIdade fills Idade. DesignacaoAno is assigned through its property, whose setter only
    ''' stores the value, so the result is the same as setting the field directly.
    ''' </summary>
    Public Sub New(IdAno As Integer, Ano As String, idIdade As Integer, idadeString As String, masculinos As Alunos, femininos As Alunos)
        Me._Masculinos = masculinos
        Me._Femininos = femininos
        Me._PK_Ano = IdAno
        Me._Idade = idIdade
        Me._IdadeString = idadeString
        Me.DesignacaoAno = Ano

    End Sub
    Property DesignacaoAno As String
        Get
            Return _DesignacaoAno
        End Get
        Set(value As String)
            _DesignacaoAno = value
        End Set
    End Property

    Property IdadeString As String
        Get
            Return _IdadeString
        End Get
        Set(value As String)
            _IdadeString = value
        End Set
    End Property


    Property Idade As Integer
        Get
            Return _Idade
        End Get
        Set(value As Integer)
            _Idade = value
        End Set
    End Property

    Property PK_Ano As Integer
        Get
            Return _PK_Ano
        End Get
        Set(value As Integer)
            _PK_Ano = value

        End Set
    End Property

    Property Masculinos As Alunos
        Get
            Return _Masculinos
        End Get
        Set(value As Alunos)
            _Masculinos = value
        End Set
    End Property

    Property Femininos As Alunos
        Get
            Return _Femininos
        End Get
        Set(value As Alunos)
            _Femininos = value
        End Set
    End Property

    ''' <summary>
    ''' Eleven independent counters. None is derived from the others, so any total fields hold only
    ''' what the caller passes in.
    ''' </summary>
    Public Class Alunos
        Public UmaOuMaisMatricula As Integer
        Public DuasOuMaisMatricula As Integer
        Public TotalIncritosMatricula As Integer
        Public NEE As Integer
        Public Progride As Integer
        Public EF As Integer
        Public DesistemciaExclusao As Integer
        Public Abandono As Integer
        Public Transferidos As Integer
        Public TotalIncritos As Integer
        Public TotalRepetentes As Integer

        ''' <summary>
        ''' The parameters are positional and every one is Integer, so the order is the only guard.
        ''' The less obvious pairings are exFaltas to EF, desistencias to DesistemciaExclusao, total
        ''' to TotalIncritos, totalInscritosMatri to TotalIncritosMatricula and totalRetidos to
        ''' TotalRepetentes.
        ''' </summary>
        Public Sub New(umaOuMaisMatri As Integer, duasOuMaisMatri As Integer, totalInscritosMatri As Integer, nees As Integer, progr As Integer, exFaltas As Integer, desistencias As Integer, abandonos As Integer, transf As Integer, total As Integer, totalRetidos As Integer)
            UmaOuMaisMatricula = umaOuMaisMatri
            DuasOuMaisMatricula = duasOuMaisMatri
            TotalIncritosMatricula = totalInscritosMatri
            NEE = nees
            Progride = progr
            EF = exFaltas
            DesistemciaExclusao = desistencias
            Abandono = abandonos
            Transferidos = transf
            TotalIncritos = total
            TotalRepetentes = totalRetidos
        End Sub
    End Class
End Class

''' <summary>
''' Flat integer counts for one year, held in auto-implemented properties. Nothing is computed from
''' them.
''' </summary>
Public Class DTOQTR4
    Public Property DesignacaoAno As String
    Public Property PK_Ano As Integer
    ''' <summary>
    ''' The four ZeroNegativas to TresOuMaisNegativas counters are stored separately. Nothing checks
    ''' that they add up to any other figure.
    ''' </summary>
    Public Property ZeroNegativas As Integer
    Public Property UmaNegativa As Integer
    Public Property DuasNegativas As Integer
    Public Property TresOuMaisNegativas As Integer
    Public Property NegativaPortugues As Integer
    Public Property NegativaPortuguesExame As Integer
    Public Property NegativaMatematica As Integer
    Public Property NegativaMatematicaExame As Integer
    Public Property NegativaPortuguesEMatematica As Integer
    Public Property NegativaPortuguesEMatematicaExame As Integer

    ''' <summary>
    ''' The argument order differs from the property order. DesignacaoDoAno is the sixth argument,
    ''' after the four counts. The three plain subject counts come next, and the three Exame counts
    ''' come last, in the order Portugues, Matematica, both. Since all of these except the label are
    ''' Integer, a misplaced argument compiles silently.
    ''' </summary>
    Public Sub New(pkAno As Integer, zeroNeg As Integer, umaNeg As Integer, duasNeg As Integer, tresOuMaisNeg As Integer, designacaoDoAno As String, negativaPortugues As Integer, negativaMatematica As Integer, negativaPortuguesEMatematica As Integer, negaPortExame As Integer, negaMatExame As Integer, negaMatPortExame As Integer)
        PK_Ano = pkAno
        ZeroNegativas = zeroNeg
        UmaNegativa = umaNeg
        DuasNegativas = duasNeg
        TresOuMaisNegativas = tresOuMaisNeg
        DesignacaoAno = designacaoDoAno
        Me.NegativaPortugues = negativaPortugues
        NegativaPortuguesExame = negaPortExame
        NegativaMatematicaExame = negaMatExame
        Me.NegativaMatematica = negativaMatematica
        Me.NegativaPortuguesEMatematica = negativaPortuguesEMatematica
        NegativaPortuguesEMatematicaExame = negaMatPortExame
    End Sub

End Class


''' <summary>
''' Repetition counts for one year, split into four buckets. The buckets are stored as given, with
''' no check on their sum.
''' </summary>
Public Class DTOQTR5
    Private _PK_Ano As Integer
    Private _DesignacaoAno As String
    Private _ZeroRepetencias As Integer
    Private _UmaRepetencia As Integer
    Private _DuasRepetencias As Integer
    Private _TresOuMaisRepetencias As Integer

    Property DesignacaoAno As String
        Get
            Return _DesignacaoAno
        End Get
        Set(value As String)
            _DesignacaoAno = value
        End Set
    End Property

    Property PK_Ano As Integer
        Get
            Return _PK_Ano
        End Get
        Set(value As Integer)
            _PK_Ano = value
        End Set
    End Property

    Property ZeroRepetencias As Integer
        Get
            Return _ZeroRepetencias
        End Get
        Set(value As Integer)
            _ZeroRepetencias = value
        End Set
    End Property

    Property UmaRepetencia As Integer
        Get
            Return _UmaRepetencia
        End Get
        Set(value As Integer)
            _UmaRepetencia = value
        End Set
    End Property

    Property DuasRepetencias As Integer
        Get
            Return _DuasRepetencias
        End Get
        Set(value As Integer)
            _DuasRepetencias = value
        End Set
    End Property

    Property TresOuMaisRepetencias As Integer
        Get
            Return _TresOuMaisRepetencias
        End Get
        Set(value As Integer)
            _TresOuMaisRepetencias = value
        End Set
    End Property

    ''' <summary>
    ''' The label comes last here, after the four counts, unlike DTOQTR1, which takes it second.
    ''' </summary>
    Public Sub New(pkAno As Integer, zeroRep As Integer, umaRep As Integer, duasRep As Integer, tresOuMaisRep As Integer, designacaoDoAno As String)
        _PK_Ano = pkAno
        _ZeroRepetencias = zeroRep
        _UmaRepetencia = umaRep
        _DuasRepetencias = duasRep
        _TresOuMaisRepetencias = tresOuMaisRep
        _DesignacaoAno = designacaoDoAno
    End Sub
End Class

''' <summary>
''' One student proposed under a process identified by idProcessoEE. It carries names for display
''' together with the ids of the student and the class.
''' </summary>
Public Class DtoAlunoPropostoParaEnsinoEspecial
    Private _idProcessoEE As Integer
    Private _idAluno As Integer
    Private _nomeAluno As String
    Private _nomeTurma As String
    Private _nomeAno As String
    ''' <summary>
    ''' The start date is kept as a String, so it is neither parsed nor validated and keeps whatever
    ''' format the caller used.
    ''' </summary>
    Private _dataInicio As String

    ''' <summary>
    ''' Three separate free-text observation fields, kept independently of each other.
    ''' </summary>
    Private _observacoesAP As String
    Private _observacoesFC As String
    Private _observacoesFA As String

    Private _idTurma As Integer

    Public Property idProcessoEE As Integer
        Get
            Return _idProcessoEE
        End Get
        Set(value As Integer)
            _idProcessoEE = value
        End Set
    End Property

    Public Property idAluno As Integer
        Get
            Return _idAluno
        End Get
        Set(value As Integer)
            _idAluno = value
        End Set
    End Property

    Public Property nomeAluno As String
        Get
            Return _nomeAluno
        End Get
        Set(value As String)
            _nomeAluno = value
        End Set
    End Property

    Public Property idTurma As Integer
        Get
            Return _idTurma
        End Get
        Set(value As Integer)
            _idTurma = value
        End Set
    End Property

    Public Property nomeTurma As String
        Get
            Return _nomeTurma
        End Get
        Set(value As String)
            _nomeTurma = value
        End Set
    End Property

    Public Property nomeAno As String
        Get
            Return _nomeAno
        End Get
        Set(value As String)
            _nomeAno = value
        End Set
    End Property

    Public Property dataInicio As String
        Get
            Return _dataInicio
        End Get
        Set(value As String)
            _dataInicio = value
        End Set
    End Property

    Public Property observacoesFC As String
        Get
            Return _observacoesFC
        End Get
        Set(value As String)
            _observacoesFC = value
        End Set
    End Property

    Public Property observacoesFA As String
        Get
            Return _observacoesFA
        End Get
        Set(value As String)
            _observacoesFA = value
        End Set
    End Property

    Public Property observacoesAP As String
        Get
            Return _observacoesAP
        End Get
        Set(value As String)
            _observacoesAP = value
        End Set
    End Property

    ''' <summary>
    ''' The observations are taken in the order AP, FA, FC, and each one lands in the field of the
    ''' same name. All three are String, so swapping arguments compiles silently. idTurma is the
    ''' last argument even though it is declared apart from the other ids.
    ''' </summary>
    Sub New(idProcessoEE As Integer, idAluno As Integer, nomeAluno As String, nomeTurma As String, nomeAno As String, dataInicio As String, observacoesAP As String, observacoesFA As String, observacoesFC As String, idTurma As Integer)
        _idProcessoEE = idProcessoEE
        _idAluno = idAluno
        _nomeAluno = nomeAluno
        _nomeTurma = nomeTurma
        _nomeAno = nomeAno
        _dataInicio = dataInicio
        _observacoesAP = observacoesAP
        _observacoesFC = observacoesFC
        _observacoesFA = observacoesFA
        _idTurma = idTurma
    End Sub


End Class

''' <summary>
''' Groups one chapter, described by tipoFactor, capitulo and descricaoCapitulo, with the list of
''' DtoFactoresEnsinoEspecial rows in funcoes. Each row repeats the chapter data on its own.
''' </summary>
Public Class DtoCapitulosFactoresEnsinoEspecial

    Private _idFactoresNee As Integer
    Private _tipoFactor As String
    Private _capitulo As String
    Private _descricaoCapitulo As String
    ''' <summary>
    ''' Holds a reference to the caller's list, not a copy.
    ''' </summary>
    Private _funcoes As List(Of DtoFactoresEnsinoEspecial)

    Public Property funcoes As List(Of DtoFactoresEnsinoEspecial)
        Get
            Return _funcoes
        End Get
        Set(value As List(Of DtoFactoresEnsinoEspecial))
            _funcoes = value
        End Set
    End Property

    Public Property tipoFactor As String
        Get
            Return _tipoFactor
        End Get
        Set(value As String)
            _tipoFactor = value
        End Set
    End Property

    Public Property capitulo As String
        Get
            Return _capitulo
        End Get
        Set(value As String)
            _capitulo = value
        End Set
    End Property

    Public Property descricaoCapitulo As String
        Get
            Return _descricaoCapitulo
        End Get
        Set(value As String)
            _descricaoCapitulo = value
        End Set
    End Property

    ''' <summary>
    ''' Stores the list reference as passed. Items the caller later adds to or removes from that
    ''' list show up through funcoes, and a Nothing list is accepted, so readers must check for it.
    ''' </summary>
    Sub New(tipoFactor As String, capitulo As String, descricaoCapitulo As String, funcoes As List(Of DtoFactoresEnsinoEspecial))
        _tipoFactor = tipoFactor
        _capitulo = capitulo
        _descricaoCapitulo = descricaoCapitulo
        _funcoes = funcoes
    End Sub


End Class

''' <summary>
''' Records a decision: seven need-area flags, an overall confirmation flag, the reasons as text and
''' the confirmation date as text.
''' </summary>
Public Class DtoDecisaoEnsinoEspecial

    Private _temNecessidadesVisao As Boolean
    Private _temNecessidadesAudicao As Boolean
    Private _temNecessidadesMotora As Boolean
    Private _temNecessidadesCognitiva As Boolean
    Private _temNecessidadesEmocionalPersonalidade As Boolean
    Private _temNecessidadesSaude As Boolean
    Private _temNecessidadesComunicacional As Boolean
    ''' <summary>
    ''' Stored independently of the seven area flags. Nothing forces it to be True when a flag is
    ''' set, or any flag to be set when it is True.
    ''' </summary>
    Private _necessidadeConfirmada As Boolean
    Private _razoesNecessidade As String
    ''' <summary>
    ''' Kept as a String, so it is not parsed and its format is whatever the caller supplied.
    ''' </summary>
    Private _dataNecessidadeConfirmada As String

    Public Property dataNecessidadeConfirmada As String
        Get
            Return _dataNecessidadeConfirmada
        End Get
        Set(ByVal value As String)
            _dataNecessidadeConfirmada = value
        End Set
    End Property

    Public Property razoesNecessidade As String
        Get
            Return _razoesNecessidade
        End Get
        Set(ByVal value As String)
            _razoesNecessidade = value
        End Set
    End Property

    Public Property necessidadeConfirmada As Boolean
        Get
            Return _necessidadeConfirmada
        End Get
        Set(ByVal value As Boolean)
            _necessidadeConfirmada = value
        End Set
    End Property

    Public Property temNecessidadesComunicacional As Boolean
        Get
            Return _temNecessidadesComunicacional
        End Get
        Set(ByVal value As Boolean)
            _temNecessidadesComunicacional = value
        End Set
    End Property

    Public Property temNecessidadesSaude As Boolean
        Get
            Return _temNecessidadesSaude
        End Get
        Set(ByVal value As Boolean)
            _temNecessidadesSaude = value
        End Set
    End Property

    Public Property temNecessidadesEmocionalPersonalidade As Boolean
        Get
            Return _temNecessidadesEmocionalPersonalidade
        End Get
        Set(ByVal value As Boolean)
            _temNecessidadesEmocionalPersonalidade = value
        End Set
    End Property

    Public Property temNecessidadesCognitiva As Boolean
        Get
            Return _temNecessidadesCognitiva
        End Get
        Set(ByVal value As Boolean)
            _temNecessidadesCognitiva = value
        End Set
    End Property

    Public Property temNecessidadesMotora As Boolean
        Get
            Return _temNecessidadesMotora
        End Get
        Set(ByVal value As Boolean)
            _temNecessidadesMotora = value
        End Set
    End Property

    Public Property temNecessidadesAudicao As Boolean
        Get
            Return _temNecessidadesAudicao
        End Get
        Set(ByVal value As Boolean)
            _temNecessidadesAudicao = value
        End Set
    End Property

    Public Property temNecessidadesVisao As Boolean
        Get
            Return _temNecessidadesVisao
        End Get
        Set(ByVal value As Boolean)
            _temNecessidadesVisao = value
        End Set
    End Property

    ''' <summary>
    ''' The parameters follow the field declaration order: the seven area flags, then the
    ''' confirmation, the reasons and the date. Eight of them are Boolean, so a misplaced flag
    ''' compiles silently.
    ''' </summary>
    Public Sub New(temNecessidadesVisao As Boolean, temNecessidadesAudicao As Boolean, temNecessidadesMotora As Boolean, temNecessidadesCognitiva As Boolean, temNecessidadesEmocionalPersonalidade As Boolean, temNecessidadesSaude As Boolean, temNecessidadesComunicacional As Boolean, necessidadeConfirmada As Boolean, razoesNecessidade As String, dataNecessidadeConfirmada As String)
        _temNecessidadesVisao = temNecessidadesVisao
        _temNecessidadesAudicao = temNecessidadesAudicao
        _temNecessidadesMotora = temNecessidadesMotora
        _temNecessidadesCognitiva = temNecessidadesCognitiva
        _temNecessidadesEmocionalPersonalidade = temNecessidadesEmocionalPersonalidade
        _temNecessidadesSaude = temNecessidadesSaude
        _temNecessidadesComunicacional = temNecessidadesComunicacional
        _necessidadeConfirmada = necessidadeConfirmada
        _razoesNecessidade = razoesNecessidade
        _dataNecessidadeConfirmada = dataNecessidadeConfirmada
    End Sub
End Class

''' <summary>
''' One factor entry with its identifier, chapter, sub-chapter, code and description.
''' DtoCapitulosFactoresEnsinoEspecial collects rows of this type in its funcoes list.
''' </summary>
Public Class DtoFactoresEnsinoEspecial

    Private _idFactoresNee As Integer
    Private _tipoFactor As String
    Private _capitulo As String
    Private _descricaoCapitulo As String
    Private _subCapitulo As String
    Private _codigo As String
    Private _descricaoFuncao As String

    Public Property idFactoresNee As Integer
        Get
            Return _idFactoresNee
        End Get
        Set(value As Integer)
            _idFactoresNee = value
        End Set
    End Property

    Public Property tipoFactor As String
        Get
            Return _tipoFactor
        End Get
        Set(value As String)
            _tipoFactor = value
        End Set
    End Property

    Public Property capitulo As String
        Get
            Return _capitulo
        End Get
        Set(value As String)
            _capitulo = value
        End Set
    End Property

    Public Property descricaoCapitulo As String
        Get
            Return _descricaoCapitulo
        End Get
        Set(value As String)
            _descricaoCapitulo = value
        End Set
    End Property

    Public Property codigo As String
        Get
            Return _codigo
        End Get
        Set(value As String)
            _codigo = value
        End Set
    End Property

    Public Property subCapitulo As String
        Get
            Return _subCapitulo
        End Get
        Set(value As String)
            _subCapitulo = value
        End Set
    End Property

    Public Property descricaoFuncao As String
        Get
            Return _descricaoFuncao
        End Get
        Set(value As String)
            _descricaoFuncao = value
        End Set
    End Property

    ''' <summary>
    ''' All parameters after idFactoresNee are String and positional, so subCapitulo, codigo and
    ''' descricaoFuncao must come in exactly that order.
    ''' </summary>
    Sub New(idFactoresNee As Integer, tipoFactor As String, capitulo As String, descricaoCapitulo As String, subCapitulo As String, codigo As String, descricaoFuncao As String)
        _idFactoresNee = idFactoresNee
        _tipoFactor = tipoFactor
        _capitulo = capitulo
        _descricaoCapitulo = descricaoCapitulo
        _subCapitulo = subCapitulo
        _codigo = codigo
        _descricaoFuncao = descricaoFuncao
    End Sub

End Class

''' <summary>
''' The same factor data as DtoFactoresEnsinoEspecial, plus a row identifier, two approval flags and
''' a difficulty level. It is a separate class, not a subclass, so values must be copied across
''' member by member.
''' </summary>
Public Class DtoFactoresEnsinoEspecialPorAlunoTipo

    ''' <summary>
    ''' Two separate Integer identifiers. The constructor takes idLinhaFactoresNEE first and
    ''' idFactoresNee second, and swapping them compiles silently.
    ''' </summary>
    Private _idLinhaFactoresNEE As Integer
    Private _idFactoresNee As Integer
    Private _tipoFactor As String
    Private _capitulo As String
    Private _descricaoCapitulo As String
    Private _subCapitulo As String
    Private _codigo As String
    Private _descricaoFuncao As String

    ''' <summary>
    ''' The two approval flags are independent, so any of the four True/False combinations can be
    ''' stored.
    ''' </summary>
    Private _aprovadoDirectorTurma As Boolean
    Private _aprovadoDocente As Boolean
    ''' <summary>
    ''' A plain Integer with no range check, so zero, negative and large values are all kept as
    ''' given.
    ''' </summary>
    Private _nivelDificuldade As Integer


    Public Property idLinhaFactoresNEE As Integer
        Get
            Return _idLinhaFactoresNEE
        End Get
        Set(value As Integer)
            _idLinhaFactoresNEE = value
        End Set
    End Property

    Public Property idFactoresNee As Integer
        Get
            Return _idFactoresNee
        End Get
        Set(value As Integer)
            _idFactoresNee = value
        End Set
    End Property

    Public Property tipoFactor As String
        Get
            Return _tipoFactor
        End Get
        Set(value As String)
            _tipoFactor = value
        End Set
    End Property

    Public Property capitulo As String
        Get
            Return _capitulo
        End Get
        Set(value As String)
            _capitulo = value
        End Set
    End Property

    Public Property descricaoCapitulo As String
        Get
            Return _descricaoCapitulo
        End Get
        Set(value As String)
            _descricaoCapitulo = value
        End Set
    End Property

    Public Property codigo As String
        Get
            Return _codigo
        End Get
        Set(value As String)
            _codigo = value
        End Set
    End Property

    Public Property subCapitulo As String
        Get
            Return _subCapitulo
        End Get
        Set(value As String)
            _subCapitulo = value
        End Set
    End Property

    Public Property descricaoFuncao As String
        Get
            Return _descricaoFuncao
        End Get
        Set(value As String)
            _descricaoFuncao = value
        End Set
    End Property

    Public Property aprovadoDirectorTurma As Boolean
        Get
            Return _aprovadoDirectorTurma
        End Get
        Set(value As Boolean)
            _aprovadoDirectorTurma = value
        End Set
    End Property

    Public Property aprovadoDocente As Boolean
        Get
            Return _aprovadoDocente
        End Get
        Set(value As Boolean)
            _aprovadoDocente = value
        End Set
    End Property

    Public Property nivelDificuldade As Integer
        Get
            Return _nivelDificuldade
        End Get
        Set(value As Integer)
            _nivelDificuldade = value
        End Set
    End Property

    ''' <summary>
    ''' The two ids come first, then the six factor fields in the same order as
    ''' DtoFactoresEnsinoEspecial, then aprovadoDirectorTurma, aprovadoDocente and nivelDificuldade.
    ''' The two Boolean flags are next to each other, so swapping them goes unnoticed.
    ''' </summary>
    Sub New(idLinhaFactoresNEE As Integer, idFactoresNee As Integer, tipoFactor As String, capitulo As String, descricaoCapitulo As String, subCapitulo As String, codigo As String, descricaoFuncao As String, aprovadoDirectorTurma As Boolean, aprovadoDocente As Boolean, nivelDificuldade As Integer)
        _idLinhaFactoresNEE = idLinhaFactoresNEE
        _idFactoresNee = idFactoresNee
        _tipoFactor = tipoFactor
        _capitulo = capitulo
        _descricaoCapitulo = descricaoCapitulo
        _subCapitulo = subCapitulo
        _codigo = codigo
        _descricaoFuncao = descricaoFuncao
        _aprovadoDirectorTurma = aprovadoDirectorTurma
        _aprovadoDocente = aprovadoDocente
        _nivelDificuldade = nivelDificuldade
    End Sub

End Class


End Namespace
