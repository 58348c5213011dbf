' Carries one subject row of a student's absences as seen by the class director. It holds the
' subject name and enrolment situation, absence counts per type, recovered absences, and the keys
' of the subject, enrolment line, option group, shift offer and curriculum matrix. It also holds
' the teacher's name and the subject type. The single constructor fills every property except
' InformacaoApoio, which stays Nothing until a caller assigns a support-teacher record.
Namespace DALDTOs
    Public Class DTOFaltasAlunoDirectorTurma

        Public Property InformacaoApoio As InfomacaoApoio
        Public Property Disciplina As String
        Public Property SitDisciplina As String
        ''' <summary>
        ''' Absence totals are Double, so fractional counts pass through unchanged.
        ''' </summary>
        Public Property FaltaI As Double
        Public Property FaltaJ As Double
        Public Property FaltaD As Double
        Public Property FaltaM As Double
        Public Property FaltaP As Double
        Public Property FaltaMi As Double
        Public Property FaltaMx As Double
        Public Property IDDisciplina As Integer
        Public Property IDLinhaMatricula As Integer
        Public Property FK_GrupoOpcaoDisciplinar As Integer
        Public Property FK_OfertaTurno As Integer
        Public Property Faltas_RecuperaI As Double
        Public Property Faltas_RecuperaJ As Double
        Public Property Falta_TPC As Double
        Public Property PK_MatrizCurricular As Integer
        Public Property NomeDocente As String
        Public Property IDTipoDisciplina As Integer

        ''' <summary>
        ''' Arguments are positional and do not follow the property order: tipoFaltaP comes after
        ''' faltasRecuperaJ, and tipoFaltasTPC follows it. A call that lists values in declaration
        ''' order would put them into the wrong fields without any compile error, since all of them
        ''' are Double.
        ''' </summary>
        Public Sub New(nomeDisciplina As String, situacaoMatricula As String, TipoFaltaI As Double, tipoFaltaJ As Double, _
                       tipoFaltaD As Double, tipoFaltaM As Double, tipoFaltaMi As Double, tipoFaltaMx As Double, _
                       pkDisciplina As Integer, pkLinhaMatricula As Integer, fkGrupoOpcaoDisciplinar As Integer, _
                       fkOfertaTurno As Integer, faltasRecuperaI As Double, faltasRecuperaJ As Double, tipoFaltaP As Double, tipoFaltasTPC As Double, _
                       pkMatrizCurricular As Integer, nomeDocente As String, idTipoDisciplina As Integer)

            Me.Disciplina = nomeDisciplina
            Me.SitDisciplina = situacaoMatricula

            Me.FaltaI = TipoFaltaI
            Me.FaltaJ = tipoFaltaJ
            Me.FaltaD = tipoFaltaD
            Me.FaltaM = tipoFaltaM
            Me.FaltaMi = tipoFaltaMi
            Me.FaltaMx = tipoFaltaMx
            Me.IDDisciplina = pkDisciplina
            Me.IDLinhaMatricula = pkLinhaMatricula
            Me.FK_GrupoOpcaoDisciplinar = fkGrupoOpcaoDisciplinar
            Me.FK_OfertaTurno = fkOfertaTurno
            Me.Faltas_RecuperaI = faltasRecuperaI
            Me.Faltas_RecuperaJ = faltasRecuperaJ
            Me.FaltaP = tipoFaltaP
            Me.Falta_TPC = tipoFaltasTPC
            Me.PK_MatrizCurricular = pkMatrizCurricular
            Me.NomeDocente = nomeDocente
            Me.IDTipoDisciplina = idTipoDisciplina

        End Sub

        ''' <summary>
        ''' Nested holder for a support teacher's id and group, exposed as public fields rather than
        ''' properties; the outer constructor never creates one.
        ''' </summary>
        Public Class InfomacaoApoio
            Public IDProfessorApoio As Integer
            Public Grupo As String

            Public Sub New(idProfessor As Integer, grupo As String)
                Me.IDProfessorApoio = idProfessor
                Me.Grupo = grupo
            End Sub
        End Class

    End Class
End Namespace
