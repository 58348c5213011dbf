Imports InovarDal.DALMISI

Namespace GLOBAL_
''' <summary>
''' Kinship IDs are hard-coded in DoTexto, Sexo and CodigoRCA, so any new ID in the table needs a
''' matching case in each of them.
''' </summary>
Public NotInheritable Class ParentescoEE


	Private Sub New()
	End Sub


	''' <summary>
	''' Retorna a lista de opções oficiais.
	''' Os IDs nunca são reordenados nem reutilizados mesmo que se altere/elimine um parentesco.
	''' </summary>
	''' <remarks>
	''' O ID tem de ser único e pode nunca ser 0. A listagem deverá estar organizada por ordem
	''' alfabética para se tornar mais legível ao utilizador na UI Web e móvel.
	''' </remarks>
	Public Shared Function Lista() As List(Of Item)
		Dim dtb As DataTable = DB _
			.Select(Parentesco_Misi.Columns.Id, Parentesco_Misi.Columns.Parentesco) _
			.From(Parentesco_Misi.Schema) _
			.OrderAsc(Parentesco_Misi.Columns.Parentesco) _
			.ExecuteDataSet().Tables(0)
		Dim itens As New List(Of Item)
		Dim id As Integer
		For Each rw As DataRow In dtb.Rows
			id = CInt(rw.Item(Parentesco_Misi.Columns.Id))
			' Sex comes from the ID, not the database; 9 gets "" here because no student sex is
			' passed.
			itens.Add(New Item() With {
				.ID = id,
				.Descricao = Convert.ToString(rw.Item(Parentesco_Misi.Columns.Parentesco)),
				.Sexo = Sexo(id)
			})
		Next
		Return itens
	End Function


	Public Shared Function Dicionario() As Dictionary(Of Integer, String)
		' ToDictionary throws if the table returns a repeated ID.
		Return Lista().ToDictionary(Function(x) x.ID, Function(x) x.Descricao)
	End Function


	''' <summary>
	''' Retorna '' se o «id» não constar no dicionário.
	''' </summary>
	Public Shared Function Descricao(ByVal id As Integer, ByVal parentescos As IDictionary(Of Integer, String)) As String
		Dim s As String = ""
		If parentescos IsNot Nothing AndAlso parentescos.TryGetValue(id, s) Then
			Return s
		End If
		Return ""
	End Function


	''' <summary>
	''' Obtém exclusivamente a partir do nome do parentesco.
	''' Como o parâmetro foi obtido da UI ou de ficheiros externos, deve tratar-se com cuidado quer
	''' por má digitação quer por potencial maldade de alguns tipos globais.
	''' Retorna 0 se não reconhecer.
	''' </summary>
	Public Shared Function DoTexto(ByVal texto As String) As Integer
		If String.IsNullOrWhiteSpace(texto) Then
			Return 0
		End If
		Dim t As String = texto.Trim().ToLower()
		If t = "pai" Then
			Return 1
		ElseIf t = "mãe" OrElse t = "mae" OrElse System.Text.Encoding.UTF8.GetString(System.Text.Encoding.Default.GetBytes(texto)).Trim().ToLower() = "mãe" Then
			Return 2
		Else
			' The same input is re-encoded in the system default encoding and read back as UTF-8,
			' so accented names whose bytes were decoded in the wrong encoding can still match.
			Dim tUtf As String = System.Text.Encoding.UTF8.GetString(System.Text.Encoding.Default.GetBytes(texto)).Trim().ToLower()
			' This is tested before avó, so text starting with the unaccented "avo" always gives
			' 3.
			If t.StartsWith("avô") OrElse t.StartsWith("avo") OrElse tUtf = "avô" Then
				Return 3
			ElseIf t.StartsWith("avó") OrElse t.StartsWith("ava") OrElse tUtf = "avó" Then
				Return 4
			ElseIf t = "tio" Then
				Return 5
			ElseIf t = "tia" Then
				Return 6
			ElseIf t = "irmão" OrElse tUtf = "irmão" Then
				Return 7
			ElseIf t = "irmã" OrElse tUtf = "irmã" Then
				Return 8
			ElseIf t.StartsWith("primo") Then
				Return 14
			ElseIf t.StartsWith("prima") Then
				Return 15
			ElseIf t.StartsWith("prim") Then
				Return 11
			ElseIf t = "próprio" OrElse t = "proprio" OrElse tUtf = "próprio" Then
				Return 9
			ElseIf t = "tutor" Then
				Return 10
			ElseIf t = "outro" Then
				Return 11
			Else
				Return 0
			End If
		End If
	End Function


	''' <summary>
	''' Unificação dos campos sexo do «EncarregadoEducacao» ao qual se adicionou o sexo do aluno quando o
	''' parentesco é próprio uma vez que representa situações de sexo desconhecido e iguais ao do aluno.
	''' Dado o parentesco próprio representar sexo não determinado, a normalização para o identifador do sexo
	''' na tabela de sexos foi proposital e excluiu-se da tabela dos parentescos.
	''' </summary>
	''' <returns>
	''' Devolve a sigla do sexo visto como texto.
	''' </returns>
	Public Shared Function Sexo(ByVal id As Integer, Optional ByVal sexoAluno As String = "") As String
		Select Case id
			Case 1, 3, 5, 7, 14
				Return "M"
			Case 2, 4, 6, 8, 15
				Return "F"
			Case 9
				' os parentescos anteriores assumem sempre valores consistentes e em única solução
				' mas o âmbito «próprio» obriga a entrar com o sexo do aluno quando este não está ainda
				' visível no momento em que se quer obter o sexo do encarregado
				Return If(sexoAluno, "")
			' IDs 10 and 11 and unknown IDs have no sex.
			Case Else
				Return ""
		End Select
	End Function


	''' <summary>
	''' Enquanto o ID é levemente sincronizado com a criação de itens novos entre instalações OP, a
	''' sigla do parentesco é mais resistente às ações dos administradores da coisa.
	''' </summary>
	Public Shared Function CodigoRCA(ByVal id As Integer) As String
		' IDs 12 and 13 have no code and give "", the same as unknown IDs.
		Select Case id
			Case 1
				Return "PAI"
			Case 2
				Return "MAE"
			Case 3
				Return "AVO"
			Case 4
				Return "AVA"
			Case 5
				Return "TIO"
			Case 6
				Return "TIA"
			Case 7
				Return "IMO"
			Case 8
				Return "IMA"
			Case 9
				Return "PRP"
			Case 10
				Return "TUT"
			Case 11
				Return "OTR"
			Case 14
				Return "PRO"
			Case 15
				Return "PRA"
			Case Else
				Return ""
		End Select
	End Function


	''' <param name="uParentescos">Dicionário de parentescos dos cuidadores atribuídos aos utilizadores.</param>
	Public Shared Function ParaUParentesco(ByVal id As Integer, ByVal parentescosEE As IDictionary(Of Integer, String), ByVal uParentescos As IDictionary(Of Integer, String)) As Integer
		Return UParentescoPelaDescricao(Descricao(id, parentescosEE), uParentescos)
	End Function

	''' <param name="descricao">Descrição do parentesco do EE quando o documento de identificação pertence à pessoa relacionada.</param>
	''' <param name="uParentescos">Dicionário de parentescos dos cuidadores atribuídos aos utilizadores.</param>
	Public Shared Function UParentescoPelaDescricao(ByVal descricao As String, ByVal uParentescos As IDictionary(Of Integer, String)) As Integer
		If uParentescos Is Nothing Then
			Return 0
		End If
		' An exact case-insensitive match returns at once. Otherwise the result is the first
		' accent-insensitive match, then the first "outro" entry, then 0. "First" follows the
		' dictionary's enumeration order. An empty description skips both matches and yields
		' "outro".
		Dim d As String = Minusculas(descricao)
		Dim sa As String = SemAcentos(d)
		Dim idSA As Integer = 0
		Dim idOutro As Integer = 0
		For Each kv As KeyValuePair(Of Integer, String) In uParentescos
			Dim desc As String = Minusculas(kv.Value)
			If d <> "" AndAlso desc = d Then
				Return kv.Key
			End If
			If idSA = 0 AndAlso sa <> "" AndAlso SemAcentos(desc) = sa Then
				idSA = kv.Key
			End If
			If idOutro = 0 AndAlso desc = "outro" Then
				idOutro = kv.Key
			End If
		Next
		Return If(idSA <> 0, idSA, idOutro)
	End Function


	Private Shared Function Minusculas(ByVal texto As String) As String
		If String.IsNullOrWhiteSpace(texto) Then
			Return ""
		Else
			' FormC makes composed and decomposed accented letters compare equal.
			Return texto.Trim().ToLowerInvariant().Normalize(System.Text.NormalizationForm.FormC)
		End If
	End Function


	Private Shared Function SemAcentos(ByVal texto As String) As String
		If String.IsNullOrWhiteSpace(texto) Then
			Return ""
		Else
			' FormD splits "ó" into "o" plus a non-spacing mark, which is then dropped, so "avó"
			' becomes "avo".
			Dim decomposto As String = texto.Normalize(System.Text.NormalizationForm.FormD)
			Dim bd As New System.Text.StringBuilder()
			For Each c As Char In decomposto
				If Not Globalization.CharUnicodeInfo.GetUnicodeCategory(c) = Globalization.UnicodeCategory.NonSpacingMark Then
					bd.Append(c)
				End If
			Next
			Return bd.ToString()
		End If
	End Function



	Public Class Item
		Public Property ID As Integer
		Public Property Descricao As String
		Public Property Sexo As String
	End Class


End Class
End Namespace
