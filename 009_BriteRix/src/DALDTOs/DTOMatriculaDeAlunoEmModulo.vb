Namespace DALDTOs
    ''' <summary>
    ''' A student's enrolment in a module: the grade line with its date, order and state.
    ''' </summary>
    Public Class DTOMatriculaDeAlunoEmModulo

        Public Property Pk_LinhaMatriculaModulo As Integer
        Public Property Codigo As String
        Public Property Nota As Double
        Public Property DataNota As String
        Public Property Ordem As Integer
        Public Property ProvaRecuperacao As Boolean
        Public Property Nota_PorEquivalencia As Boolean
        Public Property NomeModulo As String
        Public Property CargaHoraria As Double
        Public Property FK_SituacaoModulo As Integer
        Public Property DataSituacaoModulo As String
        ''' <summary>
        ''' FK_Matricula and FK_OfertaTurno are not constructor parameters, so they stay 0 until a
        ''' caller assigns them after construction.
        ''' </summary>
        Public Property FK_Matricula As Integer
        Public Property FK_OfertaTurno As Integer

        ''' <summary>
        ''' Copies the eleven values unchanged. DataNota and DataSituacaoModulo stay strings, so no
        ''' date parsing happens here.
        ''' </summary>
        Public Sub New(ByVal Pk_LinhaMatriculaModulo As Integer, ByVal Codigo As String, ByVal Nota As Double, ByVal DataNota As String, ByVal Ordem As Integer, ByVal ProvaRecuperacao As Boolean, ByVal Nota_PorEquivalencia As Boolean, ByVal NomeModulo As String, ByVal CargaHoraria As Double, ByVal FK_SituacaoModulo As Integer, ByVal DataSituacaoModulo As String)
            Me.Pk_LinhaMatriculaModulo = Pk_LinhaMatriculaModulo
            Me.Codigo = Codigo
            Me.Nota = Nota
            Me.DataNota = DataNota
            Me.Ordem = Ordem
            Me.ProvaRecuperacao = ProvaRecuperacao
            Me.Nota_PorEquivalencia = Nota_PorEquivalencia
            Me.NomeModulo = NomeModulo
            Me.CargaHoraria = CargaHoraria
            Me.FK_SituacaoModulo = FK_SituacaoModulo
            Me.DataSituacaoModulo = DataSituacaoModulo
        End Sub

        ''' <summary>A module still open: no grade yet and not credited by equivalence.</summary>
        Public Function EstaPorCompletar() As Boolean
            ' Nota = 0 is an exact Double comparison. A grade of 0 with Nota_PorEquivalencia False
            ' gives True, and a grade of 0 with equivalence True gives False. Any nonzero grade,
            ' such as 12.5, gives False whatever the equivalence flag says.
            Return Nota = 0 AndAlso Not Nota_PorEquivalencia
        End Function

    End Class
End Namespace
