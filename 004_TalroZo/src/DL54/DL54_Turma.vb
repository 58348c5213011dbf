' Holds a class's identity for an application: year and class ids, their display texts and a
' combined name. Backing fields start at 0 or empty strings, and the application starts at a fixed
' app item. One constructor takes the combined name directly. Another builds it from the year and
' class text.
Namespace DL54
    Public Class DL54_Turma
        ''' <summary>
        ''' Defaults to DL54_2018_Profile, so instances from the parameterless constructor carry
        ''' that app item.
        ''' </summary>
        Private _Aplicacao As MilaLia.Core.Shared.AppItem = MilaLia.Core.Shared.AppItem.DL54_2018_Profile
        Public Property Aplicacao As MilaLia.Core.Shared.AppItem
            Get
                Return _Aplicacao
            End Get
            Set(value As MilaLia.Core.Shared.AppItem)
                _Aplicacao = value
            End Set
        End Property

        ''' <summary>
        ''' Numeric fields start at 0 and text fields at "", so nothing is Nothing after the
        ''' parameterless constructor.
        ''' </summary>
        Private _IdAno As Integer = 0

		Public Property IdAno As Integer
			Get
				Return Me._IdAno
			End Get
			Set(ByVal value As Integer)
				Me._IdAno = value
			End Set
		End Property

        Private _Ano As String = ""

		Public Property Ano As String
			Get
				Return Me._Ano
			End Get
			Set(ByVal value As String)
				Me._Ano = value
			End Set
		End Property

        Private _IdTurma As Integer = 0

		Public Property IdTurma As Integer
			Get
				Return Me._IdTurma
			End Get
			Set(ByVal value As Integer)
				Me._IdTurma = value
			End Set
		End Property

        Private _Turma As String = ""

		Public Property Turma As String
			Get
				Return Me._Turma
			End Get
			Set(ByVal value As String)
				Me._Turma = value
			End Set
		End Property

        Private _NomeTurmaComAno As String = ""

		Public Property NomeTurmaComAno As String
			Get
				Return Me._NomeTurmaComAno
			End Get
			Set(ByVal value As String)
				Me._NomeTurmaComAno = value
			End Set
		End Property


        Sub New()

        End Sub


        ''' <summary>
        ''' Stores nomeTurmaComAno exactly as passed. Ano and Turma are not given here, so they
        ''' remain empty strings on a new instance unless a caller sets them.
        ''' </summary>
        Sub New(aplicacao As MilaLia.Core.Shared.AppItem, ByVal idAno As Integer, idTurma As Integer, nomeTurmaComAno As String)
            Me.Aplicacao = aplicacao
            Me.IdAno = idAno
            Me.Ano = Me.Ano
            Me.IdTurma = idTurma
            Me.Turma = Me.Turma
            Me.NomeTurmaComAno = nomeTurmaComAno
        End Sub


        ''' <summary>
        ''' Builds the combined name as ano, a space, then turma, so "7" and "B" give "7 B". It then
        ''' fills Ano and Turma, which the chained constructor leaves empty.
        ''' </summary>
        Sub New(aplicacao As MilaLia.Core.Shared.AppItem, ByVal idAno As Integer, ByVal ano As String, idTurma As Integer, ByVal turma As String)
            Me.New(aplicacao, idAno, idTurma, ano & " " & turma)
            Me.Ano = ano
            Me.Turma = turma
        End Sub

        ''' <summary>
        ''' Joins Ano and Turma with separator. With the default single space it yields the same
        ''' text the five-argument constructor stores.
        ''' </summary>
        Private Function GetNomeTurmaComAno(Optional separator As String = " ") As String
            Return Ano & separator & Me.Turma
        End Function

    End Class

End Namespace
