Imports InovarDal.DALENSINOBASICO

Namespace EnsinoBasico.Vocacional
''' <summary>
''' The enrolment side of the vocational courses: the basic enrolment service, with the module
''' lines under each enrolment line.
''' </summary>
Public Class MatriculaService
    Inherits EnsinoBasico.MatriculaService

    ''' <summary>
    ''' Gives every module line of the enrolment line the line's status and status date (no date
    ''' when the line has none). An unknown line changes nothing.
    ''' </summary>
    Public Sub GravarSituacaoDataSituacaoDaLinhaMatricula(pkLinhaMatricula As Integer, user As String, ip As String)
        Dim linha As New LinhaMatricula(pkLinhaMatricula)
        If linha.IsNew Then Return

        Dim modulos = New LinhaMatriculaModuloVocacionalCollection().Where(LinhaMatriculaModuloVocacional.Columns.Fk_LinhaMatricula, pkLinhaMatricula).Load()
        For Each modulo As LinhaMatriculaModuloVocacional In modulos
            modulo.Fk_Situacao = linha.Fk_SituacaoMatricula
            If linha.DataSituacaoHasValue Then
                modulo.DataSituacao = linha.DataSituacao
            Else
                modulo.DataSituacaoHasValue = False
            End If
        Next
        modulos.BatchSave(UtilService.BuildBySubSonic(user, ip, 50))
    End Sub

End Class
End Namespace
