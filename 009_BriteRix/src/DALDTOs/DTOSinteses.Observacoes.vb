Namespace DALDTOs
    Partial Public Class DTOSinteses

        ' The teachers' synthesis record (ProfessorSintese) holds no observations per term, so these stay empty unless a caller sets them
        ''' <summary>The observations of each term, read beside the difficulties and strategies (TalroZo's SintesesService).</summary>
        Public Property _Observacoes1Periodo As String
        Public Property _Observacoes2Periodo As String
        Public Property _Observacoes3Periodo As String

    End Class
End Namespace
