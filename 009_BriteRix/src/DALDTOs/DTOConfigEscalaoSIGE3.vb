Namespace DALDTOs
    ''' <summary>
    ''' How the school's SASE bands map to the SIGE3 bands, with the SIGE3 band of students without one.
    ''' </summary>
    Public Class DTOConfigEscalaoSIGE3

        Public Property PK_ConfigSige As Integer
        Public Property PK_EscalaoSIGENormal As Integer
        Public Property Nome_EscalaoSIGENormal As String
        Public Property Lista_Escaloes As New List(Of DTOEquivaEscalaoSIGE3)

        Public Sub New(ByVal PK_ConfigSige As Integer, ByVal PK_EscalaoSIGENormal As Integer, ByVal Nome_EscalaoSIGENormal As String, ByVal Lista_Escaloes As List(Of DTOEquivaEscalaoSIGE3))
            Me.PK_ConfigSige = PK_ConfigSige
            Me.PK_EscalaoSIGENormal = PK_EscalaoSIGENormal
            Me.Nome_EscalaoSIGENormal = Nome_EscalaoSIGENormal
            Me.Lista_Escaloes = Lista_Escaloes
        End Sub

    End Class
End Namespace
