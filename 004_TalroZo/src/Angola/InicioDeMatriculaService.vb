' Stores each enrollment's starting trimester in a single list saved under a fixed key through
' NewModelPersistence. SetValor reads the whole list, inserts or updates the entry for one
' enrollment, and writes the full list back. GetTrimestre reads the same list and never writes.
Imports TalroZo.Angola

Namespace Angola
Public Class InicioDeMatriculaService
    Private Const KEY As String = "TRIMESTEINICIOANGOLA"

    Shared Sub SetValor(ByVal idMatricula As Integer, trimestre As Integer)

        Dim lista As List(Of InicioDaMatricula) = NewModelPersistence.DeSerializeModel(Of List(Of InicioDaMatricula))(KEY)
        If lista Is Nothing Then
            lista = New List(Of InicioDaMatricula)
        End If

        ' Only the first match is used, so updating it here keeps one entry per enrollment instead
        ' of adding a duplicate.
        Dim m = lista.Find(Function(x) x.idMatricula = idMatricula)

        If m Is Nothing Then
            m = New InicioDaMatricula With {
                .idMatricula = idMatricula,
                .trimestreInicio = trimestre
            }
            lista.Add(m)
        Else
            m.trimestreInicio = trimestre
        End If

        ' The saved list replaces the stored one, including every other enrollment's entry that
        ' was read above.
        NewModelPersistence.SerializeModel(Of List(Of InicioDaMatricula))(lista, KEY)
    End Sub

    Shared Function GetTrimestre(ByVal idMatricula As Integer) As InicioDaMatricula

        Dim lista As List(Of InicioDaMatricula) = NewModelPersistence.DeSerializeModel(Of List(Of InicioDaMatricula))(KEY)


        If lista Is Nothing Then
            lista = New List(Of InicioDaMatricula)
        End If

        Dim m = lista.Find(Function(x) x.idMatricula = idMatricula)

        ' An unknown enrollment gets a new object with trimester 0, and that object is not saved.
        If m Is Nothing Then
            Return New InicioDaMatricula With {
                .idMatricula = idMatricula,
                .trimestreInicio = 0
            }
        Else
            Return m
        End If

    End Function

    Public Class InicioDaMatricula
        Public Property idMatricula As Integer
        Public Property trimestreInicio As Integer
    End Class

End Class
End Namespace
