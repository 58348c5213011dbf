' Wraps data access for DominiosParaCriteriosProfissional records, with two lookups (by a list of
' primary keys or by NumeroOfertaCurso), each sorted ascending by Ordem, plus delete and save
' calls passed straight to the entity.
Imports InovarDal
Imports InovarDal.DALIDENT

Namespace Profissional
Public Class DominiosService
    Public Function GetDominios(lIds As List(Of Integer)) As List(Of DominiosParaCriteriosProfissional)
        ' An empty key list returns a new empty list without touching the database, so no empty IN
        ' clause is ever built.
        If Not lIds.Any Then
            Return New List(Of DominiosParaCriteriosProfissional)
        End If
        Return DB.Select.From(DominiosParaCriteriosProfissional.Schema).Where(DominiosParaCriteriosProfissional.Columns.Pk_DominiosParaCriteriosProfissional).In(lIds).OrderAsc(DominiosParaCriteriosProfissional.Columns.Ordem).ExecuteAsCollection(Of DominiosParaCriteriosProfissionalCollection).GetList
    End Function

    Public Function GetDominios(ofertaCurriculo As Integer) As List(Of DominiosParaCriteriosProfissional)
        ' The argument is matched against NumeroOfertaCurso, not the primary key.
        Return DB.Select.From(DominiosParaCriteriosProfissional.Schema).Where(DominiosParaCriteriosProfissional.Columns.NumeroOfertaCurso).IsEqualTo(ofertaCurriculo).OrderAsc(DominiosParaCriteriosProfissional.Columns.Ordem).ExecuteAsCollection(Of DominiosParaCriteriosProfissionalCollection).GetList
    End Function

    Public Sub DeleteDominio(id As Integer)
        DominiosParaCriteriosProfissional.Delete(id)
    End Sub

    Public Sub Save(d As DominiosParaCriteriosProfissional, user As String)
        ' The user name goes unchanged to the entity's own Save.
        d.Save(user)
    End Sub
End Class
End Namespace
