' Builds the official subject catalogue for equivalence exams year by year: each class inherits
' the previous school year's catalogue and, in its constructor, patches only the entries for one
' education level that changed. Because VB runs the base constructor first, constructing
' ProvasAnoLectivo2020 applies the inherited chain, then the 2018 second-cycle changes, then the
' 2020 first-cycle changes, all on the same inherited dDisciplinasOficiais.
Namespace EnsinoBasico.ProvasEquivFreq.ProvasPorAnoLectivo

        Friend Class ProvasAnoLectivo2018
            Inherits ProvasAnoLectivo2017

            Public Overrides ReadOnly Property AnoLectivo As Integer
                Get
                    Return 2018
                End Get
            End Property

            ''' <summary>
            ''' Runs after the inherited constructors, so each key set below replaces any inherited
            ''' second-cycle entry with the same key and otherwise adds one; entries not named here,
            ''' and other levels, stay as inherited.
            ''' </summary>
            Public Sub New()
                Dim eNivel As NivelEnsino = NivelEnsino.SegCiclo

                With dDisciplinasOficiais(eNivel)
                    .Item(33) = New TalroZo.DALDTOs.ProvasEquivFreq.DTODisciplinaProvaEquiv(33, eNivel, 3, "Educação Visual", False, False, True)
                    .Item(34) = New TalroZo.DALDTOs.ProvasEquivFreq.DTODisciplinaProvaEquiv(34, eNivel, 7, "Educação Tecnológica", False, False, True)
                    .Item(19) = New TalroZo.DALDTOs.ProvasEquivFreq.DTODisciplinaProvaEquiv(19, eNivel, 12, "Educação Musical", False, False, True)
                    .Item(20) = New TalroZo.DALDTOs.ProvasEquivFreq.DTODisciplinaProvaEquiv(20, eNivel, 28, "Educação Física", False, False, True)
                    .Item(1006) = New TalroZo.DALDTOs.ProvasEquivFreq.DTODisciplinaProvaEquiv(1006, eNivel, 65, "Cidadania e Desenvolvimento", False, True, False)
                    ' Codes 71, 220 and 823 are separate entries under differently spelled names
                    ' but share the same third argument, 66, so a lookup by any of the three
                    ' yields that shared value.
                    .Item(71) = New TalroZo.DALDTOs.ProvasEquivFreq.DTODisciplinaProvaEquiv(71, eNivel, 66, "Tecnologias da Informação e Comunicação", True, False, False)
                    .Item(220) = New TalroZo.DALDTOs.ProvasEquivFreq.DTODisciplinaProvaEquiv(220, eNivel, 66, "Tecnologias da Informação e da Comunicação", True, False, False)
                    .Item(823) = New TalroZo.DALDTOs.ProvasEquivFreq.DTODisciplinaProvaEquiv(823, eNivel, 66, "Tecnologias de Informação e de Comunicação", True, False, False)

                End With

                dDisciplinasOficiais(eNivel) = dDisciplinasOficiais(eNivel)
            End Sub

        End Class


        Friend Class ProvasAnoLectivo2020
            Inherits ProvasAnoLectivo2018

            Public Overrides ReadOnly Property AnoLectivo As Integer
                Get
                    Return 2020
                End Get
            End Property

            Public Sub New()
                Dim eNivel As NivelEnsino = NivelEnsino.PriCiclo

                ' Only first-cycle entries change for 2020; the second-cycle entries set by
                ' ProvasAnoLectivo2018 pass through unchanged.
                With dDisciplinasOficiais(eNivel)
                    .Remove(521) ' deixa de existir J1
                    .Item(1020) = New TalroZo.DALDTOs.ProvasEquivFreq.DTODisciplinaProvaEquiv(1020, eNivel, 46, "Educação Artística", False, False, True)
                    .Item(20) = New TalroZo.DALDTOs.ProvasEquivFreq.DTODisciplinaProvaEquiv(20, eNivel, 47, "Educação Física", False, False, True)
                    .Item(1006) = New TalroZo.DALDTOs.ProvasEquivFreq.DTODisciplinaProvaEquiv(1006, eNivel, 48, "Cidadania e Desenvolvimento", False, True, False)

                End With

                dDisciplinasOficiais(eNivel) = dDisciplinasOficiais(eNivel)
            End Sub

        End Class

End Namespace
