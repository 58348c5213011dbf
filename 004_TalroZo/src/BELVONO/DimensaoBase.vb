' Lookup records that share an integer Id, a Descricao capped at 255 characters and an Ordem sort
' value. DimensaoBase's generic factories fill those three fields on any subclass with a
' parameterless constructor. D_Sexo and D_AnoLetivo add shared helpers that produce default rows,
' Ids and display text. D_Naturalidade inherits D_Nacionalidade's Sigla and can be copied from
' one.
Imports ServiceStack.DataAnnotations
Imports System.ComponentModel.DataAnnotations

Namespace BELVONO

Public Class DimensaoBase

    <PrimaryKey>
    Public Property Id As Integer

    <StringLength(255)>
    Public Property Descricao As String

    Public Property Ordem As Integer


    Public Shared Function CreateInstance(Of T As {DimensaoBase, New})(id As Integer, descricao As String) As T
        ' Reuses id as Ordem, so rows sort by key unless an order is given: CreateInstance(Of
        ' D_Curso)(7, "x") gets Ordem 7.
        Return CreateInstance(Of T)(id, descricao, id)
    End Function

    Public Shared Function CreateInstance(Of T As {DimensaoBase, New})(id As Integer, descricao As String, ordem As Integer) As T
        Dim e As T = Activator.CreateInstance(Of T)()
        e.Id = id
        e.Descricao = descricao
        e.Ordem = ordem
        Return e
    End Function

    Public Shared Function CreateEmpty(Of T As {DimensaoBase, New})() As T
        ' The Id 0 placeholder is what GetDefaults puts first.
        Return CreateInstance(Of T)(0, "", 0)
    End Function
End Class

Public Class D_Sexo
    Inherits DimensaoBase

    <StringLength(5)>
    Public Property Sigla As String

    Public Shared Function GetIdFromSigla(sigla As String) As Integer
        ' Only "F" or "f" gives 1; every other string, including "" or "x", gives 2.
        Return If(sigla.ToUpper() = "F", 1, 2)
    End Function

    ''' <summary>
    ''' The Ids 1 and 2 here match what GetIdFromSigla returns for "F" and any other sigla.
    ''' </summary>
    Public Shared Function GetDefaults() As List(Of D_Sexo)
        Dim list As New List(Of D_Sexo)
        list.Add(CreateEmpty(Of D_Sexo)())
        list.Add(New D_Sexo() With {
            .Id = 1, .Descricao = "Feminino", .Sigla = "F", .Ordem = 1
        })
        list.Add(New D_Sexo() With {
            .Id = 2, .Descricao = "Masculino", .Sigla = "M", .Ordem = 2
        })
        Return list
    End Function
End Class

Public Class D_AnoLetivo
    Inherits DimensaoBase

    Public Shared Function GetDescricao(ano As Integer) As String
        ' For 2023, CStr(2024).Substring(2, 2) is "24", giving "2023/24"; ano + 1 needs at least
        ' four digits or Substring throws.
        Return String.Format("{0}/{1}", ano, CStr(ano + 1).Substring(2, 2))
    End Function
End Class

Public Class D_Nacionalidade
    Inherits DimensaoBase

    <StringLength(5)>
    Public Property Sigla As String
End Class

Public Class D_Naturalidade
    Inherits D_Nacionalidade

    ''' <summary>
    ''' Builds a separate object with all four fields copied, so both records keep the same Id.
    ''' </summary>
    Public Shared Function FromNacionalidade(nacio As D_Nacionalidade) As D_Naturalidade
        Dim nat As New D_Naturalidade()
        nat.Id = nacio.Id
        nat.Descricao = nacio.Descricao
        nat.Ordem = nacio.Ordem
        nat.Sigla = nacio.Sigla
        Return nat
    End Function
End Class

Public Class D_Curso
    Inherits DimensaoBase

End Class

Public Class D_ClasseProfissao
    Inherits DimensaoBase

End Class
End Namespace
