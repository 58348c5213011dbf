' Represents a report tied to a support file and a period, with its date, its text and the list of
' difficulty entries it contains.
Namespace DALDTOs
Public Class dtoListaRelatoriosPorAluno
    Property idRelatorio As Integer
    Property idFichaApoio As Integer
    Property idEpoca As Integer
    Property data As Date
    ''' <summary>
    ''' Not a constructor parameter, so it stays False until a caller sets it.
    ''' </summary>
    Property bloqueado As Boolean
    Property texto As String

    Property listaRelatoriosDificuldades As List(Of dtoDificuldadesRelatorio)

    Sub New(idRelatorio As Integer,
            idFichaApoio As Integer,
            idEpoca As Integer,
            data As Date,
            texto As String,
            listaRelatoriosDificuldades As List(Of dtoDificuldadesRelatorio))
        Me.idRelatorio = idRelatorio
        Me.idFichaApoio = idFichaApoio
        Me.idEpoca = idEpoca
        Me.data = data
        Me.texto = texto
        ' The list reference is stored as given, and Nothing passes straight through.
        Me.listaRelatoriosDificuldades = listaRelatoriosDificuldades
    End Sub

End Class
End Namespace
