' Carries one extra member of a minutes record: its key, subject and teacher, and optionally a
' user key and e-mail address.
Option Strict On
Namespace DALDTOs
Public Class DTOActasOutrosElementos

    Public Property PK_EquipaPedagogicaActasOutrosElementos As Integer

    Public Property Disciplina As String

    Public Property Professor As String

    ''' <summary>
    ''' Stays 0 when the three-argument constructor is used, just as EMail stays Nothing.
    ''' </summary>
    Public Property FK_Utilizador As Integer

    Public Property EMail As String

    Public Sub New(
                PKEquipaPedagogicaActasOutrosElementos As Integer, 
                OutroDisciplina As String, 
                OutroProfessor As String
                )

        Me.PK_EquipaPedagogicaActasOutrosElementos = PKEquipaPedagogicaActasOutrosElementos
        Me.Disciplina = OutroDisciplina
        Me.Professor = OutroProfessor
    
    End Sub

    ''' <summary>
    ''' With the member's user and e-mail address.
    ''' </summary>
    Public Sub New(PKEquipaPedagogicaActasOutrosElementos As Integer, OutroDisciplina As String, OutroProfessor As String, FKUtilizador As Integer, EMail As String)
        ' Chains to the short constructor so the three shared fields are set in one place before
        ' the user fields.
        Me.New(PKEquipaPedagogicaActasOutrosElementos, OutroDisciplina, OutroProfessor)
        Me.FK_Utilizador = FKUtilizador
        Me.EMail = EMail
    End Sub

End Class 
End Namespace
