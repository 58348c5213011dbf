Namespace EnsinoBasico

    ''' <summary>
    ''' The keys of a student's enrolment in one subject that the support services carry from the enrolment query to
    ''' the absences they record: the enrolment, its line, the option group and the offer (shift).
    ''' </summary>
    Public Class TransportIDsHelper
        Public Property idMatricula As Integer
        Public Property idLinhaMatricula As Integer
        Public Property idGrupoOpcaoDiciplinas As Integer
        Public Property idOfertaTurno As Integer

        Public Sub New(idMatricula As Integer, idLinhaMatricula As Integer, idGrupoOpcaoDiciplinas As Integer, idOfertaTurno As Integer)
            Me.idMatricula = idMatricula
            Me.idLinhaMatricula = idLinhaMatricula
            Me.idGrupoOpcaoDiciplinas = idGrupoOpcaoDiciplinas
            Me.idOfertaTurno = idOfertaTurno
        End Sub
    End Class

End Namespace
