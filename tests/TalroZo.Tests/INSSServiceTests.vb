Imports TalroZo.DALDTOsPESSOAL
Imports TalroZo.Pessoal

''' <summary>The INSS file (Pessoal.INSSService): the semicolon-separated export lines.</summary>
Public Class INSSServiceTests

    <Fact>
    Public Sub AnObservationWithASemicolonAndALineBreakStaysOneLineOfEightFields()
        Dim F As New DTOLinhaFicheiroINSS(0, 0, 0, 0, 1, "Ana", "123456789", 30, 1000, 0, 0, "0", "", "", "baixa; volta" & vbCrLf & "dia 3", False, "", 3, 8, 30, 80)
        Dim Linhas As String() = (New INSSService).CriaFicheiroExportacaoINSS(New List(Of DTOLinhaFicheiroINSS) From {F}).ToString().Split({ChrW(13), ChrW(10)}, StringSplitOptions.RemoveEmptyEntries)
        Assert.Single(Linhas)
        Assert.Equal(8, Linhas(0).Split(";"c).Length)
    End Sub

End Class
