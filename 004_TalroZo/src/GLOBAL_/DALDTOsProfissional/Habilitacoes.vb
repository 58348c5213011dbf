' Plain data-transfer classes with no persistence logic of their own. DTOModulosSemNotas is a flat
' row of enrolment, class, subject and module keys, with value equality so that duplicate rows
' compare and hash alike. DTOHabilitacao is the root of a three-level tree: its Disciplinas list
' holds DTOHabilitacaoDisciplina items, and each of those holds a Modulos list of
' DTOHabilitacaoDisciplinaModulo. The child lists start empty, so callers can add to them without
' creating them first.
Imports InovarDataClasses
Imports InovarDTOs
Imports SubSonic

Namespace GLOBAL_.DALDTOsProfissional
    ''' <summary>
    ''' Two instances are equal only when all thirteen properties match, so the type works as a
    ''' dictionary key or with Distinct to drop duplicate rows.
    ''' </summary>
    Public Class DTOModulosSemNotas

        Public Property PK_Matricula() As Integer
        Public Property PK_LinhaMatricula() As Integer
        Public Property PK_LinhaMatriculaModulo() As Integer
        Public Property PK_Turma() As Integer
        Public Property FK_Ano() As Integer
        Public Property Turma() As String
        Public Property AnoLectivo() As Integer
        Public Property PK_Disciplina() As Integer
        Public Property Fk_ComponenteFormacao() As Integer
        Public Property Disciplina() As String
        Public Property PK_ModuloCurricular() As Integer
        Public Property Modulo() As String
        Public Property CodigoInterno() As Integer

        Public Overrides Function Equals(obj As Object) As Boolean
            ' Requiring the exact same runtime type keeps Equals symmetric with any subclass. A
            ' Nothing argument returns False before the DirectCast can fail.
            If obj Is Nothing OrElse Not Me.GetType().Equals(obj.GetType()) Then
                Return False
            Else
                Dim p As DTOModulosSemNotas = DirectCast(obj, DTOModulosSemNotas)

                ' AndAlso stops at the first field that differs.
                Return PK_Matricula = p.PK_Matricula AndAlso
                PK_LinhaMatricula = p.PK_LinhaMatricula AndAlso
                PK_LinhaMatriculaModulo = p.PK_LinhaMatriculaModulo AndAlso
                PK_Turma = p.PK_Turma AndAlso
                FK_Ano = p.FK_Ano AndAlso
                Turma = p.Turma AndAlso
                AnoLectivo = p.AnoLectivo AndAlso
                PK_Disciplina = p.PK_Disciplina AndAlso
                Fk_ComponenteFormacao = p.Fk_ComponenteFormacao AndAlso
                Disciplina = p.Disciplina AndAlso
                PK_ModuloCurricular = p.PK_ModuloCurricular AndAlso
                Modulo = p.Modulo AndAlso
                CodigoInterno = p.CodigoInterno

            End If
        End Function

        Public Overrides Function GetHashCode() As Integer
            ' Turma, Disciplina and Modulo hash as empty strings when not set, matching Equals.
            ' Xor ignores which field a value came from, so swapped ids
            ' hash alike; Equals still tells such objects apart.
            Return PK_Matricula Xor
        PK_LinhaMatricula Xor
        PK_LinhaMatriculaModulo Xor
        PK_Turma Xor
        FK_Ano Xor
        If(Turma, "").GetHashCode() Xor
        AnoLectivo Xor
        PK_Disciplina Xor
        Fk_ComponenteFormacao Xor
        If(Disciplina, "").GetHashCode() Xor
        PK_ModuloCurricular Xor
        If(Modulo, "").GetHashCode Xor
        CodigoInterno

        End Function

    End Class

    ''' <summary>
    ''' Grades, dates and book references sit on this object, and the per-subject detail hangs off
    ''' Disciplinas.
    ''' </summary>
    Public Class DTOHabilitacao
        Public Property idHabilitacao As Integer
        Public Property idMatricula As Integer
        Public Property PAP As Double
        Public Property FCT As Double
        Public Property MCD As Double
        Public Property MediaCurso As Double
        ''' <summary>
        ''' Nullable, so a missing date is Nothing rather than a placeholder date.
        ''' </summary>
        Public Property DataCartaCurso As Date?
        Public Property MediaAcessoES As Double
        Public Property TermoLivro As String
        Public Property TermoFolha As String
        ''' <summary>
        ''' Kept as text and parsed on demand by CursoComAnoConclusao.
        ''' </summary>
        Public Property AnoLectivoConclusao As String
        Public Property MCD_DecLei139 As Double
        Public Property MediaCurso_DecLei139 As Double
        Public Property MediaAcessoES_DecLei139 As Double

        ' ---------------------------------------- ' 
        Public Property idAluno As Integer
        Public Property idCurso As Integer
        Public Property Curso As String
        ''' <summary>
        ''' Starts False; no code in this class sets it.
        ''' </summary>
        Public Property isDirty As Boolean = False
        Public Property Disciplinas As New List(Of DTOHabilitacaoDisciplina)

        Public ReadOnly Property CursoComAnoConclusao() As String
            Get
                Dim anolectivo As Integer = 0
                ' The year is appended only when Curso has text and AnoLectivoConclusao parses to
                ' a positive integer. For example, "0", "abc", "" or Nothing all fall through and
                ' return Curso unchanged, which may itself be Nothing.
                If Not String.IsNullOrWhiteSpace(Curso) AndAlso Integer.TryParse(AnoLectivoConclusao, anolectivo) AndAlso anolectivo > 0 Then
                    ' The parsed year is formatted through the ToStringAnoLectivo extension with
                    ' arguments True and 0.
                    Return Curso & " (Ano de conclusão: " & anolectivo.ToStringAnoLectivo(True, 0) & ")"
                Else
                    Return Curso
                End If
            End Get
        End Property
    End Class

    ''' <summary>
    ''' NomeDisciplina and NotaExame default to "", so concatenating them never meets Nothing unless
    ''' a caller assigns it.
    ''' </summary>
    Public Class DTOHabilitacaoDisciplina
        Public Property idHabilitacaoDisciplina As Integer
        Public Property idHabilitacao As Integer
        Public Property idDisciplina As Integer
        Public Property idComponenteFormacao As Integer
        Public Property NomeDisciplina As String = ""
        Public Property NotaExame As String = ""
        Public Property Ordem As Integer
        Public Property RegistoManual As Boolean
        Public Property Media As Double
        Public Property Componente As String
        Public Property Modulos As New List(Of DTOHabilitacaoDisciplinaModulo)

        'Caso a disciplina tenha componente específico associado adiciona-selhe a referencia, separada por um hífen
        Public ReadOnly Property NomeDisciplina_PrettyPrint As String
            Get
                ' For example, NomeDisciplina "Física" with Componente "B" gives "Física - B". A
                ' Componente of Nothing or only spaces gives just "Física".
                Return NomeDisciplina & If(Not String.IsNullOrWhiteSpace(Componente), " - " & Componente, "")
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Leaf of the tree. NotaModulo and Ano default to "", DataNotaModulo defaults to Nothing, and
    ''' Codigo and NotaObs stay Nothing until assigned.
    ''' </summary>
    Public Class DTOHabilitacaoDisciplinaModulo
        Public Property idHabilitacaoDisciplinaModulo As Integer
        Public Property idHabilitacaoDisciplina As Integer
        Public Property idModulo As Integer
        Public Property NomeModulo As String = ""
        Public Property NotaModulo As String = ""
        Public Property DataNotaModulo As Date? = Nothing
        Public Property RegistoManual As Boolean
        Public Property FK_Ano As Integer
        Public Property Ano As String = ""
        Public Property Numero As Integer
        Public Property Codigo As String
        Public Property NotaObs As String

    End Class

End Namespace
