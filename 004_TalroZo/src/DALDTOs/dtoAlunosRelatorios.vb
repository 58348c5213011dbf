' Holds the fields a support report shows for one student: support sheet, subject, year, class,
' group and start and end dates, all set by the constructor.
Imports System.Web

Namespace DALDTOs
Public Class dtoAlunosRelatorios
    Public Property pk_FichaApoio As Integer
    Public Property idAluno As Integer
    Public Property nomeAluno As String
    Public Property nomeDisciplina As String
    Public Property ano As String
    Public Property id_Turma As Integer
    Public Property turma As String
    ''' <summary>
    ''' professor has no constructor parameter and stays Nothing until a caller assigns it.
    ''' </summary>
    Public Property professor As String
    Public Property termo As Nullable(Of DateTime)
    Public Property inicio As Nullable(Of DateTime)
    Public Property grupo As String


    ''' <summary>
    ''' Here inicio comes before termo, the reverse of dtoAlunosGrupos, so check the order when
    ''' passing the dates.
    ''' </summary>
    Public Sub New(ano As String, nomeAluno As String, nomeDisciplina As String, idTurma As Integer, turma As String, pk_FichaApoio As Integer, idAluno As Integer, grupo As String, inicio As Nullable(Of DateTime), termo As Nullable(Of DateTime))

        Me.nomeAluno = nomeAluno
        Me.nomeDisciplina = nomeDisciplina
        Me.ano = ano
        Me.id_Turma = idTurma
        Me.turma = turma
        Me.pk_FichaApoio = pk_FichaApoio
        Me.idAluno = idAluno
        Me.grupo = grupo
        Me.inicio = inicio
        Me.termo = termo
    End Sub



End Class
End Namespace
