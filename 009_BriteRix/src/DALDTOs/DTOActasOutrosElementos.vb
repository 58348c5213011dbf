Option Strict On
Namespace DALDTOs
Public Class DTOActasOutrosElementos

    Public Property PK_EquipaPedagogicaActasOutrosElementos As Integer

    Public Property Disciplina As String

    Public Property Professor As String

    ''' <summary>
    ''' OutroDisciplina and OutroProfessor fill Disciplina and Professor as plain text, not keys.
    ''' </summary>
    Public Sub New(
                PKEquipaPedagogicaActasOutrosElementos As Integer, 
                OutroDisciplina As String, 
                OutroProfessor As String
                )

        Me.PK_EquipaPedagogicaActasOutrosElementos = PKEquipaPedagogicaActasOutrosElementos
        Me.Disciplina = OutroDisciplina
        Me.Professor = OutroProfessor
    
    End Sub

End Class 
End Namespace
