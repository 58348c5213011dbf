Namespace DALDTOs
''' <summary>
''' A teacher key and name pair. There is no parameterless constructor, so both values must be given
''' on creation.
''' </summary>
Public Class DtoProfessoreParaCoordenadorNEE
    Public Property pkProfessor As Integer
    Public Property nomeProfessor As String

    ''' <summary>
    ''' contrutor 
    ''' </summary>
    ''' <param name="pkProfessor">identificador do professor</param>
    ''' <param name="nomeProfessor">nome do professor</param>
    Public Sub New(pkProfessor As Integer, nomeProfessor As String)
        Me.pkProfessor = pkProfessor
        Me.nomeProfessor = nomeProfessor
    End Sub
End Class
End Namespace
