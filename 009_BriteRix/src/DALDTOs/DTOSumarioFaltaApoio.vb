Namespace DALDTOs
    ''' <summary>
    ''' One student's absence in a support lesson (SumarioFaltaApoioIndividual), with the student's
    ''' situation and whether the support has ended.
    ''' </summary>
    Public Class DTOSumarioFaltaApoio

        Public Property PK_SumarioFaltaApoio As Integer
        Public Property FK_Aluno As Integer
        Public Property Nome As String
        Public Property FK_TipoFalta As Integer
        Public Property FK_Disciplina As Integer
        ''' <summary>
        ''' DataFalta is a Date while HoraInicio and HoraTermo are strings, so the time of the
        ''' absence is not combined with its date here.
        ''' </summary>
        Public Property DataFalta As Date
        ''' <summary>
        ''' FK_SumarioApoio is only an integer key. The object holds no reference back to the
        ''' DTOSumarioApoioIndividual whose ListaFaltas may contain it.
        ''' </summary>
        Public Property FK_SumarioApoio As Integer
        Public Property IdSituacao As Integer
        Public Property AbreviaturaSituacao As String
        Public Property HoraInicio As String
        Public Property HoraTermo As String
        Public Property Terminado As Boolean

        ''' <summary>
        ''' Copies twelve positional values unchanged. FK_Aluno, FK_TipoFalta and FK_Disciplina are
        ''' all Integers, so passing them in the wrong order still compiles and silently swaps the
        ''' keys.
        ''' </summary>
        Public Sub New(ByVal PK_SumarioFaltaApoio As Integer, ByVal FK_Aluno As Integer, ByVal Nome As String, ByVal FK_TipoFalta As Integer, ByVal FK_Disciplina As Integer, ByVal DataFalta As Date,
                       ByVal FK_SumarioApoio As Integer, ByVal IdSituacao As Integer, ByVal AbreviaturaSituacao As String, ByVal HoraInicio As String, ByVal HoraTermo As String, ByVal Terminado As Boolean)
            Me.PK_SumarioFaltaApoio = PK_SumarioFaltaApoio
            Me.FK_Aluno = FK_Aluno
            Me.Nome = Nome
            Me.FK_TipoFalta = FK_TipoFalta
            Me.FK_Disciplina = FK_Disciplina
            Me.DataFalta = DataFalta
            Me.FK_SumarioApoio = FK_SumarioApoio
            Me.IdSituacao = IdSituacao
            Me.AbreviaturaSituacao = AbreviaturaSituacao
            Me.HoraInicio = HoraInicio
            Me.HoraTermo = HoraTermo
            Me.Terminado = Terminado
        End Sub

    End Class
End Namespace
