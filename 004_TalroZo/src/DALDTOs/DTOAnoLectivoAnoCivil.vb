' Holds one pairing of a whole-number AnoCivil with a text AnoLectivo, each with its own Boolean
' active flag, together with the PK_AnoCivilVencimentos value. The five-argument constructor is
' the only constructor, so there is no parameterless creation and every instance starts with all
' five values set. After that each property simply reads or replaces its private field, and
' nothing checks the two years or the two flags against each other.
Namespace DALDTOs


    Public Class DTOAnoLectivoAnoCivil

        Private _PK_AnoCivilVencimentos As Int32
        Private _AnoCivil As Int32
        Private _AnoCivil_Activo As Boolean
        ''' <summary>
        ''' Kept as a String rather than a number, so it can hold any text or Nothing, and nothing
        ''' here checks its form against AnoCivil.
        ''' </summary>
        Private _AnoLectivo As String
        Private _AnoLectivo_Activo As Boolean

        Public Property PK_AnoCivilVencimentos() As Int32
            Get
                Return Me._PK_AnoCivilVencimentos
            End Get
            Set(ByVal value As Int32)
                Me._PK_AnoCivilVencimentos = value

            End Set
        End Property

        Public Property AnoCivil() As Int32
            Get
                Return Me._AnoCivil
            End Get
            Set(ByVal value As Int32)
                Me._AnoCivil = value

            End Set
        End Property
        Public Property AnoCivil_Activo() As Boolean
            Get
                Return Me._AnoCivil_Activo
            End Get
            Set(ByVal value As Boolean)
                Me._AnoCivil_Activo = value

            End Set
        End Property


        Public Property AnoLectivo() As String
            Get
                Return Me._AnoLectivo
            End Get
            Set(ByVal value As String)
                Me._AnoLectivo = value

            End Set
        End Property


        Public Property AnoLectivo_Activo() As Boolean
            Get
                Return Me._AnoLectivo_Activo
            End Get
            Set(ByVal value As Boolean)
                Me._AnoLectivo_Activo = value

            End Set
        End Property

        ''' <summary>
        ''' The parameter names differ from the property names, so each argument is written straight
        ''' into its backing field.
        ''' </summary>
        Public Sub New(ByVal PKAnoCivilVencimentos As Int32, ByVal AnoCiv As Int32, ByVal AnoCivilActivo As Boolean, ByVal AnoLect As String, ByVal AnoLectivoActivo As Boolean)
            Me._PK_AnoCivilVencimentos = PKAnoCivilVencimentos
            Me._AnoCivil = AnoCiv
            Me._AnoCivil_Activo = AnoCivilActivo
            Me._AnoLectivo = AnoLect
            Me._AnoLectivo_Activo = AnoLectivoActivo
        End Sub


    End Class


End Namespace
