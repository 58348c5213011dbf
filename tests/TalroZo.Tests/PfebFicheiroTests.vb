Imports TalroZo.EnsinoBasico

Public Class PfebFicheiroTests

    <Fact>
    Public Sub APfebStudentLineIsReadByItsColumnsAndUnknownCodesTakeTheirDefaults()
        Dim linha = "123456789" & "0ZZ4" & "7" & "maria da silva".PadRight(60) & "20100315" & "x" & "3" & "9A".PadRight(6)
        Dim aluno As New PFEB_Helper.Alunos_txt()

        Assert.Equal("1234567890ZZ4", aluno.GetNumAndCheckBI(linha))
        Assert.Equal("1", aluno.GetTipoBI(linha))
        Assert.Equal("MARIA DA SILVA", aluno.GetNome(linha))
        Assert.Equal("20100315", aluno.GetDataNasc(linha))
        Assert.Equal("M", aluno.GetSexo(linha))
        Assert.Equal("3", aluno.GetTipoAluno(linha))
        Assert.True(aluno.GetIsAlunoExterno(linha))
        Assert.Equal("9A", aluno.GetTurma(linha))
        ' A line that ends before a field reads it as blank, and a blank pupil type counts as internal.
        Assert.Equal("", aluno.GetNome("123"))
        Assert.False(aluno.GetIsAlunoExterno("123"))
    End Sub

End Class
