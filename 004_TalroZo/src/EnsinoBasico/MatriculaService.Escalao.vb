Namespace EnsinoBasico
    Partial Public Class MatriculaService

        ''' <summary>
        ''' Writes a SASE tier (its abbreviation, POPH codes as that year reads them; tier 0 clears it) and
        ''' the family allowance tier on the enrolment; a changed tier takes DataAlteracaoEscalao as its date.
        ''' </summary>
        Public Sub SaveEscalao(pkMatricula As Integer, pkEscalao As Integer, AbonoFamilia As Integer, user As String, EnderecoIP As String, DataAlteracaoEscalao As Date)
            Dim mat As New InovarDal.DALENSINOBASICO.Matricula(pkMatricula)
            If mat.IsNew Then Exit Sub
            Dim tipo As String = ""
            If pkEscalao <> 0 Then
                Dim escalao As New InovarDal.DALSASE.Escalo(pkEscalao)
                tipo = escalao.Abreviatura & ""
                If tipo.Contains("POPH") Then tipo = New SASE.EscaloesService().GetConversionTipoEscalaoPOPH(escalao.AnoLectivo, tipo)
            End If
            If mat.EscalaoAse <> tipo Then mat.DataAlteracaoEscalao = DataAlteracaoEscalao.Date
            mat.EscalaoAse = tipo
            mat.EscalaoAbonoFamilia = AbonoFamilia
            mat.Save(Mid(user, 1, 50))
        End Sub

    End Class
End Namespace
