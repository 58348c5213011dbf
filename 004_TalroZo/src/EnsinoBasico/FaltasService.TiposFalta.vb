Imports InovarDal

Namespace EnsinoBasico
    Partial Public Class FaltasService

        Partial Public Class DTOTipoFalta
            Public Sub New()
            End Sub

            ''' <summary>An absence of an enrolment with the type it counts as.</summary>
            Public Sub New(pkMatriculaFalta As Integer, fkTipoFalta As Integer)
                PK_MatriculaFalta = pkMatriculaFalta
                FK_TipoFalta = fkTipoFalta
            End Sub
        End Class

        ''' <summary>An absence type with the reference type it counts as.</summary>
        Public Class TipoFaltaRef
            Public Property Id As Integer
            Public Property Letra As String = ""
            Public Property Descricao As String = ""
            ''' <summary>The reference type (TipoFalta column) the school's type counts as; the type's own id where none is set.</summary>
            Public Property Ref As Integer
        End Class

        Private ReadOnly _tiposFalta As New Dictionary(Of Integer, TipoFaltaRef)

        ''' <summary>The absence type (DALMISI.TipoFaltum) by its id, read once per service.</summary>
        Public Function GetTipoFalta(pkTipoFalta As Integer) As TipoFaltaRef
            Dim t As TipoFaltaRef = Nothing
            If _tiposFalta.TryGetValue(pkTipoFalta, t) Then Return t
            Dim reg As New DALMISI.TipoFaltum(pkTipoFalta)
            t = New TipoFaltaRef With {.Id = pkTipoFalta, .Letra = If(reg.Letra, ""), .Descricao = If(reg.Descricao, ""),
                                       .Ref = If(reg.TipoFaltaHasValue AndAlso reg.TipoFalta > 0, reg.TipoFalta, pkTipoFalta)}
            _tiposFalta(pkTipoFalta) = t
            Return t
        End Function

    End Class
End Namespace
