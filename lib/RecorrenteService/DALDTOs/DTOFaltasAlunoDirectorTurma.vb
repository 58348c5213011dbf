Namespace DALDTOs
    ''' <summary>
    ''' A student's absences in one subject of an enrolment, totalled by type, with the subject's limits,
    ''' the line's situation and the absences recovered.
    ''' </summary>
    Public Class DTOFaltasAlunoDirectorTurma
        Public Property Disciplina As String
        Public Property SitDisciplina As String
        ''' <summary>
        ''' PreencheFaltasAlunoTurma fills FaltaI with type 1 absences, FaltaJ with type 4, FaltaD
        ''' with type 3 and FaltaM with type 2.
        ''' </summary>
        Public Property FaltaI As Integer
        Public Property FaltaJ As Integer
        Public Property FaltaD As Integer
        Public Property FaltaM As Integer
        ''' <summary>
        ''' FaltaMi and FaltaMx are limits, not counts. They carry the offer's maximum of
        ''' unjustified absences and its overall maximum.
        ''' </summary>
        Public Property FaltaMi As Integer
        Public Property FaltaMx As Integer
        ''' <summary>
        ''' Absences recovered through corrective measures and recovery tests, unjustified (I) and
        ''' justified (J), summed over the counted enrolments.
        ''' </summary>
        Public Property Faltas_RecuperaI As Integer
        Public Property Faltas_RecuperaJ As Integer
        Public Property IDDisciplina As Integer

        ''' <summary>
        ''' Arguments are taken by position, so callers must pass the four counts in I, J, D, M
        ''' order, not in type-number order.
        ''' </summary>
        Public Sub New(ByVal NomeDisciplina As String, ByVal SituacaoMatricula As String, ByVal TipoFaltaI As Integer, ByVal TipoFaltaJ As Integer,
                       ByVal TipoFaltaD As Integer, ByVal TipoFaltaM As Integer, ByVal TipoFaltaMi As Integer, ByVal TipoFaltaMx As Integer,
                       ByVal FaltasRecuperaI As Integer, ByVal FaltasRecuperaJ As Integer, ByVal PKDisciplina As Integer)
            Disciplina = NomeDisciplina
            SitDisciplina = SituacaoMatricula
            FaltaI = TipoFaltaI
            FaltaJ = TipoFaltaJ
            FaltaD = TipoFaltaD
            FaltaM = TipoFaltaM
            FaltaMi = TipoFaltaMi
            FaltaMx = TipoFaltaMx
            Faltas_RecuperaI = FaltasRecuperaI
            Faltas_RecuperaJ = FaltasRecuperaJ
            IDDisciplina = PKDisciplina
        End Sub
    End Class
End Namespace
