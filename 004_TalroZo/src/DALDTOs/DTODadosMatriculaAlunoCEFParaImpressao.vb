' Carries one pupil's enrolment data for printing: the enrolment and class keys plus completion
' date, diploma date and a text field, all set once through the single constructor.
Namespace DALDTOs
    Public Class DTODadosMatriculaAlunoCEFParaImpressao
        Property PK_Matricula As Integer

        Property DataConclusao As String

        Property DataDiploma As String

        Property TransitaExtenso As String

        Property PK_Turma As Integer

        Public Sub New(pkMatricula As Integer, dataConclusao As String, dataDiploma As String, transitaextenso As String, PK_Turma As Integer)
            Me.PK_Matricula = pkMatricula
            Me.DataConclusao = dataConclusao
            Me.DataDiploma = dataDiploma
            Me.TransitaExtenso = transitaextenso
            Me.PK_Turma = PK_Turma
        End Sub

    End Class
End Namespace
