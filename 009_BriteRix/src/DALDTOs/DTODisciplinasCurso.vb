' Describes one subject's place in a course's curricular matrix: its order, its training component
' and the hours it gets, both fixed and per year. Each constructor argument is written straight
' into a private field behind a plain read-write property. The object is therefore complete after
' one call and can be adjusted afterwards through the setters.
Namespace DALDTOs
    Partial Public Class DTODisciplinasCurso
        ''' <summary>
        ''' Backing fields for the properties below. The constructor writes them directly, which has
        ''' the same effect as calling the setters, since those only store the value.
        ''' </summary>
        Private _IDMatrizCurricular As Integer
        Private _Fk_Disciplina As Integer
        Private _NomeExtenso As String
        ''' <summary>
        ''' The hour values are Double, so fractional hours are kept exactly as given.
        ''' </summary>
        Private _HorasFixas As Double
        Private _Ordem As Integer
        Private _Horas1Ano As Double
        Private _Horas2Ano As Double
        Private _HorasTotal As Double
        Private _ID_ComponenteFormacao As Integer
        Private _Componente_Formacao As String

        Public Property IDMatrizCurricular As Integer
            Get
                Return Me._IDMatrizCurricular
            End Get
            Set(value As Integer)
                Me._IDMatrizCurricular = value
            End Set
        End Property

        Public Property Fk_Disciplina As Integer
            Get
                Return Me._Fk_Disciplina
            End Get
            Set(value As Integer)
                Me._Fk_Disciplina = value
            End Set
        End Property

        Public Property NomeExtenso As String
            Get
                Return Me._NomeExtenso
            End Get
            Set(value As String)
                Me._NomeExtenso = value
            End Set
        End Property

        Public Property HorasFixas As Double
            Get
                Return Me._HorasFixas
            End Get
            Set(value As Double)
                Me._HorasFixas = value
            End Set
        End Property

        Public Property Ordem As Integer
            Get
                Return Me._Ordem
            End Get
            Set(value As Integer)
                Me._Ordem = value
            End Set
        End Property

        Public Property Horas1Ano As Double
            Get
                Return Me._Horas1Ano
            End Get
            Set(value As Double)
                Me._Horas1Ano = value
            End Set
        End Property

        Public Property Horas2Ano As Double
            Get
                Return Me._Horas2Ano
            End Get
            Set(value As Double)
                Me._Horas2Ano = value
            End Set
        End Property

        ''' <summary>
        ''' HorasTotal is stored as supplied, not computed, because nothing here adds Horas1Ano and
        ''' Horas2Ano. A total of 150 passed alongside 60 and 80 stays 150, and changing a yearly
        ''' value later leaves the total unchanged.
        ''' </summary>
        Public Property HorasTotal As Double
            Get
                Return Me._HorasTotal
            End Get
            Set(value As Double)
                Me._HorasTotal = value
            End Set
        End Property

        Public Property ID_ComponenteFormacao As Integer
            Get
                Return Me._ID_ComponenteFormacao
            End Get
            Set(value As Integer)
                Me._ID_ComponenteFormacao = value
            End Set
        End Property

        Public Property Componente_Formacao As String
            Get
                Return Me._Componente_Formacao
            End Get
            Set(value As String)
                Me._Componente_Formacao = value
            End Set
        End Property

        ''' <summary>
        ''' Parameter names differ from the properties they fill: PKMatrizCurricular goes to
        ''' IDMatrizCurricular, NomeDisciplina to NomeExtenso and OrdemDisciplina to Ordem.
        ''' HorasAno1, HorasAno2 and TotalHoras go to the yearly and total hours. No argument is
        ''' validated, so a Nothing name or negative hours are kept as passed. Horas3Ano is not
        ''' among the parameters and stays 0 after construction.
        ''' </summary>
        Public Sub New(ByVal PKMatrizCurricular As Integer,
                       ByVal FKDisciplina As Integer,
                       ByVal NomeDisciplina As String,
                       ByVal HorasFixasDisciplina As Double,
                       ByVal OrdemDisciplina As Integer,
                       ByVal HorasAno1 As Double,
                       ByVal HorasAno2 As Double,
                       ByVal TotalHoras As Double,
                       ByVal IDComponenteFormacao As Integer,
                       ByVal ComponenteFormacao As String)
            Me._IDMatrizCurricular = PKMatrizCurricular
            Me._Fk_Disciplina = FKDisciplina
            Me._NomeExtenso = NomeDisciplina
            Me._HorasFixas = HorasFixasDisciplina
            Me._Ordem = OrdemDisciplina
            Me._Horas1Ano = HorasAno1
            Me._Horas2Ano = HorasAno2
            Me._HorasTotal = TotalHoras
            Me._ID_ComponenteFormacao = IDComponenteFormacao
            Me._Componente_Formacao = ComponenteFormacao

        End Sub


        ''' <summary>The hours of the third year, for three-year courses; set after construction.</summary>
        Public Property Horas3Ano As Double

    End Class
End Namespace
