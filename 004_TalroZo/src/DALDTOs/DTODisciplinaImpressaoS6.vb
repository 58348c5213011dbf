' Carries one subject row for a print layout. It holds five integer keys linking subject, option
' group, type, course and class, plus the name, the category, three grades kept as text and two
' flags. Both constructors copy their arguments straight into the public properties with no
' checks. They differ only in the ingresso argument, so objects built with the shorter one report
' Ingresso as False.
Namespace DALDTOs
Public Class DTODisciplinaImpressaoS6
    Public Property Fk_Disciplina As Integer
    Public Property Fk_GrupoOpcaoDisciplinar As Integer
    Public Property Fk_TipoDisciplina As Integer
    Public Property Fk_Curso As Integer
    Public Property Fk_Turma As Integer
    Public Property NomeExtenso As String
    Public Property Categoria As String
    ''' <summary>
    ''' Grades are strings, so empty or formatted values pass through exactly as given; any caller
    ''' that computes with them has to parse them first.
    ''' </summary>
    Public Property Nota_CFD As String
    Public Property Nota_CE As String
    Public Property Nota_CIF As String
    Public Property NotaCEExtenso As String
    Public Property DisciplinaSelecionada As Boolean
    Public Property Ingresso As Boolean

    ''' <summary>
    ''' Shorter overload: Ingresso is never assigned here, so it keeps the Boolean default of False.
    ''' </summary>
    Public Sub New(ByVal idDisciplina As Integer, ByVal idGrupo As Integer, ByVal idTipo As Integer, ByVal idCurso As Integer, ByVal idTurma As Integer,
                   ByVal nome As String, ByVal categ As String,
                   ByVal notaCFD As String, ByVal notace As String, ByVal cif As String, ByVal notaExameExt As String, ByVal disciplinaSel As Boolean)
        Me.DisciplinaSelecionada = disciplinaSel
        Me.Nota_CIF = cif
        Me.Fk_Disciplina = idDisciplina
        Me.Fk_GrupoOpcaoDisciplinar = idGrupo
        Me.Fk_TipoDisciplina = idTipo
        Me.Fk_Curso = idCurso
        Me.Fk_Turma = idTurma
        Me.NomeExtenso = nome
        Me.Categoria = categ
        Me.Nota_CFD = notaCFD
        Me.Nota_CE = notace
        Me.NotaCEExtenso = notaExameExt
    End Sub

    ''' <summary>
    ''' Makes the same assignments as the overload above plus Ingresso; when adding a property, keep
    ''' both in step, or objects built through one path will leave it unset.
    ''' </summary>
    Public Sub New(ByVal idDisciplina As Integer, ByVal idGrupo As Integer, ByVal idTipo As Integer, ByVal idCurso As Integer, ByVal idTurma As Integer,
                   ByVal nome As String, ByVal categ As String,
                   ByVal notaCFD As String, ByVal notace As String, ByVal cif As String, ByVal notaExameExt As String, ByVal disciplinaSel As Boolean, ByVal ingresso As Boolean)
        Me.Ingresso = ingresso
        Me.DisciplinaSelecionada = disciplinaSel
        Me.Nota_CIF = cif
        Me.Fk_Disciplina = idDisciplina
        Me.Fk_GrupoOpcaoDisciplinar = idGrupo
        Me.Fk_TipoDisciplina = idTipo
        Me.Fk_Curso = idCurso
        Me.Fk_Turma = idTurma
        Me.NomeExtenso = nome
        Me.Categoria = categ
        Me.Nota_CFD = notaCFD
        Me.Nota_CE = notace
        Me.NotaCEExtenso = notaExameExt
    End Sub


End Class
End Namespace
