Namespace DALDTOs
    ''' <summary>
    ''' A student's grade in a module as the teacher of the subject sees it.
    ''' </summary>
    Public Class DTOModulosDisciplinaProfessor

        Public Property Pk_LinhaMatriculaModulo As Integer
        Public Property Codigo As String
        ''' <summary>
        ''' This class has no EstaPorCompletar helper, unlike DTOMatriculaDeAlunoEmModulo. A caller
        ''' needing the open-module test must itself check Nota = 0 and Not Nota_PorEquivalencia.
        ''' </summary>
        Public Property Nota As Double
        Public Property DataNota As String
        Public Property Ordem As Integer
        Public Property ProvaRecuperacao As Boolean
        Public Property Nota_PorEquivalencia As Boolean

        ''' <summary>
        ''' All seven values are required and copied unchanged. DataNota stays a string.
        ''' </summary>
        Public Sub New(ByVal Pk_LinhaMatriculaModulo As Integer, ByVal Codigo As String, ByVal Nota As Double, ByVal DataNota As String, ByVal Ordem As Integer, ByVal ProvaRecuperacao As Boolean, ByVal Nota_PorEquivalencia As Boolean)
            Me.Pk_LinhaMatriculaModulo = Pk_LinhaMatriculaModulo
            Me.Codigo = Codigo
            Me.Nota = Nota
            Me.DataNota = DataNota
            Me.Ordem = Ordem
            Me.ProvaRecuperacao = ProvaRecuperacao
            Me.Nota_PorEquivalencia = Nota_PorEquivalencia
        End Sub

    End Class
End Namespace
