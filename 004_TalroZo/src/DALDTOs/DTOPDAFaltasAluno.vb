' Carries one enrolment's lesson and absence counts for a discipline, together with the keys that
' locate it (matricula, disciplina, oferta turno, grupo opção disciplinar). It also derives totals
' from those counts. FaltasTotais sums justified, unjustified and disciplinary absences, and
' AulasAssistidas subtracts that sum from AulasDadas. The parameterless constructor chains to the
' full one with all zeros and False.
Namespace DALDTOs

        Partial Public Class DTOPDAFaltasAluno

            Public Property PK_Matricula As Integer
            Public Property AulasPrevistas As Integer
            Public Property AulasDadas As Integer
            Public Property FaltasJustificadas As Integer
            Public Property FaltasInjustificadas As Integer
            Public Property FaltasDisciplinares As Integer
            Public Property FaltasMaterial As Integer
            Public Property FaltasTPC As Integer
            Public Property PK_Disciplina As Integer
            Public Property PK_OfertaTurno As Integer
            Public Property PK_GrupoOpcaoDisciplinar As Integer
            Public Property EnsinoArticulado As Boolean

            ''' <summary>
            ''' Lessons attended are AulasDadas minus FaltasTotais, clamped at zero so that more
            ''' absences than lessons given never yields a negative count. For example, 20 lessons
            ''' with 3 justified, 2 unjustified and 1 disciplinary absence give 14. With 25 absences
            ''' over the same 20 lessons the result is -5, which is returned as 0.
            ''' </summary>
            Public ReadOnly Property AulasAssistidas As Integer
                Get
                    Dim value As Integer = AulasDadas - FaltasTotais
                    Return If(value < 0, 0, value)
                End Get
            End Property

            ''' <summary>
            ''' Disciplinary absences are left out here, unlike FaltasTotais.
            ''' </summary>
            Public ReadOnly Property FaltasTotaisJustificadasEInjustificadas() As Integer
                Get
                    Return FaltasJustificadas + FaltasInjustificadas
                End Get

            End Property

            ''' <summary>
            ''' AulasAssistidas depends on this sum. FaltasMaterial and FaltasTPC are not part of
            ''' it, so changing those two never affects the attended count.
            ''' </summary>
            Public ReadOnly Property FaltasTotais() As Integer
                Get
                    Return FaltasJustificadas + FaltasInjustificadas + FaltasDisciplinares
                End Get
            End Property

            Public ReadOnly Property FaltasInjustificadasEDisciplinares() As Integer
                Get
                    Return FaltasInjustificadas + FaltasDisciplinares
                End Get
            End Property

            ''' <summary>
            ''' FaltasMaterial and FaltasTPC are not parameters here. They stay 0 until a caller
            ''' sets them through their properties.
            ''' </summary>
            Public Sub New(ByVal pkMatricula As Integer,
                           ByVal aulasPrevistas As Integer,
                           ByVal aulasDadas As Integer,
                           ByVal faltasJustificadas As Integer,
                           ByVal faltasInjustificadas As Integer,
                           ByVal faltasDisciplinares As Integer,
                           ByVal pkDisciplina As Integer,
                           ByVal pkOfertaTurno As Integer,
                           ByVal pkGrupoOpcaoDisciplinar As Integer,
                           ByVal ensinoArticulado As Boolean)

                Me.PK_Matricula = pkMatricula
                Me.AulasPrevistas = aulasPrevistas
                Me.AulasDadas = aulasDadas
                Me.FaltasJustificadas = faltasJustificadas
                Me.FaltasInjustificadas = faltasInjustificadas
                Me.FaltasDisciplinares = faltasDisciplinares
                Me.PK_Disciplina = pkDisciplina
                Me.PK_OfertaTurno = pkOfertaTurno
                Me.PK_GrupoOpcaoDisciplinar = pkGrupoOpcaoDisciplinar
                Me.EnsinoArticulado = ensinoArticulado

            End Sub

            ''' <summary>
            ''' Chains through MyClass.New so that the empty object follows the same assignment
            ''' path, with every count and key at 0 and EnsinoArticulado False.
            ''' </summary>
            Public Sub New()
                MyClass.New(0, 0, 0, 0, 0, 0, 0, 0, 0, False)
            End Sub

        End Class

End Namespace
