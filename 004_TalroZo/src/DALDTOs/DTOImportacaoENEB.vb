' Holds one imported student row and its grades: the sheet line number, ID number, process number,
' name, new and external flags, enrolment key and a list of grade entries. Each
' DTOImportacaoENEBNotas links one grade string and a phase to a list of subject keys.
Namespace DALDTOs
Public Class DTOImportacaoENEB

    Public Property Linha As Integer
    Public Property NumBI As String
    Public Property Processo As Integer
    Public Property Nome As String
    Public Property Novo As Boolean
    Public Property Externo As Boolean
    Public Property PK_Matricula As Integer
    Public Property Notas As List(Of DTOImportacaoENEBNotas)

    Public Sub New(linha As Integer, numBI As String, processo As Integer, nome As String, notas As List(Of DTOImportacaoENEBNotas), novo As Boolean, externo As Boolean, pkMatricula As Integer)
        Me.Linha = linha
        Me.NumBI = numBI
        Me.Processo = processo
        Me.Nome = nome
        Me.Novo = novo
        Me.Externo = externo
        Me.PK_Matricula = pkMatricula
        ' The list reference is stored as passed, so later changes to that list are visible
        ' through Notas.
        Me.Notas = notas
    End Sub

End Class

Public Class DTOImportacaoENEBNotas
    ''' <summary>
    ''' This is a list, so one grade entry can apply to several subjects at once.
    ''' </summary>
    Public Property PK_Disciplina As List(Of Integer)
    Public Property Nota As String
    Public Property Fase As Integer

    Public Sub New(pkDisciplina As List(Of Integer), nota As String, fase As Integer)
        Me.PK_Disciplina = pkDisciplina
        Me.Nota = nota
        Me.Fase = fase
    End Sub
End Class
End Namespace
