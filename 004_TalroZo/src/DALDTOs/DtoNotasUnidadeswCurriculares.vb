' Carries one curricular unit's absences and mark for a student, with justified and unjustified
' absences counted separately as integers.
Namespace DALDTOs

    Public Class DtoNotasUnidadeswCurriculares


#Region "Attributes"

        Private _IDUnidadeCurricular As Int32

        Private _NumeroFaltasInjustificadas As Integer

        Private _NumeroFaltasJustificadas As Integer

        ''' <summary>
        ''' Whole-number mark. It has no constructor parameter, so it stays 0 until assigned through
        ''' the Nota property.
        ''' </summary>
        Private _Nota As Integer

#End Region

#Region "Get / Set"

        Public Property IDUnidadeCurricular As Integer
            Get
                Return _IDUnidadeCurricular
            End Get
            Set(value As Integer)
                _IDUnidadeCurricular = value
            End Set
        End Property

        Public Property Nota As Integer
            Get
                Return _Nota
            End Get
            Set(value As Integer)
                _Nota = value
            End Set
        End Property

        Public Property NumeroFaltasInjustificadas As Integer
            Get
                Return _NumeroFaltasInjustificadas
            End Get
            Set(value As Integer)
                _NumeroFaltasInjustificadas = value
            End Set
        End Property

        Public Property NumeroFaltasJustificadas As Integer
            Get
                Return _NumeroFaltasJustificadas
            End Get
            Set(value As Integer)
                _NumeroFaltasJustificadas = value
            End Set
        End Property

#End Region

        ''' <summary>
        ''' Takes the unit key and both absence counts in that order, unjustified before justified,
        ''' with no check on negative values. The With Me block writes straight to the fields.
        ''' </summary>
        Public Sub New(idUnidadeCurricular As Integer, numeroDeFaltasInjustificadas As Integer, numeroDeFaltasJusticadas As Integer)
            With Me
                ._IDUnidadeCurricular = idUnidadeCurricular
                ._NumeroFaltasInjustificadas = numeroDeFaltasInjustificadas
                ._NumeroFaltasJustificadas = numeroDeFaltasJusticadas
                ._Nota = Nota
            End With
        End Sub

    End Class

End Namespace
