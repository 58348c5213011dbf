Namespace DALDTOs
''' <summary>
''' Course row with its teaching level copied in. AnoLectivoInicio and AnoLectivoFim bound the
''' school years in which CheckIfCursoIsActivated treats the course as active, and AnoLectivoFim 0
''' means no end.
''' </summary>
Public Class DTOCursos

    ''' <summary>
    ''' SetAttributes and the full constructor both fill this key from an argument named fkCurso, so
    ''' callers pass the course's own key there.
    ''' </summary>
    Public Property Pk_Curso As Integer
    Public Property Nome As String
    Public Property Abreviatura As String
    Public Property DecretoLei As String

    ''' <summary>
    ''' SetAttributes overwrites NivelEnsinoAbrev and NivelEnsino but leaves this key alone, so the
    ''' copied level names can change while the key stays the same.
    ''' </summary>
    Public Property Fk_NivelEnsino As Integer
    Public Property NivelEnsinoAbrev As String
    Public Property NivelEnsino As String
    Public Property CursoOficial As Boolean
    Public Property SaidaProfissional As String
    Public Property Fk_CEFAreaFormacao As Integer
    Public Property CurriculoAcores As Boolean
    Public Property AnoLectivoInicio As Integer
    Public Property AnoLectivoFim As Integer
    Public Property Fk_ProfessorResponsavel As Integer
    Public Property CodigoMatrizCurso As Integer
    Public Property Modular As Boolean
    Public Property CursoArquivado As Boolean
    Public Property CursoComUC As Boolean

    ''' <summary>
    ''' Sets Pk_Curso from fkCurso and every other field except Fk_NivelEnsino and CursoArquivado,
    ''' which keep their current values.
    ''' </summary>
    Public Sub SetAttributes(fkCurso As Integer, nome As String, abreviatura As String, decretoLei As String,
                              nivelEnsinoAbrev As String, nivelEnsino As String, cursoOficial As Boolean,
                              saidaProfissional As String, fk_CEFAreaFormacao As Integer, modular As Boolean, curriculoAcores As Boolean,
                              anoLectivoInicio As Integer, anoLectivoFim As Integer, fkProfessorResponsavel As Integer,
                              codigoMatrizCurso As Integer, cursoComUC As Boolean)

        ' The assignments run with no checks, so null strings and zero keys are stored exactly as
        ' given.
        Me.Pk_Curso = fkCurso
        Me.Nome = nome
        Me.Abreviatura = abreviatura
        Me.DecretoLei = decretoLei
        Me.NivelEnsinoAbrev = nivelEnsinoAbrev
        Me.NivelEnsino = nivelEnsino
        Me.CursoOficial = cursoOficial
        Me.SaidaProfissional = saidaProfissional
        Me.Fk_CEFAreaFormacao = fk_CEFAreaFormacao
        Me.Modular = modular
        Me.CurriculoAcores = curriculoAcores
        Me.AnoLectivoInicio = anoLectivoInicio
        Me.AnoLectivoFim = anoLectivoFim
        Me.Fk_ProfessorResponsavel = fkProfessorResponsavel
        Me.CodigoMatrizCurso = codigoMatrizCurso
        Me.CursoComUC = cursoComUC

    End Sub

    ''' <summary>
    ''' Leaves every Integer at 0, every String at Nothing and every Boolean at False. If
    ''' SetAttributes is called next, Fk_NivelEnsino stays 0 and CursoArquivado stays False, because
    ''' that method never assigns them.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' The argument order differs from SetAttributes: fk_NivelEnsino comes right after decretoLei,
    ''' and cursoArquivado sits before cursoComUC, so an argument list written for one does not fit
    ''' the other. This is the only shown path that sets all eighteen properties.
    ''' </summary>
    Public Sub New(fkCurso As Integer, nome As String, abreviatura As String, decretoLei As String,
                   fk_NivelEnsino As Integer, nivelEnsinoAbrev As String, nivelEnsino As String,
                   cursoOficial As Boolean, saidaProfissional As String, fk_CEFAreaFormacao As Integer,
                   modular As Boolean, curriculoAcores As Boolean, anoLectivoInicio As Integer, anoLectivoFim As Integer,
                   fkProfessorResponsavel As Integer, codigoMatrizCurso As Integer, cursoArquivado As Boolean, cursoComUC As Boolean)
        Me.Pk_Curso = fkCurso
        Me.Nome = nome
        Me.Abreviatura = abreviatura
        Me.DecretoLei = decretoLei

        Me.Pk_Curso = fkCurso
        Me.Fk_NivelEnsino = fk_NivelEnsino
        Me.NivelEnsinoAbrev = nivelEnsinoAbrev
        Me.NivelEnsino = nivelEnsino
        Me.CursoOficial = cursoOficial
        Me.SaidaProfissional = saidaProfissional
        Me.Fk_CEFAreaFormacao = fk_CEFAreaFormacao
        Me.Modular = modular
        Me.CurriculoAcores = curriculoAcores
        Me.AnoLectivoInicio = anoLectivoInicio
        ' VB names are case-insensitive and the parameter shadows the property, so the right-hand
        ' side here is the anoLectivoFim argument.
        Me.AnoLectivoFim = AnoLectivoFim
        Me.Fk_ProfessorResponsavel = fkProfessorResponsavel
        Me.CodigoMatrizCurso = codigoMatrizCurso
        ' CursoArquivado is assigned only here, so an archived flag is carried in only when the
        ' object is built through this constructor.
        Me.CursoArquivado = cursoArquivado
        Me.CursoComUC = cursoComUC
    End Sub

End Class
End Namespace
