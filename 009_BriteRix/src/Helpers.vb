' Defines four fixed score bands covering 1 to 20, each with an order, its scores and whether it
' counts as positive.
Imports BriteRix.Options
Imports MilaLia.Core.Ext
Imports System.Web.Script.Serialization

Public Class Helpers


    Public Class ClassesNotas

        Public Property Ordem As Integer
        Public Property Gama As List(Of Integer)
        Public Property Positivas As Boolean

        ''' <summary>
        ''' Builds a label from the first and last entries of Gama, so band 1 gives [10-13]. An
        ''' empty Gama throws.
        ''' </summary>
        Public Function Descricao() As String
            Return String.Concat("[", CStr(Gama(0)), "-", CStr(Gama(Gama.Count - 1)), "]")
        End Function

    End Class

    ''' <summary>
    ''' Builds a new list on every call. Only band 0 (scores 1 to 9) is not positive.
    ''' </summary>
    Public Shared Function GetClassesNotas() As List(Of ClassesNotas)
        Dim lista As New List(Of ClassesNotas)

        lista.Add(New ClassesNotas With {.Gama = New Integer() {1, 2, 3, 4, 5, 6, 7, 8, 9}.ToList, .Ordem = 0, .Positivas = False})
        lista.Add(New ClassesNotas With {.Gama = New Integer() {10, 11, 12, 13}.ToList, .Ordem = 1, .Positivas = True})
        lista.Add(New ClassesNotas With {.Gama = New Integer() {14, 15, 16, 17}.ToList, .Ordem = 2, .Positivas = True})
        lista.Add(New ClassesNotas With {.Gama = New Integer() {18, 19, 20}.ToList, .Ordem = 3, .Positivas = True})

        Return lista
    End Function

End Class
