' Tallies grades from 1 to 5 for a single group and reports rounded percentages: for each grade,
' for negative grades (1–2), for positive grades (3–5), and for grades 4–5. Out-of-range grades
' are ignored. Every percentage property returns 0 while no grades are recorded. JoinWith adds
' another instance's counts, so groups can be merged before reading the results.
Namespace DALDTOs

    Public Class DTOAnaliseTurmasEvolucao
        Private total As Integer

        ''' <summary>
        ''' The array has upper bound 5, so it has six slots, of which only indices 0 to 4 are used.
        ''' </summary>
        Private notas(5) As Integer
        Private _numeroAlunos As Integer
        Private _nomeDoAno As String

        Public Sub New(ByVal numeroAlunos As Integer, ByVal nomeDoAno As String)
            notas(0) = 0
            notas(1) = 0
            notas(2) = 0
            notas(3) = 0
            notas(4) = 0
            _numeroAlunos = numeroAlunos
            _nomeDoAno = nomeDoAno
        End Sub

        Public Sub AddNota(ByVal nota As Integer)
            If Not CertificarNotaValida(nota) Then Return

            Dim notaIndex As Integer = nota - 1

            total += 1

            notas(notaIndex) += 1

        End Sub

        ''' <summary>
        ''' Merges the grade counts and total of x. The student count and year name of x are not
        ''' merged, and x must not be Nothing.
        ''' </summary>
        Public Sub JoinWith(ByVal x As DTOAnaliseTurmasEvolucao)

            notas(0) += x.notas(0)
            notas(1) += x.notas(1)
            notas(2) += x.notas(2)
            notas(3) += x.notas(3)
            notas(4) += x.notas(4)

            total += x.total
        End Sub

        ''' <summary>
        ''' Returns the student count passed to the constructor. That count does not depend on how
        ''' many grades were added.
        ''' </summary>
        Public ReadOnly Property Designacao As Integer
            Get
                Return _numeroAlunos
            End Get
        End Property

        Public ReadOnly Property nomeDoAno As String
            Get
                Return _nomeDoAno
            End Get
        End Property

        ''' <summary>
        ''' This is the default property, so instance(2) gives the share of grade 2. The result is
        ''' rounded with banker's rounding.
        ''' </summary>
        Default Public ReadOnly Property PercentagemNota(ByVal nota As Integer) As Integer
            Get
                If Not CertificarNotaValida(nota) Then Return 0

                Dim notaIndex As Integer = nota - 1

                If total = 0 Then Return 0

                Return CInt(Math.Round(((notas(notaIndex) / total) * 100), 0))
            End Get
        End Property

        Public ReadOnly Property PercentagemNegativas As Integer
            Get
                If total = 0 Then Return 0

                ' Grades 1 and 2 count as negative. For example, 3 of 8 gives 37.5, which rounds
                ' to 38.
                Return CInt(Math.Round((((notas(0) + notas(1)) / total) * 100), 0))
            End Get
        End Property

        Public ReadOnly Property PercentagemPositivas As Integer
            Get
                If total = 0 Then Return 0

                Return CInt(Math.Round((((notas(2) + notas(3) + notas(4)) / total) * 100), 0))
            End Get
        End Property

        Public ReadOnly Property PercentagemMaiorQuatro As Integer
            Get
                If total = 0 Then Return 0

                ' Only grades 4 and 5 are counted here. For example, 1 of 6 gives 16.67, which
                ' rounds to 17.
                Return CInt(Math.Round((((notas(3) + notas(4)) / total) * 100), 0))
            End Get
        End Property

        Private Function CertificarNotaValida(ByVal nota As Integer) As Boolean

            If nota < 1 Then Return False

            If nota > 5 Then Return False

            Return True

        End Function

    End Class

End Namespace
