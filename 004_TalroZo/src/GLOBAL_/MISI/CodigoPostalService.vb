' Looks up, creates and updates postal code rows of T_Codigos_Postai, keyed by a four-digit part
' (cod4, Codigo), a three-digit part (cod3, CP3) and a locality name. The GetID overloads query
' with the DB builder and read the first Id cell, and the three-argument overload falls back from
' the exact pair to a match on cod4 and then locality. GetExistingIdOrInsert and Upsert reuse
' GetID before Update saves the record. GetCodigoPostal and CachedLoader copy a record into
' CodigoPostal.
Imports InovarDal.DALMISI
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data


Namespace GLOBAL_.MISI
	Public Class CodigoPostalService

		''' <summary>
		''' Efetuar distinct para carregar apenas as localidades distintas, evitando os casos onde dá para identificar pelo código postal
		''' </summary>
		Public Function GetAllLocalidades() As List(Of String)

			' Grouping by Localidade under the alias "L" merges repeats in the query, and the
			' ascending sort gives an alphabetical list.
			Using tblLocalidades As DataTable = DB.Select(Group(T_Codigos_Postai.LocalidadeColumn, "L")).From(T_Codigos_Postai.Schema).OrderAsc(T_Codigos_Postai.Columns.Localidade).ExecuteDataSet.Tables(0)

				Return tblLocalidades.Distinct(Of String)("L") ' remover qualquer repetição porque a coluna Localidade de Codigos_Postais não tem indice único.

			End Using

		End Function

		Public Function IsOldCode(cod3 As String) As Boolean
			' True when the trimmed text is not numeric, e.g. "AB1" gives True while " 123 " gives
			' False.
			Return Not IsNumeric(Trim(cod3))
		End Function

		Public Function GetID(cod4 As String, cod3 As String) As Integer
			Using codigos As DataTable = _
				DB _
				.Select(T_Codigos_Postai.Columns.Id) _
				.From(T_Codigos_Postai.Schema) _
				.Where(T_Codigos_Postai.Columns.Codigo).IsEqualTo(cod4) _
				.And(T_Codigos_Postai.Columns.CP3).IsEqualTo(cod3) _
				.ExecuteDataSet().Tables(0)

				Return codigos.FirstCell(Of Integer)(0)

			End Using
		End Function

		Public Function GetID(cod4 As String) As Integer
			Using codigos As DataTable = _
				DB _
				.Select(T_Codigos_Postai.Columns.Id) _
				.From(T_Codigos_Postai.Schema) _
				.Where(T_Codigos_Postai.Columns.Codigo).IsEqualTo(cod4) _
				.ExecuteDataSet().Tables(0)

				Return codigos.FirstCell(Of Integer)(0)

			End Using
		End Function

		Public Function GetID(cod4 As String, cod3 As String, localidade As String) As Integer

			Dim idFound As Integer = GetID(cod4, cod3)

			' An exact cod4 and cod3 match wins, and only an id above zero counts as found.
			If idFound > 0 Then Return idFound

			' tentar obter com a localidade:
			Dim codigos As DataTable = _
					DB _
					.Select(T_Codigos_Postai.Columns.Id, T_Codigos_Postai.Columns.Localidade) _
					.From(T_Codigos_Postai.Schema) _
					.Where(T_Codigos_Postai.Columns.Codigo).IsEqualTo(cod4) _
					.ExecuteDataSet().Tables(0)

			If codigos.Rows.Count = 0 Then Return 0 ' não existe! 

			' With a single row for this cod4, its Id is returned without checking the locality.
			If codigos.Rows.Count = 1 Then Return codigos.FirstCell(Of Integer)(0)

			For Each row As DataRow In codigos.Rows

				Dim found As String = row.Try(T_Codigos_Postai.Columns.Localidade)

				' Only the stored value is trimmed, so a stored "Porto " matches "Porto", but a
				' padded argument would not match.
				If Trim(found) = localidade Then
					Return row.Try(T_Codigos_Postai.Columns.Id, 0)
				End If

			Next

			' Several rows share cod4, but none has this locality.
			Return 0

		End Function

		''' <summary>
		''' Usado para código postais do utilizador. Não verifica se com localidade.
		''' </summary>
		Public Function GetExistingIdOrInsert(cod4 As String, cod3 As String, localidade As String, UtilizadorLOG As String) As Integer
			Dim retID As Integer = GetID(cod4, cod3)
			If retID = 0 Then
				Return Upsert(cod4, cod3, localidade, UtilizadorLOG)
			Else
				Return retID
			End If

		End Function

		Public Function Upsert(cod4 As String, cod3 As String, localidade As String, UtilizadorLOG As String) As Integer
			' The id that GetID returns for the pair decides which record Update loads before it
			' overwrites the fields.
			Return Update(GetID(cod4, cod3), cod4, cod3, localidade, UtilizadorLOG)
		End Function

		Private Function Update(id As Integer, cod4 As String, cod3 As String, localidade As String, UtilizadorLOG As String) As Integer
			' All three fields are replaced and saved under UtilizadorLOG, and the Id is read
			' after Save.
			Dim codigo As New T_Codigos_Postai(id)
			codigo.Codigo = cod4
			codigo.CP3 = cod3
			codigo.Localidade = localidade
			codigo.Save(UtilizadorLOG)
			Return codigo.Id
		End Function

		Public Function GetCodigoPostal(id As Integer) As CodigoPostal

			Dim codigo As New T_Codigos_Postai(id)

			Return New CodigoPostal With _
			{
				.Id = id,
				.Codigo4Dig = codigo.Codigo,
				.Codigo3Dig = codigo.CP3,
				.Localidade = codigo.Localidade
			}
		End Function


		Public Class CodigoPostal
			Public Property Id As Integer
			Public Property Codigo4Dig As String
			Public Property Codigo3Dig As String
			Public Property Localidade As String

		End Class

		Public Function GetLocalidade(cod4 As String, cod3 As String) As String ' metodo para o portal de pais, pre-inscrição...
			Dim cpID As Integer = GetID(cod4, cod3)
			' The locality comes from whatever record the id for the pair loads.
			Dim cp As CodigoPostal = GetCodigoPostal(cpID)
			Return cp.Localidade
		End Function


		Public Class CachedLoader

			Private cached As Generic.Dictionary(Of Integer, CodigoPostal)

			Public Sub New()
				cached = New Generic.Dictionary(Of Integer, CodigoPostal)
			End Sub

			Public Function GetCodigoPostal(id As Integer) As CodigoPostal

				' The first request for an id loads and stores a copy. Later calls return that
				' same instance, so changes to it are seen by every user of this loader.
				If Not cached.ContainsKey(id) Then

					Dim codigo As New T_Codigos_Postai(id)

					cached(id) = New CodigoPostal With _
					{
						.Id = id,
						.Codigo4Dig = codigo.Codigo,
						.Codigo3Dig = codigo.CP3,
						.Localidade = codigo.Localidade
					}

				End If

				Return cached(id)
			End Function

		End Class


	End Class
End Namespace
