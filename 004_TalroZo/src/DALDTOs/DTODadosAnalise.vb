' Groups the keys for one analysis row: a year, the grade of each of three periods, and a subject.
' Each is an Integer behind a plain property, and the constructor fills them in one call.
Namespace DALDTOs
    Public Class DTODadosAnalise

        Private _Fk_Ano As Integer
        ''' <summary>
        ''' There is one field per period: period 1 maps to the first of these three, period 2 to
        ''' the second and period 3 to the third, matching the constructor's argument order.
        ''' </summary>
        Private _Fk_Nota1Periodo As Integer
        Private _Fk_Nota2Periodo As Integer
        Private _Fk_Nota3Periodo As Integer
        Private _Fk_Disciplina As Integer

        Public Property Fk_Ano As Integer
            Get
                Return _Fk_Ano
            End Get
            Set(value As Integer)
                _Fk_Ano = value
            End Set
        End Property
        Public Property Fk_Nota1Periodo As Integer
            Get
                Return _Fk_Nota1Periodo
            End Get
            Set(value As Integer)
                _Fk_Nota1Periodo = value
            End Set
        End Property
        Public Property Fk_Nota2Periodo As Integer
            Get
                Return _Fk_Nota2Periodo
            End Get
            Set(value As Integer)
                _Fk_Nota2Periodo = value
            End Set
        End Property
        Public Property Fk_Nota3Periodo As Integer
            Get
                Return _Fk_Nota3Periodo
            End Get
            Set(value As Integer)
                _Fk_Nota3Periodo = value
            End Set
        End Property
        Public Property Fk_Disciplina As Integer
            Get
                Return _Fk_Disciplina
            End Get
            Set(value As Integer)
                _Fk_Disciplina = value
            End Set
        End Property

        ''' <summary>
        ''' The parameters share names with the properties, so inside this body the bare names mean
        ''' the arguments. That is why the assignments target the underscored fields directly.
        ''' </summary>
        Public Sub New(ByVal Fk_Ano As Integer, ByVal Fk_NotaPrimeiroPeriodo As Integer, ByVal Fk_NotaSegundoPeriodo As Integer, ByVal Fk_NotaTerceiroPeriodo As Integer, ByVal Fk_Disciplina As Integer)

            _Fk_Ano = Fk_Ano
            _Fk_Nota1Periodo = Fk_NotaPrimeiroPeriodo
            _Fk_Nota2Periodo = Fk_NotaSegundoPeriodo
            _Fk_Nota3Periodo = Fk_NotaTerceiroPeriodo
            _Fk_Disciplina = Fk_Disciplina

        End Sub

    End Class
End Namespace
