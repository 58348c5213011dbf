' Lookup row shaped like D_Nacionalidade, with a converter that builds one from a D_Nacionalidade.
Imports ServiceStack.DataAnnotations

Namespace BELVONO.V2.Entidades

  Public Class D_Naturalidade

    <PrimaryKey()>
    Public Property IdNaturalidade As Integer
    <System.ComponentModel.DataAnnotations.StringLength(255)>
    Public Property Naturalidade As String
    Public Property Ordem As Integer
    <System.ComponentModel.DataAnnotations.StringLength(5)>
    Public Property Sigla As String

    ''' <summary>
    ''' Copies all four fields one to one, so the new row keeps the source's key; passing Nothing
    ''' throws a NullReferenceException.
    ''' </summary>
    Public Shared Function FromNacionalidade(nacio As D_Nacionalidade) As D_Naturalidade
      Return New D_Naturalidade With {
        .IdNaturalidade = nacio.IdNacionalidade,
        .Naturalidade = nacio.Nacionalidade,
        .Ordem = nacio.Ordem,
        .Sigla = nacio.Sigla
      }
    End Function


  End Class

End Namespace
