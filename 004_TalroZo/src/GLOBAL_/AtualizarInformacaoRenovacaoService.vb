Namespace GLOBAL_
    ''' <summary>
    ''' The guardians' requests to update their data at the enrolment renewal.
    ''' </summary>
    Partial Public Class AtualizarInformacaoRenovacaoService
        ''' <summary>
        ''' One consent of the guardian's form: its name and whether it was given.
        ''' </summary>
        Public Class ConsentimentoCheck
            Public Property Id As String
            Public Property Checked As Boolean
        End Class
    End Class
End Namespace
