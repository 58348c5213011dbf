' Holds two flags, MX and MI, for one student key. The constructor copies them exactly as given,
' with no check between them.
Option Strict On
Namespace DALDTOs
Public Class DTOAlunoDisciplinasLimiteFaltas
    
    Public Property FK_Aluno As Integer

    Public Property Ultrapasou_MX As Boolean

    Public Property Ultrapassou_MI As Boolean

    Public Sub New(
                FKAluno As Integer, 
                UltrapasouMX As Boolean, 
                UltrapassouMI As Boolean
                )

        Me.FK_Aluno = FKAluno
        Me.Ultrapasou_MX = UltrapasouMX
        Me.Ultrapassou_MI = UltrapassouMI
    
    End Sub

End Class 
End Namespace
