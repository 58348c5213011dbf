Namespace DALDTOs
    ''' <summary>
    ''' How the school's SASE bands map to the SIGE3 bands, with the SIGE3 band of students without one.
    ''' </summary>
    Public Class DTOConfigEscalaoSIGE3

        Public Property PK_ConfigSige As Integer
        Public Property PK_EscalaoSIGENormal As Integer
        Public Property Nome_EscalaoSIGENormal As String
        Public Property Lista_Escaloes As New List(Of DTOEquivaEscalaoSIGE3)
        ''' <summary>The normal SIGE3 band of each kind of course (TalroZo's Sige3_36Service).</summary>
        Public Property PK_EscalaoSIGENormal_Regular As Integer
        Public Property Nome_EscalaoSIGENormal_Regular As String
        Public Property PK_EscalaoSIGENormal_Profissional As Integer
        Public Property Nome_EscalaoSIGENormal_Profissional As String
        Public Property PK_EscalaoSIGENormal_Recorrente As Integer
        Public Property Nome_EscalaoSIGENormal_Recorrente As String

        Public Sub New(ByVal PK_ConfigSige As Integer, ByVal PK_EscalaoSIGENormal As Integer, ByVal Nome_EscalaoSIGENormal As String, ByVal Lista_Escaloes As List(Of DTOEquivaEscalaoSIGE3))
            Me.PK_ConfigSige = PK_ConfigSige
            Me.PK_EscalaoSIGENormal = PK_EscalaoSIGENormal
            Me.Nome_EscalaoSIGENormal = Nome_EscalaoSIGENormal
            Me.Lista_Escaloes = Lista_Escaloes
        End Sub

        ''' <summary>
        ''' With a normal band for each kind of course; PK_EscalaoSIGENormal is the regular courses' one.
        ''' </summary>
        Public Sub New(ByVal PK_ConfigSige As Integer, ByVal PK_Regular As Integer, ByVal Nome_Regular As String, ByVal PK_Profissional As Integer, ByVal Nome_Profissional As String, ByVal PK_Recorrente As Integer, ByVal Nome_Recorrente As String, ByVal Lista_Escaloes As List(Of DTOEquivaEscalaoSIGE3))
            Me.New(PK_ConfigSige, PK_Regular, Nome_Regular, Lista_Escaloes)
            PK_EscalaoSIGENormal_Regular = PK_Regular
            Nome_EscalaoSIGENormal_Regular = Nome_Regular
            PK_EscalaoSIGENormal_Profissional = PK_Profissional
            Nome_EscalaoSIGENormal_Profissional = Nome_Profissional
            PK_EscalaoSIGENormal_Recorrente = PK_Recorrente
            Nome_EscalaoSIGENormal_Recorrente = Nome_Recorrente
        End Sub

    End Class
End Namespace
