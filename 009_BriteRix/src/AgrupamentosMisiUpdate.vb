' Reads agrupamento rows from an embedded semicolon-separated resource during construction and
' turns each row into an Agrupamento holding code, name and concelho code. Save then hands the
' accumulated list to AgrupamentosUpdate in one call, so it can follow New directly.
Imports BriteRix.AgrupamentosUpdate
Imports MilaLia.Core

Public Class AgrupamentosMisiUpdate

    Dim l As List(Of Agrupamento) = New List(Of Agrupamento)

    Sub LoadAgrupamentos()

        Dim s As String = EmbeddedResourceLoader.LoadEmbeddedText("Agrupamentos_14_15.csv")

        ' Splitting on CR alone leaves the LF of a CRLF ending at the start of the next line,
        ' which is why GetAgrupamento strips LF from each field.
        For Each linha As String In s.Split(Chr(13))

            If Trim(linha) = "" Then
                Continue For
            End If

            Dim a As Agrupamento = GetAgrupamento(linha)

            If Not a Is Nothing Then
                l.Add(a)
            End If
        Next

    End Sub

    Private Function GetAgrupamento(ByVal dados As String) As Agrupamento


        Dim vs As String() = dados.Split(";")

        ' A row with no semicolon yields Nothing and is skipped, so "\nA1;Org" gives code A1, name
        ' Org and an empty concelho code, while a bare "A1" is dropped.
        If vs.Length <= 1 Then
            Return Nothing
        End If

        Dim ag As String = ""
        Dim org As String = ""
        Dim conc As String = ""

        Try
            If vs.Length >= 1 Then
                ag = Trim(Replace(Replace(vs(0), Chr(10), ""), Chr(13), ""))
            End If

            If vs.Length >= 2 Then
                org = Trim(Replace(Replace(vs(1), Chr(10), ""), Chr(13), ""))
            End If

            If vs.Length >= 3 Then
                conc = Trim(Replace(Replace(vs(2), Chr(10), ""), Chr(13), ""))
            End If

        Catch ex As Exception
        End Try

        Return New Agrupamento() With {.Cod_Agrupamento = ag, .Nome_Agrupamento = org, .Cod_Concelho = conc}
    End Function

    Sub Save()
        Dim e As AgrupamentosUpdate = New AgrupamentosUpdate("SubSonicProvider")
        e.Save(l)
    End Sub

    Public Sub New()
        LoadAgrupamentos()
    End Sub

End Class
