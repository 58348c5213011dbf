Namespace DAL
    Partial Public Class ProfessorService

        ''' <summary>
        ''' Records the teacher's summary as the 17-argument GavaSumarioProfessor does (logged), then writes the two flags
        ''' the row also holds: a lesson with an asynchronous part and an unnumbered summary. With semLog the row is
        ''' written without opening and closing the summary log (every caller passes False).
        ''' </summary>
        Public Function GavaSumarioProfessor(ByVal IDSumario As Integer, ByVal FK_Professor As Integer, ByVal DataSumario As Date, ByVal FK_TempoLectivo As Integer,
                                             ByVal FK_Turma As Integer, ByVal FK_OfertaTurno As Integer, ByVal FK_Disciplina As Integer, ByVal FK_DistribuicaoModulo As Integer,
                                             ByVal NumeroSumario As Integer, ByVal DescricaoSumario As String, ByVal HoraInicio As String, ByVal HoraFim As String,
                                             ByVal AulasConjuntas As String, ByVal TipoDoSumario As Integer, ByVal IDUtilizador As Integer, ByVal TipoUtilizador As String,
                                             ByVal EnderecoIP As String, ByVal semLog As Boolean, ByVal AulaComParteAssincrona As Boolean, ByVal SumarioNaoNumerado As Boolean) As Integer
            ' The tag is the user ID, user type and IP address joined by "#" and cut to 50
            ' characters, as in the 17-argument overload. This method uses the same tag for every
            ' save it makes.
            Dim utilizadorLOG As String = Mid(CStr(IDUtilizador) + "#" + TipoUtilizador + "#" + EnderecoIP, 1, 50)
            Dim id As Integer
            ' This branch opens and closes no summary log entry. It sets DataGravacao to the
            ' current time rather than to the lesson date followed by the stored ModifiedOn, and
            ' it saves the row only once before the flags are written.
            If semLog Then
                Dim SA As New ProfessorSumario(IDSumario)
                SA.Fk_Professor = FK_Professor
                SA.DataSumario = DataSumario
                SA.Fk_TempoLectivo = FK_TempoLectivo
                SA.Fk_Turma = FK_Turma
                SA.Fk_OfertaTurno = FK_OfertaTurno
                SA.Fk_Disciplina = FK_Disciplina
                SA.Fk_DistribuicaoModulo = FK_DistribuicaoModulo
                SA.NumeroSumario = NumeroSumario
                SA.DescricaoSumario = DescricaoSumario
                SA.DataGravacao = Now
                SA.HoraInicio = HoraInicio
                SA.HoraFim = HoraFim
                SA.SumarioAulasConjuntas = AulasConjuntas
                SA.TipoSumario = TipoDoSumario
                SA.Save(utilizadorLOG)
                ' The key is read after Save because the key the row was saved under is only
                ' certain once it has been saved.
                id = SA.Pk_ProfessorSumario
            Else
                ' The logged overload saves the row twice inside the log entry and returns the key
                ' it was saved under.
                id = GavaSumarioProfessor(IDSumario, FK_Professor, DataSumario, FK_TempoLectivo, FK_Turma, FK_OfertaTurno, FK_Disciplina, FK_DistribuicaoModulo,
                                          NumeroSumario, DescricaoSumario, HoraInicio, HoraFim, AulasConjuntas, TipoDoSumario, IDUtilizador, TipoUtilizador, EnderecoIP)
            End If

            ' On both paths the row is reloaded by the key it was saved under, and then saved
            ' again with only the two flags changed. This step needs id, so it must stay after the
            ' branch.
            Dim gravado As New ProfessorSumario(id)
            gravado.AulaComParteAssincrona = AulaComParteAssincrona
            gravado.SumarioNaoNumerado = SumarioNaoNumerado
            gravado.Save(utilizadorLOG)
            Return id
        End Function

    End Class
End Namespace
