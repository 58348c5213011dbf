' Stores a list of qualitative levels, each with start and end text, for one curriculum and school
' year, under a key built from the class name, year and curriculum id. Get loads the stored model,
' or returns an unsaved default when none exists; Save writes it under KEY, which matches the key
' Get reads.
Imports MilaLia.Core.Extensions
Imports TalroZo.ModelPersistence
Imports System.Reflection

Namespace Semestres.Criterios
Public Class CorrespondenciaNiveisQualitBasico
    Property AnoLectivo As Integer
    Property IDCurriculo As Integer
    Property Niveis As List(Of Nivel)

    Public Class Nivel
        Property Nivel As String
        Property Inicio As String
        Property Fim As String
    End Class

    Public Shared Function GetName() As String
        Return MethodInfo.GetCurrentMethod.DeclaringType.Name
    End Function

    Public Shared Sub Save(ByVal c As CorrespondenciaNiveisQualitBasico)
        NewModelPersistence.SerializeModel(c, c.KEY)
    End Sub

    Public Shared Function [Get](ByVal idCurriculo As Integer, ByVal anoLetivo As Integer) As CorrespondenciaNiveisQualitBasico
        Dim result = NewModelPersistence.DeSerializeModel(Of CorrespondenciaNiveisQualitBasico)(BuildKey(idCurriculo, anoLetivo, GetName()))
        If (result Is Nothing) Then
            result = New CorrespondenciaNiveisQualitBasico With {.AnoLectivo = anoLetivo,
                                     .IDCurriculo = idCurriculo,
                                     .Niveis = New List(Of Nivel)}
            ' These are the default level codes in this order, with Inicio and Fim left empty.
            ' Nothing is persisted until Save is called.
            Dim lista = New String() {"I", "S", "B", "MB"}
            For Each n In lista
                result.Niveis.Add(New Nivel With {.Nivel = n})
            Next
        End If
        Return result
    End Function

    Function KEY() As String
        Return BuildKey(Me.IDCurriculo, Me.AnoLectivo, GetName())
    End Function

    Private Shared Function BuildKey(idCurriculo As Integer, anoletivo As Integer, classe As String) As String
        ' The key order is class name, then year, then curriculum id. For example, year 1 with
        ' curriculum 7 gives "CorrespondenciaNiveisQualitBasico#1#7".
        Return "{0}#{1}#{2}".FormatWith(classe, anoletivo, idCurriculo)
    End Function

End Class
End Namespace
