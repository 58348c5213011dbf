Namespace DALDTOs
''' <summary>
''' One grade line of a student for the MISI export: the class (and whether it is the student's
''' own), the subject and its curricular matrix, the MISI codes, the grades and the option group.
''' </summary>
Public Class DTOClassificacoesMISI
    Public Property IDTurma As Integer
    Public Property TurmaDoAluno As Boolean
    Public Property IDDisciplina As Integer
    Public Property IDMatriz As Integer
    Public Property NomeDisciplina As String
    Public Property CodigoMISI As String
    Public Property ParametroMISI As String
    ''' <summary>
    ''' Classificacao, ClassificacaoFinal, NotaExame and NotaExameRecurso are Strings. An empty or
    ''' non-numeric grade therefore passes through unchanged, and any arithmetic or comparison of
    ''' grades has to parse them first.
    ''' </summary>
    Public Property Classificacao As String
    Public Property IDAlinea As Integer
    Public Property DescricaoAlinea As String
    Public Property ClassificacaoFinal As String
    Public Property NotaExame As String
    Public Property Considera As Boolean
    Public Property Externo As Boolean
    Public Property NotaExameRecurso As String
    ''' <summary>
    ''' IDGrupoOpcaoDisciplinar is an Integer and cannot be Nothing. Whatever value the caller uses
    ''' for a subject outside any option group is stored exactly as given.
    ''' </summary>
    Public Property IDGrupoOpcaoDisciplinar As Integer

    ''' <summary>
    ''' The parameter names are the same as the property names, and Visual Basic resolves a bare
    ''' name to the parameter inside the constructor. The Me. prefix is therefore what reaches each
    ''' property. Without it, every line would assign a parameter to itself and leave every property
    ''' at its default.
    ''' </summary>
    Public Sub New(IDTurma As Integer, TurmaDoAluno As Boolean, IDDisciplina As Integer, IDMatriz As Integer, NomeDisciplina As String,
                   CodigoMISI As String, ParametroMISI As String, Classificacao As String, IDAlinea As Integer, DescricaoAlinea As String,
                   ClassificacaoFinal As String, NotaExame As String, Considera As Boolean, Externo As Boolean, NotaExameRecurso As String,
                   IDGrupoOpcaoDisciplinar As Integer)
        Me.IDTurma = IDTurma
        Me.TurmaDoAluno = TurmaDoAluno
        Me.IDDisciplina = IDDisciplina
        Me.IDMatriz = IDMatriz
        Me.NomeDisciplina = NomeDisciplina
        Me.CodigoMISI = CodigoMISI
        Me.ParametroMISI = ParametroMISI
        Me.Classificacao = Classificacao
        Me.IDAlinea = IDAlinea
        Me.DescricaoAlinea = DescricaoAlinea
        Me.ClassificacaoFinal = ClassificacaoFinal
        Me.NotaExame = NotaExame
        Me.Considera = Considera
        Me.Externo = Externo
        Me.NotaExameRecurso = NotaExameRecurso
        Me.IDGrupoOpcaoDisciplinar = IDGrupoOpcaoDisciplinar
    End Sub
End Class
End Namespace
