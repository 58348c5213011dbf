' Defines the integrated 3rd-cycle music course (ID 608) as a singleton and fills its two
' discipline lists through ConstroiDisciplina. Disciplinas holds the full curriculum of 45
' entries. DisciplinasArtistico holds only the 31 Com_Tec, Tec_Esp and Progressão entries. The
' articulated/supletive 3rd-cycle course copies DisciplinasArtistico into both of its own lists,
' and GetDisciplinasArtisticoByCodigoInterno returns it for ID 608, so that shorter list feeds
' both consumers.
Namespace Cursos

    Public Class CursoBasicoDeMusica3Ciclo_225_2012
        Inherits CursoArtisticoAntigoBase
        ''' <summary>
        ''' Created by the shared initializer the first time the type is used. The constructor
        ''' finishes before the field is assigned, so readers such as the articulated course see
        ''' both lists already filled.
        ''' </summary>
        Public Shared Instance As New CursoBasicoDeMusica3Ciclo_225_2012

        ''' <summary>
        ''' The articulated 3rd-cycle course has the same Nivel, AreaFormacao and DecretoLei as this
        ''' one. Only ID, Nome and TipoEnsino Integrado tell the two apart.
        ''' </summary>
        Sub New()
            Me.ID = 608
            Me.Nome = "Básico de Música 3º Ciclo"
            Me.Nivel = NivelEnsinoAN.TerceiroCicloEnsinoBasico
            Me.AreaFormacao = "Artistica"
            Me.TipoEnsino = TipoEnsinoArtistico.Integrado
            Me.DecretoLei = "Portaria n.º 225/2012"

            ' Each call passes a discipline ID, an array of values, a Grupo and a Componente.
            ' Every array in this course has three elements, and the order of the Add calls is the
            ' order the list keeps.
            Me.Disciplinas.Add(ConstroiDisciplina(168, {5, 5, 5}, Grupo.SemGrupo, Componente.CFAlin))
            ' Discipline 13 is alone in Grupo.LE1, while 14, 15, 16 and 857 share Grupo.LE2. All
            ' five have the same {3, 3, 2} values under CFAlinl.
            Me.Disciplinas.Add(ConstroiDisciplina(13, {3, 3, 2}, Grupo.LE1, Componente.CFAlinl))
            Me.Disciplinas.Add(ConstroiDisciplina(14, {3, 3, 2}, Grupo.LE2, Componente.CFAlinl))
            Me.Disciplinas.Add(ConstroiDisciplina(15, {3, 3, 2}, Grupo.LE2, Componente.CFAlinl))
            Me.Disciplinas.Add(ConstroiDisciplina(16, {3, 3, 2}, Grupo.LE2, Componente.CFAlinl))
            Me.Disciplinas.Add(ConstroiDisciplina(857, {3, 3, 2}, Grupo.LE2, Componente.CFAlinl))
            ' Disciplines 29 and 30 fall under CFAlinll and 5 under CFAlinlll, each with {5, 5,
            ' 5}.
            Me.Disciplinas.Add(ConstroiDisciplina(29, {5, 5, 5}, Grupo.SemGrupo, Componente.CFAlinll))
            Me.Disciplinas.Add(ConstroiDisciplina(30, {5, 5, 5}, Grupo.SemGrupo, Componente.CFAlinll))
            Me.Disciplinas.Add(ConstroiDisciplina(5, {5, 5, 5}, Grupo.SemGrupo, Componente.CFAlinlll))


            ' Al_Art (31, 32) and Al_Opc (33, 20) appear only in Disciplinas. Unlike Com_Tec,
            ' Tec_Esp and Progressão, they are not repeated in DisciplinasArtistico, so the
            ' articulated course does not receive them.
            Me.Disciplinas.Add(ConstroiDisciplina(31, {5, 5, 5}, Grupo.SemGrupo, Componente.Al_Art))
            Me.Disciplinas.Add(ConstroiDisciplina(32, {5, 5, 5}, Grupo.SemGrupo, Componente.Al_Art))

            ' Disciplines 33 and 20 share Al_Opc but differ in values: {2, 2, 2} against {3, 3,
            ' 3}.
            Me.Disciplinas.Add(ConstroiDisciplina(33, {2, 2, 2}, Grupo.SemGrupo, Componente.Al_Opc))
            Me.Disciplinas.Add(ConstroiDisciplina(20, {3, 3, 3}, Grupo.SemGrupo, Componente.Al_Opc))


            Me.Disciplinas.Add(ConstroiDisciplina(47, {2, 2, 2}, Grupo.SemGrupo, Componente.Com_Tec))

            ' Tec_Esp runs over the consecutive IDs 1020 to 1046, which is 27 entries, all with
            ' {2, 2, 2}. The same run is repeated below for DisciplinasArtistico, so adding or
            ' removing one here needs the matching change there.
            Me.Disciplinas.Add(ConstroiDisciplina(1020, {2, 2, 2}, Grupo.SemGrupo, Componente.Tec_Esp))
            Me.Disciplinas.Add(ConstroiDisciplina(1021, {2, 2, 2}, Grupo.SemGrupo, Componente.Tec_Esp))
            Me.Disciplinas.Add(ConstroiDisciplina(1022, {2, 2, 2}, Grupo.SemGrupo, Componente.Tec_Esp))
            Me.Disciplinas.Add(ConstroiDisciplina(1023, {2, 2, 2}, Grupo.SemGrupo, Componente.Tec_Esp))
            Me.Disciplinas.Add(ConstroiDisciplina(1024, {2, 2, 2}, Grupo.SemGrupo, Componente.Tec_Esp))
            Me.Disciplinas.Add(ConstroiDisciplina(1025, {2, 2, 2}, Grupo.SemGrupo, Componente.Tec_Esp))
            Me.Disciplinas.Add(ConstroiDisciplina(1026, {2, 2, 2}, Grupo.SemGrupo, Componente.Tec_Esp))
            Me.Disciplinas.Add(ConstroiDisciplina(1027, {2, 2, 2}, Grupo.SemGrupo, Componente.Tec_Esp))
            Me.Disciplinas.Add(ConstroiDisciplina(1028, {2, 2, 2}, Grupo.SemGrupo, Componente.Tec_Esp))
            Me.Disciplinas.Add(ConstroiDisciplina(1029, {2, 2, 2}, Grupo.SemGrupo, Componente.Tec_Esp))
            Me.Disciplinas.Add(ConstroiDisciplina(1030, {2, 2, 2}, Grupo.SemGrupo, Componente.Tec_Esp))
            Me.Disciplinas.Add(ConstroiDisciplina(1031, {2, 2, 2}, Grupo.SemGrupo, Componente.Tec_Esp))
            Me.Disciplinas.Add(ConstroiDisciplina(1032, {2, 2, 2}, Grupo.SemGrupo, Componente.Tec_Esp))
            Me.Disciplinas.Add(ConstroiDisciplina(1033, {2, 2, 2}, Grupo.SemGrupo, Componente.Tec_Esp))
            Me.Disciplinas.Add(ConstroiDisciplina(1034, {2, 2, 2}, Grupo.SemGrupo, Componente.Tec_Esp))
            Me.Disciplinas.Add(ConstroiDisciplina(1035, {2, 2, 2}, Grupo.SemGrupo, Componente.Tec_Esp))
            Me.Disciplinas.Add(ConstroiDisciplina(1036, {2, 2, 2}, Grupo.SemGrupo, Componente.Tec_Esp))
            Me.Disciplinas.Add(ConstroiDisciplina(1037, {2, 2, 2}, Grupo.SemGrupo, Componente.Tec_Esp))
            Me.Disciplinas.Add(ConstroiDisciplina(1038, {2, 2, 2}, Grupo.SemGrupo, Componente.Tec_Esp))
            Me.Disciplinas.Add(ConstroiDisciplina(1039, {2, 2, 2}, Grupo.SemGrupo, Componente.Tec_Esp))
            Me.Disciplinas.Add(ConstroiDisciplina(1040, {2, 2, 2}, Grupo.SemGrupo, Componente.Tec_Esp))
            Me.Disciplinas.Add(ConstroiDisciplina(1041, {2, 2, 2}, Grupo.SemGrupo, Componente.Tec_Esp))
            Me.Disciplinas.Add(ConstroiDisciplina(1042, {2, 2, 2}, Grupo.SemGrupo, Componente.Tec_Esp))
            Me.Disciplinas.Add(ConstroiDisciplina(1043, {2, 2, 2}, Grupo.SemGrupo, Componente.Tec_Esp))
            Me.Disciplinas.Add(ConstroiDisciplina(1044, {2, 2, 2}, Grupo.SemGrupo, Componente.Tec_Esp))
            Me.Disciplinas.Add(ConstroiDisciplina(1045, {2, 2, 2}, Grupo.SemGrupo, Componente.Tec_Esp))
            Me.Disciplinas.Add(ConstroiDisciplina(1046, {2, 2, 2}, Grupo.SemGrupo, Componente.Tec_Esp))


            ' Progressão uses IDs 1105, 1106 and 1108, and this set is mirrored in
            ' DisciplinasArtistico as well.
            Me.Disciplinas.Add(ConstroiDisciplina(1105, {2, 2, 2}, Grupo.SemGrupo, Componente.Progressão))
            Me.Disciplinas.Add(ConstroiDisciplina(1106, {2, 2, 2}, Grupo.SemGrupo, Componente.Progressão))
            Me.Disciplinas.Add(ConstroiDisciplina(1108, {2, 2, 2}, Grupo.SemGrupo, Componente.Progressão))

            ' Discipline 12 under Descriminacao is the only entry with {1, 1, 1}. It closes the
            ' full list and is left out of the artistic list.
            Me.Disciplinas.Add(ConstroiDisciplina(12, {1, 1, 1}, Grupo.SemGrupo, Componente.Descriminacao))


            ' DisciplinasArtistico is built by separate ConstroiDisciplina calls with the same
            ' arguments as the Com_Tec, Tec_Esp and Progressão entries above, not by reusing those
            ' entries, so the two lists match only while both sets of calls are kept identical. It
            ' ends with 1 + 27 + 3 = 31 entries, against 45 in Disciplinas. The 14 extra are the
            ' nine CFAlin… entries, the two Al_Art, the two Al_Opc and Descriminacao.
            Me.DisciplinasArtistico.Add(ConstroiDisciplina(47, {2, 2, 2}, Grupo.SemGrupo, Componente.Com_Tec))

            Me.DisciplinasArtistico.Add(ConstroiDisciplina(1020, {2, 2, 2}, Grupo.SemGrupo, Componente.Tec_Esp))
            Me.DisciplinasArtistico.Add(ConstroiDisciplina(1021, {2, 2, 2}, Grupo.SemGrupo, Componente.Tec_Esp))
            Me.DisciplinasArtistico.Add(ConstroiDisciplina(1022, {2, 2, 2}, Grupo.SemGrupo, Componente.Tec_Esp))
            Me.DisciplinasArtistico.Add(ConstroiDisciplina(1023, {2, 2, 2}, Grupo.SemGrupo, Componente.Tec_Esp))
            Me.DisciplinasArtistico.Add(ConstroiDisciplina(1024, {2, 2, 2}, Grupo.SemGrupo, Componente.Tec_Esp))
            Me.DisciplinasArtistico.Add(ConstroiDisciplina(1025, {2, 2, 2}, Grupo.SemGrupo, Componente.Tec_Esp))
            Me.DisciplinasArtistico.Add(ConstroiDisciplina(1026, {2, 2, 2}, Grupo.SemGrupo, Componente.Tec_Esp))
            Me.DisciplinasArtistico.Add(ConstroiDisciplina(1027, {2, 2, 2}, Grupo.SemGrupo, Componente.Tec_Esp))
            Me.DisciplinasArtistico.Add(ConstroiDisciplina(1028, {2, 2, 2}, Grupo.SemGrupo, Componente.Tec_Esp))
            Me.DisciplinasArtistico.Add(ConstroiDisciplina(1029, {2, 2, 2}, Grupo.SemGrupo, Componente.Tec_Esp))
            Me.DisciplinasArtistico.Add(ConstroiDisciplina(1030, {2, 2, 2}, Grupo.SemGrupo, Componente.Tec_Esp))
            Me.DisciplinasArtistico.Add(ConstroiDisciplina(1031, {2, 2, 2}, Grupo.SemGrupo, Componente.Tec_Esp))
            Me.DisciplinasArtistico.Add(ConstroiDisciplina(1032, {2, 2, 2}, Grupo.SemGrupo, Componente.Tec_Esp))
            Me.DisciplinasArtistico.Add(ConstroiDisciplina(1033, {2, 2, 2}, Grupo.SemGrupo, Componente.Tec_Esp))
            Me.DisciplinasArtistico.Add(ConstroiDisciplina(1034, {2, 2, 2}, Grupo.SemGrupo, Componente.Tec_Esp))
            Me.DisciplinasArtistico.Add(ConstroiDisciplina(1035, {2, 2, 2}, Grupo.SemGrupo, Componente.Tec_Esp))
            Me.DisciplinasArtistico.Add(ConstroiDisciplina(1036, {2, 2, 2}, Grupo.SemGrupo, Componente.Tec_Esp))
            Me.DisciplinasArtistico.Add(ConstroiDisciplina(1037, {2, 2, 2}, Grupo.SemGrupo, Componente.Tec_Esp))
            Me.DisciplinasArtistico.Add(ConstroiDisciplina(1038, {2, 2, 2}, Grupo.SemGrupo, Componente.Tec_Esp))
            Me.DisciplinasArtistico.Add(ConstroiDisciplina(1039, {2, 2, 2}, Grupo.SemGrupo, Componente.Tec_Esp))
            Me.DisciplinasArtistico.Add(ConstroiDisciplina(1040, {2, 2, 2}, Grupo.SemGrupo, Componente.Tec_Esp))
            Me.DisciplinasArtistico.Add(ConstroiDisciplina(1041, {2, 2, 2}, Grupo.SemGrupo, Componente.Tec_Esp))
            Me.DisciplinasArtistico.Add(ConstroiDisciplina(1042, {2, 2, 2}, Grupo.SemGrupo, Componente.Tec_Esp))
            Me.DisciplinasArtistico.Add(ConstroiDisciplina(1043, {2, 2, 2}, Grupo.SemGrupo, Componente.Tec_Esp))
            Me.DisciplinasArtistico.Add(ConstroiDisciplina(1044, {2, 2, 2}, Grupo.SemGrupo, Componente.Tec_Esp))
            Me.DisciplinasArtistico.Add(ConstroiDisciplina(1045, {2, 2, 2}, Grupo.SemGrupo, Componente.Tec_Esp))
            Me.DisciplinasArtistico.Add(ConstroiDisciplina(1046, {2, 2, 2}, Grupo.SemGrupo, Componente.Tec_Esp))


            ' These three Progressão entries end the list. AddRange keeps order, so they also come
            ' last in the articulated course's lists.
            Me.DisciplinasArtistico.Add(ConstroiDisciplina(1105, {2, 2, 2}, Grupo.SemGrupo, Componente.Progressão))
            Me.DisciplinasArtistico.Add(ConstroiDisciplina(1106, {2, 2, 2}, Grupo.SemGrupo, Componente.Progressão))
            Me.DisciplinasArtistico.Add(ConstroiDisciplina(1108, {2, 2, 2}, Grupo.SemGrupo, Componente.Progressão))


        End Sub
    End Class
End Namespace
