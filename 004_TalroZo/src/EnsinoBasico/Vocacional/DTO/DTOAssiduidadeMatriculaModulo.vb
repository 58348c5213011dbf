' Holds one module's attendance figures for one enrolment and works out its attendance percentage
' on demand. The percentage is never stored: each read of Assiduidade_Numerico recomputes it from
' Tempos_Modulo, Total_Sumarios and Total_Faltas through the shared CalculaAssiduidade, and
' Assiduidade_Texto builds on that. The numbers therefore follow any later change to those three
' properties.
Namespace EnsinoBasico.Vocacional.DTO
    Public Class DTOAssiduidadeMatriculaModulo
        Public Property PK_Aluno As Integer
        Public Property PK_Matricula As Integer
        Public Property PK_MatrizModuloVocacional As Integer
        Public Property Numero_Modulo As Integer
        Public Property Nome_Modulo As String
        Public Property Carga_HorariaModulo As Double
        Public Property Tempos_Modulo As Integer
        Public Property Total_Faltas As Integer
        Public Property Total_Sumarios As Integer

        Public ReadOnly Property Assiduidade_Numerico As Double
            Get
                Return CalculaAssiduidade(Tempos_Modulo, Total_Sumarios, Total_Faltas)
            End Get
        End Property

        Public ReadOnly Property Assiduidade_Texto As String
            Get
                ' The value is already floored, so the text is a whole number plus a spaced sign,
                ' for example "80 %".
                Return $"{Assiduidade_Numerico} %"
            End Get
        End Property

        ''' <summary>
        ''' Nome_Modulo starts as an empty string rather than Nothing, so text built from it does
        ''' not meet a null.
        ''' </summary>
        Sub New()
            PK_Aluno = 0
            PK_Matricula = 0
            PK_MatrizModuloVocacional = 0
            Numero_Modulo = 0
            Nome_Modulo = ""
            Carga_HorariaModulo = 0
            Tempos_Modulo = 0
            Total_Faltas = 0
            Total_Sumarios = 0
        End Sub

        ''' <summary>
        ''' Total_Sumarios comes before Total_Faltas here, which is the reverse of the property
        ''' order, so callers must pass the two counts in this order.
        ''' </summary>
        Sub New(PK_Aluno As Integer, PK_Matricula As Integer, PK_MatrizModuloVocacional As Integer, Numero_Modulo As Integer, Nome_Modulo As String, Carga_HorariaModulo As Double, Tempos_Modulo As Integer, Total_Sumarios As Integer, Total_Faltas As Integer)
            Me.PK_Aluno = PK_Aluno
            Me.PK_Matricula = PK_Matricula
            Me.PK_MatrizModuloVocacional = PK_MatrizModuloVocacional
            Me.Numero_Modulo = Numero_Modulo
            Me.Nome_Modulo = Nome_Modulo
            Me.Carga_HorariaModulo = Carga_HorariaModulo
            Me.Tempos_Modulo = Tempos_Modulo
            Me.Total_Sumarios = Total_Sumarios
            Me.Total_Faltas = Total_Faltas
        End Sub

        Public Shared Function CalculaAssiduidade(Tempos_Modulo As Integer, Total_Sumarios As Integer, Total_Faltas As Integer) As Double
            Dim Assiduidade As Double
            ' Division is floating point and then floored; for example 30 slots, 25 summaries and
            ' 3 absences give 2200 / 30 = 73.33, which becomes 73. A zero or negative
            ' Tempos_Modulo leaves the default 0.
            If (Tempos_Modulo > 0) Then Assiduidade = Math.Floor(((Total_Sumarios - Total_Faltas) * 100) / Tempos_Modulo)

            'limitar 0%-100%
            If Assiduidade < 0 Then Assiduidade = 0
            If Assiduidade > 100 Then Assiduidade = 100

            Return Assiduidade
        End Function
    End Class
End Namespace
