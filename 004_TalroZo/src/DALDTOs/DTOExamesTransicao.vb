' Holds the data for a transition exam and the student rows entered for it. DTOExameTransicao
' carries the exam's grade, day, time, room, school year and subject, and keeps a list of
' DTOExameTransicaoAlunos rows that point back to it through FK_ExameTransicao. Both classes only
' store values; callers fill them through the constructors or properties and add student rows with
' AddExameAluno.
Imports System.Collections.Generic

Namespace DALDTOs
Public Class DTOExameTransicao

#Region "Propriedades"

    Public Property PK_ExameTransicao As Integer
    Public Property grau As Integer
    Public Property dia As String
    Public Property hora As String
    Public Property sala As String
    Public Property pkSala As Integer
    Public Property anoLetivo As Integer
    Public Property fk_disciplina As Integer
    Public Property disciplina As String
    Public Property lExameAluno As List(Of DTOExameTransicaoAlunos)

#End Region

#Region "Construtores"
    ''' <summary>
    ''' Starting with an empty list lets AddExameAluno be called straight away; without it, Add
    ''' would throw NullReferenceException.
    ''' </summary>
    Public Sub New()
        lExameAluno = New List(Of DTOExameTransicaoAlunos)
    End Sub

    ''' <summary>
    ''' The arguments are not in property order. The subject key and name come first, then the exam
    ''' key, and the room key comes after the school year, so check each position when calling.
    ''' </summary>
    Public Sub New(varfkDisciplina As Integer, varDisciplina As String, varPK_ExameTransicao As Integer, vargrau As Integer, vardia As String, varhora As String, varsala As String, varanoLetivo As Integer, varPkSala As Integer, varlExameAluno As List(Of DTOExameTransicaoAlunos))
        lExameAluno = New List(Of DTOExameTransicaoAlunos)
        Me.PK_ExameTransicao = varPK_ExameTransicao
        Me.grau = vargrau
        Me.dia = vardia
        Me.hora = varhora
        Me.sala = varsala
        Me.anoLetivo = varanoLetivo
        Me.fk_disciplina = varfkDisciplina
        Me.disciplina = varDisciplina
        Me.lExameAluno = varlExameAluno.Clone()
        Me.pkSala = varPkSala
    End Sub
#End Region

#Region "Metodos"
    ''' <summary>
    ''' Appends the row as given, with no duplicate check and no change to its FK_ExameTransicao, so
    ''' the caller has to keep that key matched to PK_ExameTransicao.
    ''' </summary>
    Public Sub AddExameAluno(varAlunoExame As DTOExameTransicaoAlunos)
        Me.lExameAluno.Add(varAlunoExame)

    End Sub
#End Region

End Class


Public Class DTOExameTransicaoAlunos

#Region "Propriedades"

    Public Property PK_ExameTransicaoAlunos As Integer
    Public Property FK_ExameTransicao As Integer
    Public Property FK_Aluno As Integer
    Public Property NomeAluno As String
    Public Property Processo As Integer
    Public Property Nota As Integer
    Public Property FK_LinhaMatricula As Integer
    Public Property FK_Matricula As Integer
    Public Property Positiva As Boolean
    Public Property nLancada As Boolean

#End Region

#Region "Construtores"
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Positiva and nLancada are not set here and stay False until they are assigned through their
    ''' properties.
    ''' </summary>
    Public Sub New(varPK_ExameTransicaoAlunos As Integer, varFK_ExameTransicao As Integer, varFK_Aluno As Integer, varNomeAluno As String, varProcesso As Integer, varNota As Integer, fkLinhaMatricula As Integer, varFKMatricula As Integer)
        Me.PK_ExameTransicaoAlunos = varPK_ExameTransicaoAlunos
        Me.FK_ExameTransicao = varFK_ExameTransicao
        Me.FK_Aluno = varFK_Aluno
        Me.NomeAluno = varNomeAluno
        Me.Processo = varProcesso
        Me.Nota = varNota
        Me.FK_LinhaMatricula = fkLinhaMatricula
        Me.FK_Matricula = varFKMatricula
    End Sub
#End Region

End Class
End Namespace
