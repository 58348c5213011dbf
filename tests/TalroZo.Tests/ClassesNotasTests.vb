''' <summary>
''' Checks the basic-education scale from ClassesNotas. There are five levels of one grade each: 1
''' and 2 are not positive and count as failure, 3 is plain success, and 4 and 5 are quality
''' success.
''' </summary>
Public Class ClassesNotasTests

    <Fact>
    Public Sub TheBasicLevelsFailUpToTwoAndCountAsQualityFromFour()
        Dim classes = ClassesNotas.GetNotasBasico()
        Assert.Equal({"1", "2", "3", "4", "5"}, classes.Select(Function(c) String.Join(",", c.Gama)).ToArray())
        Assert.Equal({False, False, True, True, True}, classes.Select(Function(c) c.Positiva).ToArray())
        Assert.Equal({ClassesNotasTipoSucesso.Insucesso, ClassesNotasTipoSucesso.Insucesso, ClassesNotasTipoSucesso.Sucesso,
                      ClassesNotasTipoSucesso.SucessoQualidade, ClassesNotasTipoSucesso.SucessoQualidade}, classes.Select(Function(c) c.TipoSucesso).ToArray())
    End Sub

End Class
