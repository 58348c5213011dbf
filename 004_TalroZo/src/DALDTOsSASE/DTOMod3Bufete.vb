' Holds one row of figures: a key, an integer record type and a description, followed by 18 Double
' values. Those values form the groups Ciclo_1, Ciclo_2, Ciclo_3, Sec, POPH_Basico and POPH_Sec,
' each split into A, B and SD columns, plus three Double totals for professores, funcionarios and
' outros. The only way to create an instance is the 24-argument constructor, which writes every
' backing field directly. After that, each value can be read or replaced through its property. No
' value is derived from another inside the class, so columns and totals agree only if the caller
' makes them agree.
Namespace DALDTOsSASE

    ''' <summary>
    ''' Because a constructor with parameters is declared, Visual Basic generates no parameterless
    ''' one, so an instance cannot be created without supplying all 24 values.
    ''' </summary>
    Public Class DTOMod3Bufete

        ''' <summary>
        ''' The backing fields are written only by the constructor and by the property setters
        ''' below.
        ''' </summary>
        Private _PK_Mod3Bufete As Integer
        Private _Tipo_Registo As Integer
        Private _Descricao_Registo As String
        ''' <summary>
        ''' The Ciclo fields follow the pattern cycle number then column, so _Ciclo_2SD is cycle 2,
        ''' column SD. The Sec and POPH fields repeat the same A, B and SD split.
        ''' </summary>
        Private _Ciclo_1A As Double
        Private _Ciclo_1B As Double
        Private _Ciclo_1SD As Double
        Private _Ciclo_2A As Double
        Private _Ciclo_2B As Double
        Private _Ciclo_2SD As Double
        Private _Ciclo_3A As Double
        Private _Ciclo_3B As Double
        Private _Ciclo_3SD As Double
        Private _Sec_A As Double
        Private _Sec_B As Double
        Private _Sec_SD As Double
        Private _POPH_BasicoA As Double
        Private _POPH_BasicoB As Double
        Private _POPH_BasicoSD As Double
        Private _POPH_SecA As Double
        Private _POPH_SecB As Double
        Private _POPH_SecSD As Double
        ''' <summary>
        ''' The three totals are stored as supplied and are not sums of the columns above, so
        ''' editing a column leaves every total unchanged.
        ''' </summary>
        Private _Total_Professores As Double
        Private _Total_Funcionarios As Double
        Private _Total_Outros As Double

#Region "Property"

        ''' <summary>
        ''' Each property in this class is a plain get/set over its backing field with no
        ''' validation. Negative numbers, NaN or a Nothing description are accepted and returned
        ''' exactly as given.
        ''' </summary>
        Public Property PK_Mod3Bufete() As Integer
            Get
                Return _PK_Mod3Bufete
            End Get
            Set(ByVal value As Integer)
                _PK_Mod3Bufete = value
            End Set
        End Property

        Public Property Tipo_Registo() As Integer
            Get
                Return _Tipo_Registo
            End Get
            Set(ByVal value As Integer)
                _Tipo_Registo = value
            End Set
        End Property

        Public Property Descricao_Registo() As String
            Get
                Return _Descricao_Registo
            End Get
            Set(ByVal value As String)
                _Descricao_Registo = value
            End Set
        End Property

        Public Property Ciclo_1A() As Double
            Get
                Return _Ciclo_1A
            End Get
            Set(ByVal value As Double)
                _Ciclo_1A = value
            End Set
        End Property

        Public Property Ciclo_1B() As Double
            Get
                Return _Ciclo_1B
            End Get
            Set(ByVal value As Double)
                _Ciclo_1B = value
            End Set
        End Property

        Public Property Ciclo_1SD() As Double
            Get
                Return _Ciclo_1SD
            End Get
            Set(ByVal value As Double)
                _Ciclo_1SD = value
            End Set
        End Property

        Public Property Ciclo_2A() As Double
            Get
                Return _Ciclo_2A
            End Get
            Set(ByVal value As Double)
                _Ciclo_2A = value
            End Set
        End Property

        Public Property Ciclo_2B() As Double
            Get
                Return _Ciclo_2B
            End Get
            Set(ByVal value As Double)
                _Ciclo_2B = value
            End Set
        End Property

        Public Property Ciclo_2SD() As Double
            Get
                Return _Ciclo_2SD
            End Get
            Set(ByVal value As Double)
                _Ciclo_2SD = value
            End Set
        End Property

        Public Property Ciclo_3A() As Double
            Get
                Return _Ciclo_3A
            End Get
            Set(ByVal value As Double)
                _Ciclo_3A = value
            End Set
        End Property

        Public Property Ciclo_3B() As Double
            Get
                Return _Ciclo_3B
            End Get
            Set(ByVal value As Double)
                _Ciclo_3B = value
            End Set
        End Property

        Public Property Ciclo_3SD() As Double
            Get
                Return _Ciclo_3SD
            End Get
            Set(ByVal value As Double)
                _Ciclo_3SD = value
            End Set
        End Property

        Public Property Sec_A() As Double
            Get
                Return _Sec_A
            End Get
            Set(ByVal value As Double)
                _Sec_A = value
            End Set
        End Property

        Public Property Sec_B() As Double
            Get
                Return _Sec_B
            End Get
            Set(ByVal value As Double)
                _Sec_B = value
            End Set
        End Property

        Public Property Sec_SD() As Double
            Get
                Return _Sec_SD
            End Get
            Set(ByVal value As Double)
                _Sec_SD = value
            End Set
        End Property

        ''' <summary>
        ''' POPH_Basico and POPH_Sec mirror the Ciclo and Sec layout with their own A, B and SD
        ''' fields, and no setter writes into more than one field.
        ''' </summary>
        Public Property POPH_BasicoA() As Double
            Get
                Return _POPH_BasicoA
            End Get
            Set(ByVal value As Double)
                _POPH_BasicoA = value
            End Set
        End Property

        Public Property POPH_BasicoB() As Double
            Get
                Return _POPH_BasicoB
            End Get
            Set(ByVal value As Double)
                _POPH_BasicoB = value
            End Set
        End Property
        Public Property POPH_BasicoSD() As Double
            Get
                Return _POPH_BasicoSD
            End Get
            Set(ByVal value As Double)
                _POPH_BasicoSD = value
            End Set
        End Property

        Public Property POPH_SecA() As Double
            Get
                Return _POPH_SecA
            End Get
            Set(ByVal value As Double)
                _POPH_SecA = value
            End Set
        End Property

        Public Property POPH_SecB() As Double
            Get
                Return _POPH_SecB
            End Get
            Set(ByVal value As Double)
                _POPH_SecB = value
            End Set
        End Property
        Public Property POPH_SecSD() As Double
            Get
                Return _POPH_SecSD
            End Get
            Set(ByVal value As Double)
                _POPH_SecSD = value
            End Set
        End Property

        ''' <summary>
        ''' Setting any total changes only that total; no Ciclo, Sec or POPH value is adjusted to
        ''' match.
        ''' </summary>
        Public Property Total_Professores() As Double
            Get
                Return _Total_Professores
            End Get
            Set(ByVal value As Double)
                _Total_Professores = value
            End Set
        End Property

        Public Property Total_Funcionarios() As Double
            Get
                Return _Total_Funcionarios
            End Get
            Set(ByVal value As Double)
                _Total_Funcionarios = value
            End Set
        End Property

        Public Property Total_Outros() As Double
            Get
                Return _Total_Outros
            End Get
            Set(ByVal value As Double)
                _Total_Outros = value
            End Set
        End Property

#End Region

        ''' <summary>
        ''' Takes the 24 values in field declaration order: key, type, description, nine Ciclo,
        ''' three Sec, six POPH and three totals. Arguments 4 to 24 are all Double, so a shifted or
        ''' swapped argument still compiles and callers must match positions exactly; for example,
        ''' the 13th argument lands in _Sec_A and the 16th in _POPH_BasicoA.
        ''' </summary>
        Public Sub New(ByVal PKMod3Bufete As Integer, ByVal TipoRegisto As Integer, ByVal DescricaoRegisto As String, ByVal Ciclo1A As Double, ByVal Ciclo1B As Double, ByVal Ciclo1SD As Double, ByVal Ciclo2A As Double, ByVal Ciclo2B As Double, ByVal Ciclo2SD As Double, ByVal Ciclo3A As Double,
                       ByVal Ciclo3B As Double, ByVal Ciclo3SD As Double, ByVal SecA As Double, ByVal SecB As Double, ByVal SecSD As Double, ByVal POPHBasicoA As Double, ByVal POPHBasicoB As Double, ByVal POPHBasicoSD As Double, ByVal POPHSecA As Double, ByVal POPHSecB As Double, ByVal POPHSecSD As Double, ByVal TotalProfessores As Double, ByVal TotalFuncionarios As Double, ByVal TotalOutros As Double)
            ' These assignments target the backing fields rather than the properties, so any logic
            ' later added to a setter would not run during construction.
            _PK_Mod3Bufete = PKMod3Bufete
            _Tipo_Registo = TipoRegisto
            _Descricao_Registo = DescricaoRegisto
            _Ciclo_1A = Ciclo1A
            _Ciclo_1B = Ciclo1B
            _Ciclo_1SD = Ciclo1SD
            _Ciclo_2A = Ciclo2A
            _Ciclo_2B = Ciclo2B
            _Ciclo_2SD = Ciclo2SD
            _Ciclo_3A = Ciclo3A
            _Ciclo_3B = Ciclo3B
            _Ciclo_3SD = Ciclo3SD
            _Sec_A = SecA
            _Sec_B = SecB
            _Sec_SD = SecSD
            _POPH_BasicoA = POPHBasicoA
            _POPH_BasicoB = POPHBasicoB
            _POPH_BasicoSD = POPHBasicoSD
            _POPH_SecA = POPHSecA
            _POPH_SecB = POPHSecB
            _POPH_SecSD = POPHSecSD
            ' The last three arguments fill the totals: a call ending in 12, 5, 0 stores
            ' Total_Professores 12, Total_Funcionarios 5 and Total_Outros 0.
            _Total_Professores = TotalProfessores
            _Total_Funcionarios = TotalFuncionarios
            _Total_Outros = TotalOutros
        End Sub

    End Class

End Namespace
