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

    ''' <summary>
    ''' Copies the module lines of one enrolment line to another, as the other grade copies do: each module the
    ''' origin line has (and has not deleted) gets its status and status date in the target line, on the target's
    ''' line of that module when there is one, else on a new line. Target modules with no origin stay as they are.
    ''' </summary>
    Public Sub GravarNotasDosModulosNoutraMatricula(fromPKLinhaMatricula As Integer, toPKLinhaMatricula As Integer)
        Dim origem = New LinhaMatriculaModuloVocacionalCollection().Where(LinhaMatriculaModuloVocacional.Columns.Fk_LinhaMatricula, fromPKLinhaMatricula).Load()
        Dim destino = New LinhaMatriculaModuloVocacionalCollection().Where(LinhaMatriculaModuloVocacional.Columns.Fk_LinhaMatricula, toPKLinhaMatricula).Load()
        Dim gravar As New LinhaMatriculaModuloVocacionalCollection()
        For Each modulo As LinhaMatriculaModuloVocacional In origem
            If modulo.DeletedOnHasValue Then Continue For
            Dim idModulo = modulo.Fk_MatrizModuloVocacional
            Dim alvo = destino.FirstOrDefault(Function(x) x.Fk_MatrizModuloVocacional = idModulo AndAlso Not x.DeletedOnHasValue)
            If alvo Is Nothing Then alvo = New LinhaMatriculaModuloVocacional() With {.Fk_LinhaMatricula = toPKLinhaMatricula, .Fk_MatrizModuloVocacional = idModulo}
            alvo.Fk_Situacao = modulo.Fk_Situacao
            If modulo.DataSituacaoHasValue Then
                alvo.DataSituacao = modulo.DataSituacao
            Else
                alvo.DataSituacaoHasValue = False
            End If
            gravar.Add(alvo)
        Next
        gravar.BatchSave()
    End Sub

End Class
End Namespace
