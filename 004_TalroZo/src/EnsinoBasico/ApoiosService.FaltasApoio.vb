Imports MilaLia.Core.Extensions.Data

Namespace EnsinoBasico
    Partial Public Class ApoiosService

        ''' <summary>A support summary of a student with the absences recorded in it.</summary>
        Public Class SumarioComFaltas
            Public Property idSumario As Integer
            Public Property Data As Date
            Public Property HoraInicio As String = ""
            Public Property HoraTermo As String = ""
            Public Property Hora As String = ""
            Public Property idAluno As Integer
            Public Property NomeDisciplina As String = ""
            Public Property GrupoApoio As String = ""
            Public Property lFaltas As New List(Of AtividadesNaoLetivas.Falta)
            ''' <summary>The justification reason given for the summary's justified absences; 0 when none is.</summary>
            Public Property IdMotivoJustificacaoFalta As Integer

            Public Function HasMotive() As Boolean
                Return IdMotivoJustificacaoFalta > 0
            End Function

            Public Function GetMotiveId() As Integer
                Return IdMotivoJustificacaoFalta
            End Function
        End Class

        ''' <summary>A student's support in a subject with its absences.</summary>
        Public Class FaltasApoio
            Public Property Apoio As String = ""
            Public Property IDDisciplina As Integer
            Public Property NomeDisciplina As String = ""
            Public Property Faltas As New List(Of Falta)

            ''' <summary>One absence of a support: its type and day.</summary>
            Public Class Falta
                Public Property IDTipoFalta As Integer
                Public Property DataFalta As Date
            End Class
        End Class

        ''' <summary>A support absence row (IDTipoFalta, DataFalta, IdDiscip) as GetFaltasApoioAlunoAnoLetivo reads it.</summary>
        Private Class DB_Falta
            Public Property IdDisc As Integer
            Public Property Falta As FaltasApoio.Falta

            Public Shared Function Create(r As DataRow) As DB_Falta
                Return New DB_Falta With {
                    .IdDisc = DataRows.Try(r, "IdDiscip", 0),
                    .Falta = New FaltasApoio.Falta With {
                        .IDTipoFalta = DataRows.Try(r, "IDTipoFalta", 0),
                        .DataFalta = DataRows.Try(Of Date)(r, "DataFalta", Date.MinValue)}}
            End Function
        End Class

    End Class
End Namespace
