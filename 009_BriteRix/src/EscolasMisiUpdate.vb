' Loads school records from an embedded semicolon-separated resource into a public list when the
' object is constructed. Save then hands the whole list to an EscolasUpdate bound to the named
' provider, so callers can change the list in between.
Imports System.Data.Common
Imports BriteRix.EscolasUpdate
Imports MilaLia.Core


Public Class EscolasMisiUpdate

	Public Sub New()
		LoadEscolas()
	End Sub

	Public l As New List(Of EscolasUpdate.Escola)



#Region "LoadEscolas"

	Sub LoadEscolas()


		Dim s = EmbeddedResourceLoader.LoadEmbeddedText("Escolas_14_15.csv")


		' Splitting on carriage return alone leaves a leading line feed on later rows, which
		' GetEscola strips from each field.
		For Each r As String In s.Split(Chr(13))
			If Trim(r) = "" Then Continue For

			Dim e = GetEscola(r)
			If e Is Nothing Then Continue For

			l.Add(e)
		Next

	End Sub

	Private Function GetEscola(ByVal dados As String) As EscolasUpdate.Escola
		Dim e As EscolasUpdate.Escola
		Dim c() As String = dados.Split(";"c)
		' A row with no semicolon yields Nothing, and the caller skips it.
		If c.Length <= 1 Then Return Nothing
		Dim cod_escola As String = ""
		Dim cod_agrupamento As String = ""
		Dim nome_escola As String = ""
		Dim sede As String = ""
		Dim cod_concelho As String = ""
		Try

			If c.Length >= 1 Then
				cod_escola = Trim(Replace(Replace(c(0), Chr(10), ""), Chr(13), ""))
			End If
			If c.Length >= 2 Then
				cod_agrupamento = Trim(Replace(Replace(c(1), Chr(10), ""), Chr(13), ""))
			End If
			If c.Length >= 3 Then
				nome_escola = Trim(Replace(Replace(c(2), Chr(10), ""), Chr(13), ""))
			End If
			If c.Length >= 4 Then
				sede = Trim(Replace(Replace(c(3), Chr(10), ""), Chr(13), ""))
			End If
			If c.Length >= 5 Then
				cod_concelho = Trim(Replace(Replace(c(4), Chr(10), ""), Chr(13), ""))
			End If

		Catch ex As Exception
		End Try
		e = New EscolasUpdate.Escola
		' A blank or non-numeric first field makes CInt throw outside the Try and ends the load.
		' For "123;;Name", this gives 123 and the next line gives 0.
		e.Cod_Escola = CInt(cod_escola)
		e.Cod_Agrupamento = If(Trim(cod_agrupamento) = "", 0, CInt(cod_agrupamento))
		e.Nome_Escola = nome_escola
		e.Sede = sede
		e.Cod_Concelho = cod_concelho

		Return e
	End Function


#End Region


	Public Sub Save()

		Dim update As New EscolasUpdate("SubSonicProvider")
		update.Save(l)


	End Sub

End Class
