' Holds two values of independent generic types, set together by the constructor and each readable
' and replaceable afterwards through its own property.
Namespace CadernetaDoAluno.Utils
    Public Class MyObjectPair(Of T, TT)
        ''' <summary>
        ''' No parameterless constructor exists, so both values must be supplied when a pair is
        ''' created.
        ''' </summary>
        Sub New(ByVal obj1 As T, ByVal obj2 As TT)
            _valueOne = obj1
            _valueTwo = obj2
        End Sub

        Public Property ValueOne() As T
            Get
                Return Me._valueOne
            End Get
            Set(ByVal value As T)
                Me._valueOne = value
            End Set
        End Property
        Private _valueOne As T

        Public Property ValueTwo() As TT
            Get
                Return Me._valueTwo
            End Get
            Set(ByVal value As TT)
                Me._valueTwo = value
            End Set
        End Property
        Private _valueTwo As TT
    End Class
End Namespace
