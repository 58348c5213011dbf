' Holds one student's evaluation for a module on an enrolment line, set through the constructor:
' name, certification flag, optional date, descriptive text, process number, student key and a
' habilitation flag. Training percentage, training and absence hours, order, enrolment and
' situation ids and the course end date are settable properties that the constructor leaves at
' their defaults.
Imports Newtonsoft.Json
Namespace DALDTOs
    Public Class DTOAvaliacaoPorModulo
        Public Property Pk_LinhaMatricula As Integer
        Public Property NomeAluno As String
        Public Property Certificacao As Boolean
        Public Property Data As Nullable(Of DateTime)
        Public Property AvaliacaoDescritiva As String

        Public Property Processo As Integer
        Public Property PKAluno As Integer
        Public Property Habiliacao As Boolean
        Public Property percentagemDeFormacao As Double
        Public Property horasDeFormacao As Double
        Public Property horasDeFalta As Double
        Public Property ordem As Integer

        Public Property idMatricula As Integer
        Public Property idSituacao As Integer
        Public Property dataFinalizacaoCurso As Nullable(Of DateTime)

        ''' <summary>
        ''' The constructor puts numProcesso into Processo, idAluno into PKAluno and fromHabilitacao
        ''' into Habiliacao. The other arguments fill the properties of the same name.
        ''' </summary>
        Public Sub New(ByVal Pk_LinhaMatricula As Integer, ByVal NomeAluno As String, ByVal Certificacao As Boolean, ByVal Data As Nullable(Of DateTime), ByVal AvaliacaoDescritiva As String, numProcesso As Integer, idAluno As Integer, ByVal fromHabilitacao As Boolean)
            Me.Habiliacao = fromHabilitacao
            Me.Processo = numProcesso
            Me.PKAluno = idAluno
            Me.Pk_LinhaMatricula = Pk_LinhaMatricula
            Me.NomeAluno = NomeAluno
            Me.Certificacao = Certificacao
            Me.Data = Data
            Me.AvaliacaoDescritiva = AvaliacaoDescritiva

        End Sub


    End Class
End Namespace
