' Defines the articulated/supletive 3rd-cycle music course (ID 614) as a singleton whose
' disciplines come from the integrated 3rd-cycle course.
Namespace Cursos
    Public Class CursoBasicoDeMusica3CicloArticuladoSupletivo_225_2012
        Inherits CursoArtisticoAntigoBase
        Public Shared Instance As New CursoBasicoDeMusica3CicloArticuladoSupletivo_225_2012

        Sub New()
            Me.ID = 614
            Me.Nome = "Básico de Música 3º Ciclo, Regime: Articulado / Supletivo"
            Me.Nivel = NivelEnsinoAN.TerceiroCicloEnsinoBasico
            Me.AreaFormacao = "Artistica"
            Me.TipoEnsino = TipoEnsinoArtistico.Articulado
            Me.DecretoLei = "Portaria n.º 225/2012"

            ' Only CursoBasicoDeMusica3Ciclo_225_2012's DisciplinasArtistico is copied, into both
            ' lists. Any edit to that list changes what this course receives.
            Disciplinas.AddRange(CursoBasicoDeMusica3Ciclo_225_2012.Instance.DisciplinasArtistico)
            DisciplinasArtistico.AddRange(CursoBasicoDeMusica3Ciclo_225_2012.Instance.DisciplinasArtistico)
        End Sub
    End Class

End Namespace
