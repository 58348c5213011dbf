' Normalizes the issuing-country fields of student, parent and guardian records by document type.
' Types 1, 4 and 5 force 620, types 3 and 55 keep the given country with negatives clamped to 0,
' and any other type yields 0 and marks the field as having no value. Every record overload does
' nothing unless SeAplica passes. The two-argument guardian overloads clear the country when the
' document type changed, then delegate.
Imports System.Web.Configuration

Namespace GLOBAL_
Public NotInheritable Class PaisEmissorDocumento

	Public Const Portugal As Integer = 620

	''' <summary>
	''' Lazy computes the culture check once per process, so configuration changes after the first
	''' call are not seen.
	''' </summary>
	Private Shared ReadOnly _seAplica As New Lazy(Of Boolean)(AddressOf CalculaSeAplica)


	Private Sub New()
	End Sub


	Public Shared Function SeAplica() As Boolean
		Return _seAplica.Value
	End Function


	Private Shared Function CalculaSeAplica() As Boolean
		Dim cultura As String = ""
		Try
			' Any failure reading configuration is swallowed, leaving cultura empty so the country
			' fallback below decides.
			Dim c As GlobalizationSection = TryCast(WebConfigurationManager.GetSection("system.web/globalization"), GlobalizationSection)
			If c IsNot Nothing Then cultura = c.UICulture
		Catch ex As Exception
		End Try
		If String.IsNullOrEmpty(cultura) Then
			Return Culture.GetCountry() = Culture.Country.Portugal
		Else
			cultura = cultura.ToLower()
			' Any configured culture except pt-br or es-mx applies. For example, "pt-PT"
			' lowercases to "pt-pt" and returns True.
			Return Not cultura.Contains("pt-br") AndAlso Not cultura.Contains("es-mx")
		End If
	End Function


	Public Shared Function TemPaisFixo(ByVal tipoDoc As Integer) As Boolean
		Select Case tipoDoc
			Case 1, 4, 5
				Return True
		End Select
		Return False
	End Function


	Public Shared Function TemPaisEscolhido(ByVal tipoDoc As Integer) As Boolean
		Select Case tipoDoc
			Case 3, 55
				Return True
		End Select
		Return False
	End Function


	Public Shared Function Aplica(ByVal tipoDoc As Integer, ByVal paisIndicado As Integer) As Integer
		If TemPaisFixo(tipoDoc) Then
			Return Portugal
		ElseIf TemPaisEscolhido(tipoDoc) Then
			' Example: tipoDoc 3 with paisIndicado -1 returns 0, which the record overloads treat
			' as no value.
			Return Math.Max(paisIndicado, 0)
		Else
			Return 0
		End If
	End Function


	Public Shared Sub AplicaAluno(ByVal aluno As InovarDal.DALIDENT.IdentAluno)
		Aplica(aluno)
	End Sub


	Public Shared Sub Aplica(ByVal aluno As InovarDal.DALIDENT.IdentAluno)
		If Not SeAplica() Then Return
		aluno.Id_PaisEmissorDoc = Aplica(aluno.Id_TipoDocIdent, aluno.Id_PaisEmissorDoc)
		' The HasValue flag is only cleared here, never set.
		If aluno.Id_PaisEmissorDoc = 0 Then aluno.Id_PaisEmissorDocHasValue = False
		aluno.Id_PaisEmissorDoc_Pai = Aplica(aluno.IdTipoDocPai, aluno.Id_PaisEmissorDoc_Pai)
		If aluno.Id_PaisEmissorDoc_Pai = 0 Then aluno.Id_PaisEmissorDoc_PaiHasValue = False
		aluno.Id_PaisEmissorDoc_Mae = Aplica(aluno.IdTipoDocMae, aluno.Id_PaisEmissorDoc_Mae)
		If aluno.Id_PaisEmissorDoc_Mae = 0 Then aluno.Id_PaisEmissorDoc_MaeHasValue = False
	End Sub


	Public Shared Sub Aplica(ByVal ee As InovarDal.DALIDENT.EncarregadoEducacao)
		If Not SeAplica() Then Return
		ee.Fk_PaisEmissorDoc = Aplica(ee.IdTipoDoc, ee.Fk_PaisEmissorDoc)
		If ee.Fk_PaisEmissorDoc = 0 Then ee.Fk_PaisEmissorDocHasValue = False
	End Sub


	Public Shared Sub Aplica(ByVal ee As BriteRix.DAL.EncarregadoEducacao)
		If Not SeAplica() Then Return
		ee.Fk_PaisEmissorDoc = Aplica(ee.TipoDocumentoIdentificacao, ee.Fk_PaisEmissorDoc)
		If ee.Fk_PaisEmissorDoc = 0 Then ee.Fk_PaisEmissorDocHasValue = False
	End Sub


	Public Shared Sub Aplica(ByVal ee As InovarDal.DALIDENT.EncarregadoEducacao, ByVal tipoDocAnterior As Integer)
		If Not SeAplica() Then Return
		' Zeroing before delegating means a change to type 3 or 55 drops the country chosen for
		' the old type.
		If ee.IdTipoDoc <> tipoDocAnterior Then ee.Fk_PaisEmissorDoc = 0
		Aplica(ee)
	End Sub


	Public Shared Sub Aplica(ByVal ee As BriteRix.DAL.EncarregadoEducacao, ByVal tipoDocAnterior As Integer)
		If Not SeAplica() Then Return
		If ee.TipoDocumentoIdentificacao <> tipoDocAnterior Then ee.Fk_PaisEmissorDoc = 0
		Aplica(ee)
	End Sub

End Class
End Namespace
