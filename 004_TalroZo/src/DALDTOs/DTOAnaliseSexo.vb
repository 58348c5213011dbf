' Counts grades from 1 to 5 separately for male and female entries and reports each count as a
' rounded whole-number percentage of that sex's total. Add methods ignore grades outside 1 to 5,
' and the percentage properties return 0 for such grades. They also return 0 while the matching
' total is zero. The Join methods fold one sex's counts from another instance into this one, so
' groups can be combined before the percentages are read.
Namespace DALDTOs
    Public Class DTOAnaliseSexo
        Private totalMas As Integer
        Private totalFem As Integer

        ''' <summary>
        ''' Both grade arrays are declared with upper bound 5, which gives six slots. Only indices 0
        ''' to 4 are used, one for each grade from 1 to 5.
        ''' </summary>
        Private notasFem(5) As Integer

        Private notasMasc(5) As Integer

        Private _Designacao As String

        Public Sub New(ByVal nomeAno As String)

            notasFem(0) = 0
            notasFem(1) = 0
            notasFem(2) = 0
            notasFem(3) = 0
            notasFem(4) = 0

            notasMasc(0) = 0
            notasMasc(1) = 0
            notasMasc(2) = 0
            notasMasc(3) = 0
            notasMasc(4) = 0

            _Designacao = nomeAno

        End Sub

        Public Sub AddNotaMasc(ByVal nota As Integer)
            If Not (CertificarNotaValida(nota)) Then Return

            ' A grade maps to its slot by subtracting one, so grade 1 goes to index 0 and grade 5
            ' to index 4. The validity check above keeps the index in range.
            Dim notaIndex As Integer = nota - 1

            totalMas += 1

            notasMasc(notaIndex) += 1

        End Sub

        Public Sub AddNotaFem(ByVal nota As Integer)
            If Not CertificarNotaValida(nota) Then Return

            Dim notaIndex As Integer = nota - 1

            totalFem += 1

            notasFem(notaIndex) += 1

        End Sub

        ''' <summary>
        ''' Adds only the male counts and male total of x, and leaves the female side unchanged. x
        ''' must not be Nothing.
        ''' </summary>
        Public Sub JoinWithMasc(ByVal x As DTOAnaliseSexo)

            notasMasc(0) += x.notasMasc(0)
            notasMasc(1) += x.notasMasc(1)
            notasMasc(2) += x.notasMasc(2)
            notasMasc(3) += x.notasMasc(3)
            notasMasc(4) += x.notasMasc(4)

            totalMas += x.totalMas

        End Sub

        Public Sub JoinWithFem(ByVal x As DTOAnaliseSexo)

            notasFem(0) += x.notasFem(0)
            notasFem(1) += x.notasFem(1)
            notasFem(2) += x.notasFem(2)
            notasFem(3) += x.notasFem(3)
            notasFem(4) += x.notasFem(4)

            totalFem += x.totalFem

        End Sub

        Public ReadOnly Property Designacao As String
            Get
                Return _Designacao
            End Get
        End Property

        ''' <summary>
        ''' This is the default property, so instance(3) gives the male share of grade 3. VB's /
        ''' gives a Double, and Math.Round uses banker's rounding, so 1 of 8 gives 12.5, which
        ''' becomes 12.
        ''' </summary>
        Default Public ReadOnly Property PercentagemNotaMasc(ByVal nota As Integer) As Integer
            Get
                If Not (CertificarNotaValida(nota)) Then Return 0

                Dim notaIndex As Integer = nota - 1

                ' With no male grades recorded this returns 0 instead of dividing by zero.
                If totalMas = 0 Then Return 0

                Return CInt(Math.Round(((notasMasc(notaIndex) / totalMas) * 100), 0))

            End Get

        End Property

        Public ReadOnly Property PercentagemNotaFem(ByVal nota As Integer) As Integer
            Get
                If Not CertificarNotaValida(nota) Then Return 0

                Dim notaIndex As Integer = nota - 1

                If totalFem = 0 Then Return 0

                Return CInt(Math.Round(((notasFem(notaIndex) / totalFem) * 100), 0))
            End Get
        End Property

        Public ReadOnly Property PercentagemPositivasMasc As Integer
            Get
                If totalMas = 0 Then Return 0


                ' Grades 3 to 5 (indices 2 to 4) count as positive. For example, 5 of 8 gives
                ' 62.5, which rounds to 62.
                Return CInt(Math.Round((((notasMasc(2) + notasMasc(3) + notasMasc(4)) / totalMas) * 100), 0))

            End Get
        End Property

        Public ReadOnly Property PercentagemPositivasFem As Integer
            Get
                If totalFem = 0 Then Return 0

                Return CInt(Math.Round((((notasFem(2) + notasFem(3) + notasFem(4)) / totalFem) * 100), 0))

            End Get

        End Property

        Private Function CertificarNotaValida(ByVal nota As Integer) As Boolean

            If nota < 1 Then Return False

            If nota > 5 Then Return False

            Return True

        End Function
    End Class

End Namespace
