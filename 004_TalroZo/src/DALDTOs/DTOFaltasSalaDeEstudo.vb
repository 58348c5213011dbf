' Carries ten values, all taken by the constructor and then exposed as read-write auto-properties
' with no validation or conversion. The two times are kept as strings, so their format is whatever
' the caller passes in.
Imports MilaLia.Core

Namespace DALDTOs
Public Class DTOFaltasSalaDeEstudo
    Public Property PK_FaltaSumarioSalaDeEstudo As Integer
    Public Property FK_Aluno As Integer
    Public Property NomeAluno As String
    Public Property DataSumario As Date
    Public Property HoraInicio As String
    Public Property HoraFim As String
    Public Property FK_SalaDeEstudo As Integer
    Public Property FK_DisciplinaSalaDeEstudo As Integer
    Public Property TipoFaltaSalaDeEstudo As Integer
    Public Property FK_Sumario As Integer


    ''' <summary>
    ''' The last argument, fkSumarioSalaDeEstudo, is stored in FK_Sumario. Six of the parameters are
    ''' Integer, so a misplaced one still compiles.
    ''' </summary>
    Public Sub New(pk_FaltaSumarioSalaDeEstudo As Integer, fk_Aluno As Integer, nomeAluno As String, dataSumario As Date,
                   horaInicio As String, horaFim As String, fk_SalaDeEstudo As Integer, fk_DisciplinaSalaDeEstudo As Integer, tipoFaltaSalaDeEstudo As Integer, fkSumarioSalaDeEstudo As Integer)
        Me.PK_FaltaSumarioSalaDeEstudo = pk_FaltaSumarioSalaDeEstudo
        Me.FK_Aluno = fk_Aluno
        Me.NomeAluno = nomeAluno
        Me.DataSumario = dataSumario
        Me.HoraInicio = horaInicio
        Me.HoraFim = horaFim
        Me.FK_SalaDeEstudo = fk_SalaDeEstudo
        Me.FK_DisciplinaSalaDeEstudo = fk_DisciplinaSalaDeEstudo
        Me.TipoFaltaSalaDeEstudo = tipoFaltaSalaDeEstudo
        Me.FK_Sumario = fkSumarioSalaDeEstudo
    End Sub

End Class

End Namespace
