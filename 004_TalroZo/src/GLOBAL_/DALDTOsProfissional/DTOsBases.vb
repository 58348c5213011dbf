' Plain data holders carry grade rows and derived results between layers, with no behaviour beyond
' one type's value equality. LinhaNotaBase is a flat row holding one grade for one student in one
' module of one discipline. AvaliacaoTurmaModulos nests the same data as class, then disciplines,
' then modules, with each module holding its LinhaNotaBase rows. The averaging types carry only
' results, and DTOPeriodosFCT describes dated, ordered periods. No state is shared and no call
' order is required.
Imports InovarDal
Imports MilaLia.Core
Namespace GLOBAL_.DALDTOsProfissional
    Public Class LinhaNotaBase

        Public Property Processo As String
        Public Property IdAluno As Integer
        Public Property Aluno As String
        Public Property PkDisciplina As Integer
        Public Property AbrevDisciplina As String
        Public Property NomeDisciplina As String
        Public Property Componente As String
        Public Property PkComponenteFormacao As Integer
        Public Property Modulo As String
        ''' <summary>
        ''' Nota and DataNota are text, so a grade or date arrives unparsed and must be converted
        ''' before any arithmetic or date comparison.
        ''' </summary>
        Public Property Nota As String
        Public Property Equivalencia As Boolean
        Public Property SituacaoInvalida As Boolean
        Public Property Situacao As Integer
        Public Property DataNota As String
        Public Property AnoLetivo As String
    End Class

    Public Class MediaAluno
        Public Property Nome As String
        Public Property Media As Double
    End Class

    Public Class MediaAlunoDisciplina
        Public Property Nome As String
        ''' <summary>
        ''' Medias starts as an empty dictionary on every new instance, so values can be added
        ''' without creating it first; calling Add twice with the same string key throws.
        ''' </summary>
        Public Property Medias As New Dictionary(Of String, Double)
    End Class
    Public Class MediaCFT
        Public Property Nome As String
        Public Property CFT As Double
    End Class
    Public Class DadosAlunoSimples
        Public Property Id As String
        Public Property Nome As String
    End Class
    Public Class AvaliacaoTurmaModulos
        Public Property Turma As String
        Public Property Curso As String
        ''' <summary>
        ''' Disciplinas, like Modulos and Notas below, is created empty with the instance, so the
        ''' class, discipline, module and row tree can be filled by Add calls alone.
        ''' </summary>
        Public Property Disciplinas As New List(Of DisciplinaModulos)
    End Class


    Public Class DisciplinaModulos
        Public Property PkDisciplina As Integer
        Public Property AbrevDisciplina As String
        Public Property NomeDisciplina As String
        Public Property Componente As String
        Public Property PkComponenteFormacao As Integer
        Public Property Modulos As New List(Of ModuloAproveitamento)
    End Class

    Public Class ModuloAproveitamento
        Public Property Codigo As String
        Public Property Notas As New List(Of LinhaNotaBase)
    End Class

    Public Class DTOHabilitacaoNotasParaEquivalencia

        Public Property PK_Curso As Integer
        Public Property CursoComAnoConclusao As String
        Public Property PK_Disciplina As Integer

        Public Property Fk_ComponenteFormacao As Integer
        Public Property Disciplina As String
        Public Property PK_ModuloCurricular As Integer
        Public Property Modulo As String
        Public Property Nota As String
        Public Property DataNotaModulo As Nullable(Of Date)
        Public Property NotaObs As String

        Public Overrides Function Equals(obj As Object) As Boolean

            ' Comparing GetType rather than using TypeOf means only objects of exactly this
            ' runtime type can be equal, so a derived-class object never equals a base one and
            ' Equals stays symmetric.
            If obj Is Nothing OrElse Not Me.GetType().Equals(obj.GetType()) Then Return False
            ' The DirectCast cannot fail here because the exact type check above has already
            ' matched.
            Dim tmp As DTOHabilitacaoNotasParaEquivalencia = DirectCast(obj, DTOHabilitacaoNotasParaEquivalencia)
            ' DataNotaModulo is compared with Nullable.Equals, so an unset date equals only another
            ' unset date. Under VB string comparison Nothing equals "", so a NotaObs of Nothing
            ' matches "" either way.
            Return (PK_Curso = tmp.PK_Curso AndAlso CursoComAnoConclusao = tmp.CursoComAnoConclusao AndAlso PK_Disciplina = tmp.PK_Disciplina AndAlso Fk_ComponenteFormacao = tmp.Fk_ComponenteFormacao AndAlso Disciplina = tmp.Disciplina AndAlso PK_ModuloCurricular = tmp.PK_ModuloCurricular AndAlso Modulo = tmp.Modulo AndAlso Nota = tmp.Nota AndAlso Nullable.Equals(DataNotaModulo, tmp.DataNotaModulo) AndAlso NotaObs = If(tmp.NotaObs Is Nothing, "", tmp.NotaObs))

        End Function
        ''' <summary>
        ''' A missing DataNotaModulo hashes as 0, as Nullable does, so records without a date still
        ''' hash consistently with Equals.
        ''' </summary>
        Public Overrides Function GetHashCode() As Integer
            ' A string field of Nothing hashes as "", matching how Equals compares strings.
            ' PK_ModuloCurricular is left out, so records differing only in it share a hash and
            ' Equals tells them apart. Equal integers cancel under Xor: PK_Curso 5 and
            ' PK_Disciplina 5 add 0.
            Return PK_Curso Xor If(CursoComAnoConclusao, "").GetHashCode Xor PK_Disciplina Xor Fk_ComponenteFormacao Xor If(Disciplina, "").GetHashCode Xor If(Modulo, "").GetHashCode Xor If(Nota, "").GetHashCode Xor DataNotaModulo.GetHashCode Xor If(NotaObs, "").GetHashCode
        End Function
    End Class

    Public Class DTOPeriodosFCT
        Public Property IdPeriodo As Integer
        Public Property NomePeriodo As String
        ''' <summary>
        ''' Inicio and Termo are non-nullable Date values, so an unset period holds the Date default
        ''' rather than Nothing. Ordem is stored apart from the dates and need not follow them.
        ''' </summary>
        Public Property Inicio As Date
        Public Property Termo As Date
        Public Property Ordem As Integer
    End Class

End Namespace
