' Holds one row of seven values, each set once by the constructor and then readable and writable
' through auto-properties. No member checks or converts anything, so Nothing for NomeAluno or a
' default Date is kept as given.
Imports MilaLia.Core

Namespace DALDTOs
Public Class DTOAlunoProfessorDisciplinaSalaDeEstudo
    Public Property PK_AlunoProfessorDisciplinaSalaDeEstudo As Integer
    Public Property FK_Aluno As Integer
    Public Property FK_ProfessorDisciplinaSalaDeEstudo As Integer
    Public Property NomeAluno As String
    Public Property DataInicio As Date
    Public Property DataTermo As Date
    Public Property Ativo As Boolean

    ''' <summary>
    ''' Arguments are positional: nome comes fourth, between the keys and the dates, and the last
    ''' key is assigned last. Callers must follow this signature, not the property order.
    ''' </summary>
    Public Sub New(pkAlunoProfessorDisciplinaSalaDeEstudo As Integer, fkAluno As Integer,
                   fkProfessorDisciplinaSalaDeEstudo As Integer, nome As String, dataInicio As Date, dataTermo As Date, ativo As Boolean)
        Me.PK_AlunoProfessorDisciplinaSalaDeEstudo = pkAlunoProfessorDisciplinaSalaDeEstudo
        Me.FK_Aluno = fkAluno
        Me.NomeAluno = nome
        Me.DataInicio = dataInicio
        Me.DataTermo = dataTermo
        Me.Ativo = ativo
        Me.FK_ProfessorDisciplinaSalaDeEstudo = fkProfessorDisciplinaSalaDeEstudo
    End Sub
End Class

End Namespace
