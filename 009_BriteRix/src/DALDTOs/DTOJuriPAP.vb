Namespace DALDTOs
    ''' <summary>
    ''' A member of the jury of a student's PAP and the mark he gave.
    ''' </summary>
    Public Class DTOJuriPAP

        Public Property PK_MatriculaAlunoPAPJuri As Integer
        Public Property FK_MatriculaAlunoPAP As Integer
        Public Property NomeJuri As String
        Public Property Nota_Juri As Double

        Public Sub New(ByVal PK_MatriculaAlunoPAPJuri As Integer, ByVal FK_MatriculaAlunoPAP As Integer, ByVal NomeJuri As String, ByVal Nota_Juri As Double)
            Me.PK_MatriculaAlunoPAPJuri = PK_MatriculaAlunoPAPJuri
            Me.FK_MatriculaAlunoPAP = FK_MatriculaAlunoPAP
            Me.NomeJuri = NomeJuri
            Me.Nota_Juri = Nota_Juri
        End Sub

    End Class
End Namespace
