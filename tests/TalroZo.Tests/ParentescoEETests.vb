Imports TalroZo.GLOBAL_

Public Class ParentescoEETests

    <Fact>
    Public Sub AKinshipTextIsReadOnlyAsTheKinshipItNames()
        ' The text is trimmed before it is matched. A kinship that is not in the list, such as
        ' godmother or teacher, reads as 0.
        Assert.Equal(2, ParentescoEE.DoTexto(" Mãe "))
        Assert.Equal(9, ParentescoEE.DoTexto("Próprio"))
        Assert.Equal(0, ParentescoEE.DoTexto("Madrinha"))
        Assert.Equal(0, ParentescoEE.DoTexto("Professor"))
    End Sub

End Class
