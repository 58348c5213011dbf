' Reads the embedded Freguesias.csv when the object is built and turns each semicolon-separated
' line into a record in the public list l. Only lines with a non-empty fourth field are kept. Save
' then hands l to UniaoDeFreguesiasUpdate over the "SubSonicProvider" connection.
Imports MilaLia.Core

Public Class UniaoFreguesiasMisi

    Public l As New List(Of UniaoDeFreguesiasUpdate.Freguesia)

    Public Sub LoadFreguesias()
        Dim dados As String
        Dim body As String = EmbeddedResourceLoader.LoadEmbeddedText("Freguesias.csv")

        ' Splitting on CR alone leaves the LF of a CRLF line at the start of the next row. The
        ' untrimmed row is passed on, and GetFreguesia strips CR and LF from each field.
        For Each row As String In body.Split(vbCr.ToCharArray())
            dados = Trim(row)
            If dados = "" Then Continue For
            Dim freguesia As UniaoDeFreguesiasUpdate.Freguesia = Me.GetFreguesia(row)
            If freguesia IsNot Nothing Then l.Add(freguesia)
        Next
    End Sub

    Private Function GetFreguesia(ByVal dados As String) As UniaoDeFreguesiasUpdate.Freguesia
        Dim ldados() As String, Cod_Freguesia As String, NomeFreguesia As String, DesignacaoSimplificada As String, Observacoes As String
        ldados = dados.Split(";".ToCharArray())
        ' A line without a semicolon yields one element and is skipped.
        If ldados.Length <= 1 Then Return Nothing
        Cod_Freguesia = "" : NomeFreguesia = "" : DesignacaoSimplificada = "" : Observacoes = ""

        Try
            ' The field order is code;name;simplified name;observations. For example, "0101;A;B;C"
            ' fills all four fields.
            If ldados.Length >= 1 Then Cod_Freguesia = Trim(Replace(Replace(ldados(0), vbLf, ""), vbCr, ""))
            If ldados.Length >= 2 Then NomeFreguesia = Trim(Replace(Replace(ldados(1), vbLf, ""), vbCr, ""))
            If ldados.Length >= 3 Then DesignacaoSimplificada = Trim(Replace(Replace(ldados(2), vbLf, ""), vbCr, ""))
            If ldados.Length >= 4 Then Observacoes = Trim(Replace(Replace(ldados(3), vbLf, ""), vbCr, ""))
            ' Rows with fewer than four fields or an empty fourth field return Nothing, so they
            ' never reach Save.
            If String.IsNullOrEmpty(Observacoes) Then Return Nothing
        Catch ex As Exception
        End Try

        Dim l As New UniaoDeFreguesiasUpdate.Freguesia
        l.Cod_Freguesia = Cod_Freguesia
        l.Freguesia = NomeFreguesia
        l.DesignacaoSimplificada = DesignacaoSimplificada
        l.Observacoes = Observacoes
        Return l
    End Function

    Public Sub Save()
        Dim uf As New UniaoDeFreguesiasUpdate("SubSonicProvider")
        uf.Save(l)
    End Sub

    Public Sub New()
        LoadFreguesias()
    End Sub
End Class
