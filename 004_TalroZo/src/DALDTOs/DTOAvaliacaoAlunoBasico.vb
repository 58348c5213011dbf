' Read-only summary of a student's grade in one subject; only the constructor fills it, and the
' class decides whether the final grade passes.
Namespace DALDTOs

    Public Class DTOAvaliacaoAlunoBasico
        Private _FK_Disciplina As Integer
        Public ReadOnly Property FK_Disciplina() As Integer
            Get
                Return _FK_Disciplina
            End Get
        End Property
        Private _Nota As String
        Public ReadOnly Property Nota() As String
            Get
                Return _Nota
            End Get
        End Property
        Private _Nota_Positiva As Boolean
        Public ReadOnly Property Nota_Positiva() As Boolean
            Get
                Return _Nota_Positiva
            End Get
        End Property
        Private _Nota_Final As Integer
        Public ReadOnly Property Nota_Final() As Integer
            Get
                Return _Nota_Final
            End Get
        End Property
        ''' <summary>
        ''' When Nota is numeric, the pass test is Nota_Final &gt; 2, so 3 passes and 2 fails;
        ''' otherwise, including Nothing or non-numeric text, the stored Nota_Positiva flag is
        ''' returned. The check on Nota picks the branch, while the number compared comes from
        ''' Nota_Final.
        ''' </summary>
        Public ReadOnly Property Nota_Final_Positiva() As Boolean
            Get
                If (IsNumeric(_Nota)) Then
                    Return _Nota_Final > 2
                Else
                    Return _Nota_Positiva
                End If

            End Get
        End Property

        Public Sub New(fkDisciplina As Integer, nota As String, notapositiva As Boolean, notafinal As Integer)
            _FK_Disciplina = fkDisciplina
            _Nota = nota
            _Nota_Positiva = notapositiva
            _Nota_Final = notafinal
        End Sub
    End Class

End Namespace
