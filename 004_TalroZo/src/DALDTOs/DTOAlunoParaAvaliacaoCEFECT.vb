' Holds five values for one record, which the constructor copies straight into private backing
' fields. The matching properties read and write those fields without checks. Nota is the only
' Double here, so it can carry fractional values, while Processo and the key fields are Integer.
Namespace DALDTOs

    Public Class DTOAlunoParaAvaliacaoCEFECT
        ''' <summary>
        ''' Assigns the backing fields directly rather than through the setters, so any logic later
        ''' placed in a setter would not run during construction.
        ''' </summary>
        Public Sub New(ByVal fkAluno As Integer, ByVal aluno As String, ByVal processo As Integer, ByVal nota As Double, ByVal pkMatricula As Integer)
            Me._FK_Aluno = fkAluno
            Me._Aluno = aluno
            Me._Processo = processo
            Me._Nota = nota
            Me._PK_Matricula = pkMatricula
        End Sub


        Public Property FK_Aluno As Integer
            Get
                Return _FK_Aluno
            End Get
            Set(value As Integer)
                _FK_Aluno = value
            End Set
        End Property
        Public Property Aluno As String
            Get
                Return _Aluno
            End Get
            Set(value As String)
                _Aluno = value
            End Set
        End Property
        Public Property Processo As Integer
            Get
                Return _Processo
            End Get
            Set(value As Integer)
                _Processo = value
            End Set
        End Property
        Public Property Nota As Double
            Get
                Return _Nota
            End Get
            Set(value As Double)
                _Nota = value
            End Set
        End Property

        Public Property PK_Matricula As Integer
            Get
                Return _PK_Matricula
            End Get
            Set(value As Integer)
                _PK_Matricula = value
            End Set
        End Property

        ''' <summary>
        ''' Fields are declared after the properties, and their order has no effect because each one
        ''' is named explicitly in the constructor.
        ''' </summary>
        Private _FK_Aluno As Integer
        Private _PK_Matricula As Integer
        Private _Aluno As String
        Private _Processo As Integer
        Private _Nota As Double

    End Class

End Namespace
