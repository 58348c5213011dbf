Namespace DALDTOs
    ''' <summary>
    ''' A subject (or one of its shifts) that can be placed in a class timetable.
    ''' </summary>
    Public Class DTOHorarioDisciplina

        ''' <summary>
        ''' Activo is stored as passed, and nothing in the class reads it.
        ''' </summary>
        Public Property Activo As Boolean
        Public Property FK_Turma As Integer
        Public Property FK_Disciplina As Integer
        Public Property Sigla As String
        Public Property Descricao As String
        ''' <summary>
        ''' Holds a single teacher key, while a placed lesson in DTOHorarioDatasDetalhes carries a
        ''' list of teachers in FK_Professores.
        ''' </summary>
        Public Property FK_Professor As Integer
        Public Property FK_MatrizCurricular As Integer
        ''' <summary>
        ''' NumeroTurno, FK_OfertaTurno and FK_OfertaCurricular sit side by side, with no check that
        ''' they refer to the same offer.
        ''' </summary>
        Public Property NumeroTurno As Integer
        Public Property FK_OfertaTurno As Integer
        Public Property FK_OfertaCurricular As Integer

        ''' <summary>
        ''' Assigns all ten arguments in order with no validation. Sigla and Descricao may be
        ''' Nothing.
        ''' </summary>
        Public Sub New(ByVal Activo As Boolean, ByVal FK_Turma As Integer, ByVal FK_Disciplina As Integer, ByVal Sigla As String, ByVal Descricao As String, ByVal FK_Professor As Integer, ByVal FK_MatrizCurricular As Integer, ByVal NumeroTurno As Integer, ByVal FK_OfertaTurno As Integer, ByVal FK_OfertaCurricular As Integer)
            Me.Activo = Activo
            Me.FK_Turma = FK_Turma
            Me.FK_Disciplina = FK_Disciplina
            Me.Sigla = Sigla
            Me.Descricao = Descricao
            Me.FK_Professor = FK_Professor
            Me.FK_MatrizCurricular = FK_MatrizCurricular
            Me.NumeroTurno = NumeroTurno
            Me.FK_OfertaTurno = FK_OfertaTurno
            Me.FK_OfertaCurricular = FK_OfertaCurricular
        End Sub

    End Class
End Namespace
