Imports ServiceStack.Common
Imports ServiceStack.Service
Imports ServiceStack.ServiceInterface
Imports SubSonic

Imports InovarDal
Imports InovarDal.DataStructRegular
Imports TalroZo.GLOBAL_.Profissional
Imports TalroZo.GLOBAL
Imports InovarDal.DALIDENT
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Shared

Namespace GLOBAL_.Profissional
    ' usar em cases em que apenas precisa de métodos -> fazer em class
    Public Class ProfissionalTurmasConfiguracoesService

        ''' <summary>
        ''' Builds how many minutes before and after a lesson slot a summary may be written for a
        ''' class. It reads the class's extra data once as raw text and uses that text both to parse
        ''' the summary settings and to check whether the summaries key exists. The school-wide
        ''' after-slot limit is replaced by the per-class limit only when editing and the key is
        ''' present. Pontualidade is not used in the calculation.
        ''' </summary>
        Public Shared Function ListarDiasEMinutosEstipuladosParaSumarios(edicao As Boolean, pkTurma As Int32, pkDisciplina As Int32, usaPontualidade As Boolean) As EnsinoBasico.TurmasConfiguracoesService.TempoEstipuladoSumario

            Dim serviceExtra = New DadosExtraTurmaProfissionalService()
            ' The raw text is fetched once and reused by both Get and Exists, so both see the same
            ' data.
            Dim strDadosExtra = serviceExtra.GetDadosExtraRaw(pkTurma)

            Dim config As ConfigTurmaSumario = serviceExtra.Get(Of ConfigTurmaSumario)(strDadosExtra)
            Dim exists = serviceExtra.Exists(strDadosExtra, IDadosExtraTurmaService.Key.SUMARIOS)

            Dim minutosAntesDoTempo = config.NumMinutosFazerSumarioAntesDoTempo
            Dim minutosDepoisDoTempo = config.NumMinutosFazerSumario
            Dim usouPontualidade = False
#Region "Docente configurou para UMA disciplina"
            ' For example, with NumMinutosFazerSumario 30 and NumMinutos 60, editing with the key
            ' present allows 60 minutes. Otherwise it allows 30. The before-slot minutes never
            ' change.
            If exists AndAlso edicao Then
                minutosDepoisDoTempo = config.NumMinutos
            End If
#End Region

            Dim antes = New EnsinoBasico.TurmasConfiguracoesService.TempoEstipuladoSumario.Tempo() With {.Minutos = minutosAntesDoTempo}
            Dim depois = New EnsinoBasico.TurmasConfiguracoesService.TempoEstipuladoSumario.Tempo() With {.Minutos = minutosDepoisDoTempo}

            Return New EnsinoBasico.TurmasConfiguracoesService.TempoEstipuladoSumario() With {.Antes = antes, .Depois = depois, .UsouPontualidade = usouPontualidade}

        End Function

    End Class
End Namespace
