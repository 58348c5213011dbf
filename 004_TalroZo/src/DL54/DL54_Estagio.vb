' Holds an internship record: an integer id and five free-text fields for place, activities,
' competences, schedule and who is responsible. Each property reads and writes its private backing
' field directly, with no validation or conversion. Any string is therefore accepted, including
' empty strings and Nothing.
Namespace DL54

    Public Class DL54_Estagio

        ''' <summary>
        ''' Defaults to 0 until Id is assigned, so this class alone cannot tell an unset id from a
        ''' real id of 0.
        ''' </summary>
        Private _Id As Integer

        Public Property Id As Integer
            Get
                Return Me._Id
            End Get
            Set(ByVal value As Integer)
                Me._Id = value
            End Set
        End Property

        ''' <summary>
        ''' String backing fields default to Nothing, not an empty string, so reading Local before
        ''' it is set returns Nothing.
        ''' </summary>
        Private _Local As String

        Public Property Local As String
            Get
                Return Me._Local
            End Get
            Set(ByVal value As String)
                Me._Local = value
            End Set
        End Property

        Private _Atividades As String

        Public Property Atividades As String
            Get
                Return Me._Atividades
            End Get
            Set(ByVal value As String)
                Me._Atividades = value
            End Set
        End Property

        Private _Competencias As String

        Public Property Competencias As String
            Get
                Return Me._Competencias
            End Get
            Set(ByVal value As String)
                Me._Competencias = value
            End Set
        End Property

        Private _Calendarizacao As String

        Public Property Calendarizacao As String
            Get
                Return Me._Calendarizacao
            End Get
            Set(ByVal value As String)
                Me._Calendarizacao = value
            End Set
        End Property

        ''' <summary>
        ''' As with the other text fields, Responsavel is not checked for length or content before
        ''' it is stored.
        ''' </summary>
        Private _Responsavel As String

        Public Property Responsavel As String
            Get
                Return Me._Responsavel
            End Get
            Set(ByVal value As String)
                Me._Responsavel = value
            End Set
        End Property

    End Class

End Namespace
