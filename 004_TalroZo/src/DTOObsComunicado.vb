''' <summary>
''' Holds a titled observation text tied to an FK_AnoLectivo key and its description. The
''' parameterless constructor sets both keys to zero and the strings to empty, except Descricao,
''' which starts as a Portuguese notice giving ten working days to contest the assigned bracket. The
''' other constructor sets every field from its arguments.
''' </summary>
Public Class DTOObsComunicado
#Region " Propriedades "
    Public Property PK_ObservacoesComunicado As Integer
    Public Property Titulo As String
    Public Property Descricao As String
    Public Property FK_AnoLectivo As Integer
    Public Property DescAnoLectivo As String


#End Region

    Sub New()
        PK_ObservacoesComunicado = 0
        Titulo = ""
        Descricao = "Tem 10 dias úteis para reclamar caso não concorde com o escalão atribuído ao seu educando."
        FK_AnoLectivo = 0
        DescAnoLectivo = ""
    End Sub


    Sub New(ByVal PK_Obs As Integer, ByVal Titulo As String, _
            ByVal Descricao As String, ByVal FK_AnoLectivo As Integer, _
            ByVal DescAnoLectivo As String)
        Me.PK_ObservacoesComunicado = PK_Obs
        Me.Titulo = Titulo
        Me.Descricao = Descricao
        Me.FK_AnoLectivo = FK_AnoLectivo
        Me.DescAnoLectivo = DescAnoLectivo
    End Sub
End Class
