' Plain data holder with no logic: one NumAlunos count per Nacionalidade, AnoEscolar and AP,
' tagged with municipality, agrupamento, school and AnoLetivo integer codes.
Imports TalroZo.Constantes
Imports MilaLia.Notificacoes
Imports TalroZo.Enums

Namespace ExportacaoEstatisticas

    Public Class TotalPorNacionalidade
        Public Property Nacionalidade As String
        ''' <summary>
        ''' AnoEscolar is text but AnoLetivo is an Integer, so the two year fields cannot be
        ''' compared or swapped directly.
        ''' </summary>
        Public Property AnoEscolar As String
        Public Property AP As String
        Public Property NumAlunos As Integer
        Public Property CodigoMunicipio As Integer
        Public Property CodigoAgrupamento As Integer
        Public Property CodigoEscola As Integer
        Public Property AnoLetivo As Integer
    End Class

End Namespace
