' Describes a food-supplement record for one school, cycle and escalão. It keeps both the integer
' ids and the display names, plus student and supplement totals. The constructor copies all ten
' arguments directly.
Namespace DALDTOsSASE
Public Class DTOSuplementosAlimentares

	Public Property PK_SuplementoAlimentar As Integer
	Public Property FK_EscolaAgrup As Integer
	Public Property Nome_Escola As String
	Public Property Ciclo As Integer
    Public Property Nome_Ciclo As String
	Public Property Escalao As Integer
    Public Property Nome_Escalao As String

    Public Property Tortal_Alunos As Integer
    Public Property Total_Suplementos As Integer
    ''' <summary>
    ''' The property name begins with an underscore, so its backing field is __CodigoMISI. The
    ''' constructor's _CodigoMISI assignment therefore goes through the property.
    ''' </summary>
    Public Property _CodigoMISI As String

	''' <summary>
	''' Parameters after the first carry no ByVal keyword, and VB passes them by value by default.
	''' </summary>
	Public Sub New(ByVal PKSuplementoAlimentar As Integer, FKEscolaAgrup As Integer, NomeEscola As String, idCiclo As Integer, NomeCiclo As String, idEscalao As Integer, NomeEscalao As String, TotalAlunos As Integer, TotalSuplementos As Integer, CodigoMISI As String)
		_PK_SuplementoAlimentar = PKSuplementoAlimentar
        _FK_EscolaAgrup = FKEscolaAgrup
        _Nome_Escola = NomeEscola
		_Ciclo = idCiclo
        _Nome_Ciclo = NomeCiclo
        _Escalao = idEscalao
        _Nome_Escalao = NomeEscalao
        _Tortal_Alunos = TotalAlunos
        _Total_Suplementos = TotalSuplementos
        _CodigoMISI = CodigoMISI
    End Sub

End Class
End Namespace
