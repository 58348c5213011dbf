Namespace DALDTOs
''' <summary>
''' One attendance record (day and hours) of a CEF student's work placement, read by column name.
''' </summary>
Public Class DTOCEFECTAssiduidade
    Public Property PK_MatriculaAlunoAssiduidadeCEFECT As Integer
    Public Property FK_MatriculaAlunoCEFECT As Integer
    Public Property Data As Date
    Public Property Horas As Decimal
End Class

End Namespace
