Imports InovarDal.DataStructRegular

Namespace EnsinoBasico
    ''' <summary>
    ''' Settings of a class kept in its extra data (see IDadosExtraTurmaService).
    ''' </summary>
    Public Class TurmasConfiguracoesService

        ''' <summary>
        ''' How long before and after a lesson slot a summary may be written in the class (ConfigTurmaSumario): before,
        ''' NumMinutosFazerSumarioAntesDoTempo; after, NumMinutosFazerSumario, or NumMinutos when editing a class that has
        ''' its summary settings, or NumMinutosFazerSumarioPontualidade when punctuality is used and set.
        ''' </summary>
        Public Function ListarDiasEMinutosEstipuladosParaSumarios(edicao As Boolean, pkTurma As Integer, pkDisciplina As Integer, usaPontualidade As Boolean) As TempoEstipuladoSumario
            Dim serviceExtra As New DadosExtraTurmaService()
            Dim dadosExtra = serviceExtra.GetDadosExtraRaw(pkTurma)
            Dim config = serviceExtra.Get(Of ConfigTurmaSumario)(dadosExtra)
            Return TempoEstipulado(config, serviceExtra.Exists(dadosExtra, IDadosExtraTurmaService.Key.SUMARIOS), edicao, usaPontualidade)
        End Function

        Public Shared Function TempoEstipulado(config As ConfigTurmaSumario, configurado As Boolean, edicao As Boolean, usaPontualidade As Boolean) As TempoEstipuladoSumario
            Dim depois = config.NumMinutosFazerSumario
            Dim usouPontualidade = False
            If configurado AndAlso edicao Then
                depois = config.NumMinutos
            ElseIf usaPontualidade AndAlso config.NumMinutosFazerSumarioPontualidade > 0 Then
                depois = config.NumMinutosFazerSumarioPontualidade
                usouPontualidade = True
            End If
            Return New TempoEstipuladoSumario With {
                .Antes = New TempoEstipuladoSumario.Tempo With {.Minutos = config.NumMinutosFazerSumarioAntesDoTempo},
                .Depois = New TempoEstipuladoSumario.Tempo With {.Minutos = depois},
                .UsouPontualidade = usouPontualidade}
        End Function

        ''' <summary>
        ''' The time allowed before and after a lesson slot, in days and minutes.
        ''' </summary>
        Public Class TempoEstipuladoSumario
            Public Property Antes As New Tempo
            Public Property Depois As New Tempo
            Public Property UsouPontualidade As Boolean

            Public Class Tempo
                Public Property Dias As Integer
                Public Property Minutos As Integer
            End Class
        End Class

    End Class
End Namespace
