' Carries one student's grade row, with grades, alinea keys, descriptions and positive flags for
' 1P, 2P and 3P, plus enrolment-line keys, situation and status flags. The constructor fills the
' identifying and grade data. FK_Nota1P to FK_Nota3P, Recalculada, Avaliacao and the three
' Fantasia strings are left for callers to assign afterwards.
Namespace DALDTOs
Public Class DTOAlunosComNotas

    Public Property PK_Aluno As Integer

    Public Property NomeAluno As String

    Public Property FK_TipoAvaliacao As Integer

    ''' <summary>
    ''' Grades are kept as String, and each has a matching FK_Alinea key; the same pair repeats for
    ''' 2P and 3P.
    ''' </summary>
    Public Property Nota1P As String

    Public Property FK_Alinea1P As Integer

    Public Property Nota2P As String

    Public Property FK_Alinea2P As Integer

    Public Property Nota3P As String

    Public Property FK_Alinea3P As Integer

    Public Property PK_LinhaMatriculaNota As Integer

    Public Property PK_LinhaMatricula As Integer

    Public Property NumeroOrdemTurma As Integer

    Public Property NumeroProcesso As Integer

    Public Property FK_SituacaoLinhaMatricula As Integer

    Public Property Descricao_SituacaoLinhaMatricula As String

    Public Property NEE As Boolean

    Public Property FK_Ano As Integer

    Public Property PIEF As Boolean

    Public Property CurriculoAlternativo As Boolean

    Public Property CEI As Boolean

    Public Property Nota1PDescricao As String

    Public Property Nota2PDescricao As String

    Public Property Nota3PDescricao As String

    Public Property Nota1PPositiva As Boolean

    Public Property Nota2PPositiva As Boolean

    Public Property Nota3PPositiva As Boolean

    ''' <summary>
    ''' The constructor does not set the three FK_NotaNP keys, so they stay 0 until a caller assigns
    ''' them.
    ''' </summary>
    Public Property FK_Nota1P As Integer

    Public Property FK_Nota2P As Integer

    Public Property FK_Nota3P As Integer

    ''' <summary>
    ''' The initializer runs before the constructor body, and the constructor never touches this
    ''' property, so every new instance starts with Recalculada False.
    ''' </summary>
    Public Property Recalculada As Boolean = False

    ''' <summary>
    ''' The constructor does not set Avaliacao either, so it reads 0 until it is assigned.
    ''' </summary>
    Public Property Avaliacao As Integer

    ''' <summary>
    ''' These three strings stay Nothing after construction, so readers must handle a missing value.
    ''' </summary>
    Public Property Nota1PFantasia As String

    Public Property Nota2PFantasia As String

    Public Property Nota3PFantasia As String

    Public Property Grau As Integer


    ''' <summary>
    ''' The optional grau must stay last, and callers that omit it get Grau = 0.
    ''' </summary>
    Public Sub New(pkAluno As Integer, nomeAluno As String, fkTipoAvaliacao As Integer, nota1P As String, fkAlinea1P As Integer,
                   nota2P As String, fkAlinea2P As Integer, nota3P As String, fkAlinea3P As Integer, pkLinhaMatriculaNota As Integer,
                   pkLinhaMatricula As Integer, numeroOrdem As Integer, processo As Integer, fkSituacaoLinhaMatricula As Integer, DescricaoSituacaoLinhaMatricula As String,
                   nee As Boolean, fkAno As Integer, pief As Boolean, curriculoalternativo As Boolean, cei As Boolean, nota1pDescricao As String, nota2pDescricao As String,
                   nota3pDescricao As String, nota1pPositiva As Boolean, nota2pPositiva As Boolean, nota3pPositiva As Boolean, Optional grau As Integer = 0)

        ' Me. is required: Visual Basic ignores case, so parameters such as nomeAluno, nee and
        ' grau hide the like-named properties, and without Me. a line like NomeAluno = nomeAluno
        ' would assign the parameter to itself.
        Me.PK_Aluno = pkAluno
        Me.NomeAluno = nomeAluno
        Me.FK_TipoAvaliacao = fkTipoAvaliacao
        Me.Nota1P = nota1P
        Me.FK_Alinea1P = fkAlinea1P
        Me.Nota2P = nota2P
        Me.FK_Alinea2P = fkAlinea2P
        Me.Nota3P = nota3P
        Me.FK_Alinea3P = fkAlinea3P
        Me.PK_LinhaMatriculaNota = pkLinhaMatriculaNota
        Me.PK_LinhaMatricula = pkLinhaMatricula
        Me.NumeroOrdemTurma = numeroOrdem
        Me.NumeroProcesso = processo
        Me.FK_SituacaoLinhaMatricula = fkSituacaoLinhaMatricula
        Me.Descricao_SituacaoLinhaMatricula = DescricaoSituacaoLinhaMatricula
        Me.NEE = nee
        Me.FK_Ano = fkAno
        Me.PIEF = pief
        Me.CurriculoAlternativo = curriculoalternativo
        Me.CEI = cei
        Me.Nota1PDescricao = nota1pDescricao
        Me.Nota2PDescricao = nota2pDescricao
        Me.Nota3PDescricao = nota3pDescricao
        Me.Nota1PPositiva = nota1pPositiva
        Me.Nota2PPositiva = nota2pPositiva
        Me.Nota3PPositiva = nota3pPositiva
        Me.Grau = grau

    End Sub
End Class


End Namespace
