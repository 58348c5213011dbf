' Defines the articulated/supletive 2nd-cycle music course (ID 585) as a singleton whose
' disciplines come from the integrated 2nd-cycle course.
Namespace Cursos
    Public Class CursoBasicoDeMusica2CicloArticuladoSupletivo_225_2012
        Inherits CursoArtisticoAntigoBase
        Public Shared Instance As New CursoBasicoDeMusica2CicloArticuladoSupletivo_225_2012

        Sub New()
            Me.ID = 585
            Me.Nome = "Básico de Música 2º Ciclo, Regime: Articulado / Supletivo"
            Me.Nivel = NivelEnsinoAN.SegundoCicloEnsinoBasico
            Me.AreaFormacao = "Artistica"
            Me.TipoEnsino = TipoEnsinoArtistico.Articulado
            Me.DecretoLei = "Portaria n.º 225/2012"

            ' Reading the other course's Instance triggers its shared initialization first. Only
            ' its artistic disciplines are taken, and they go into both lists here.
            Disciplinas.AddRange(CursoBasicoDeMusica2Ciclo_225_2012.Instance.DisciplinasArtistico)
            DisciplinasArtistico.AddRange(CursoBasicoDeMusica2Ciclo_225_2012.Instance.DisciplinasArtistico)
        End Sub
    End Class
End Namespace
