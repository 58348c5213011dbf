Namespace DALDTOs
    ''' <summary>
    ''' A line of the enrolment sheet of a class: the student and, for each of 20 subjects, whether he takes
    ''' it (T), its state (S) and its offer and enrolment line (OCLM, "offer#line").
    ''' </summary>
    Public Class DTOPautadaTurma

        ''' <summary>
        ''' Processo, NumeroOrdemTurma, Nome, NomeAbreviado and Idade identify the student on the
        ''' sheet. The subject data follows in fixed numbered slots, not in a collection, so each
        ''' slot is its own property.
        ''' </summary>
        Public Property Processo As Integer
        Public Property NumeroOrdemTurma As Integer
        Public Property Nome As String
        Public Property NomeAbreviado As String
        Public Property Idade As Integer
        ''' <summary>
        ''' The number in the name ties the columns together. T1, S1 and OCLM1 all describe subject
        ''' slot 1, and in general TN, SN and OCLMN describe slot N. Code that reads or writes a
        ''' subject must match the suffix across all three properties, or values from different
        ''' subjects get mixed.
        ''' </summary>
        Public Property T1 As Integer
        Public Property S1 As Integer
        Public Property T2 As Integer
        Public Property S2 As Integer
        Public Property T3 As Integer
        Public Property S3 As Integer
        Public Property T4 As Integer
        Public Property S4 As Integer
        Public Property T5 As Integer
        Public Property S5 As Integer
        Public Property T6 As Integer
        Public Property S6 As Integer
        Public Property T7 As Integer
        Public Property S7 As Integer
        Public Property T8 As Integer
        Public Property S8 As Integer
        Public Property T9 As Integer
        Public Property S9 As Integer
        Public Property T10 As Integer
        ''' <summary>
        ''' There are exactly twenty slots. A class with more than twenty subjects has nowhere to
        ''' put the extra ones on a single line. Slots without a subject keep whatever values the
        ''' constructor received for them, for example 0 and Nothing.
        ''' </summary>
        Public Property S10 As Integer
        Public Property T11 As Integer
        Public Property S11 As Integer
        Public Property T12 As Integer
        Public Property S12 As Integer
        Public Property T13 As Integer
        Public Property S13 As Integer
        Public Property T14 As Integer
        Public Property S14 As Integer
        Public Property T15 As Integer
        Public Property S15 As Integer
        Public Property T16 As Integer
        Public Property S16 As Integer
        Public Property T17 As Integer
        Public Property S17 As Integer
        Public Property T18 As Integer
        Public Property S18 As Integer
        Public Property T19 As Integer
        Public Property S19 As Integer
        ''' <summary>
        ''' T20 and S20 close the slot range. There is no indexer or array over the slots, so code
        ''' that walks them has to name each property in turn or look them up by name.
        ''' </summary>
        Public Property T20 As Integer
        Public Property S20 As Integer
        ''' <summary>
        ''' The OCLM strings hold the "offer#line" form described above, but nothing in this class
        ''' splits or checks that format. A caller must split on '#' itself and must handle Nothing,
        ''' an empty string, or a value without '#'.
        ''' </summary>
        Public Property OCLM1 As String
        Public Property OCLM2 As String
        Public Property OCLM3 As String
        Public Property OCLM4 As String
        Public Property OCLM5 As String
        Public Property OCLM6 As String
        Public Property OCLM7 As String
        Public Property OCLM8 As String
        Public Property OCLM9 As String
        Public Property OCLM10 As String
        Public Property OCLM11 As String
        Public Property OCLM12 As String
        Public Property OCLM13 As String
        Public Property OCLM14 As String
        Public Property OCLM15 As String
        Public Property OCLM16 As String
        Public Property OCLM17 As String
        Public Property OCLM18 As String
        Public Property OCLM19 As String
        Public Property OCLM20 As String

        ''' <summary>
        ''' Takes 65 positional arguments: the five student values, then T and S interleaved for
        ''' slots 1 to 20, then the twenty OCLM strings. Many adjacent arguments are Integers, so
        ''' swapping two of them, such as T3 and S3, still compiles. The value then quietly lands in
        ''' the wrong column.
        ''' </summary>
        Public Sub New(ByVal Processo As Integer, ByVal NumeroOrdemTurma As Integer, ByVal Nome As String, ByVal NomeAbreviado As String, ByVal Idade As Integer, ByVal T1 As Integer, ByVal S1 As Integer, ByVal T2 As Integer, ByVal S2 As Integer, ByVal T3 As Integer, ByVal S3 As Integer, ByVal T4 As Integer, ByVal S4 As Integer, ByVal T5 As Integer, ByVal S5 As Integer, ByVal T6 As Integer, ByVal S6 As Integer, ByVal T7 As Integer, ByVal S7 As Integer, ByVal T8 As Integer, ByVal S8 As Integer, ByVal T9 As Integer, ByVal S9 As Integer, ByVal T10 As Integer, ByVal S10 As Integer, ByVal T11 As Integer, ByVal S11 As Integer, ByVal T12 As Integer, ByVal S12 As Integer, ByVal T13 As Integer, ByVal S13 As Integer, ByVal T14 As Integer, ByVal S14 As Integer, ByVal T15 As Integer, ByVal S15 As Integer, ByVal T16 As Integer, ByVal S16 As Integer, ByVal T17 As Integer, ByVal S17 As Integer, ByVal T18 As Integer, ByVal S18 As Integer, ByVal T19 As Integer, ByVal S19 As Integer, ByVal T20 As Integer, ByVal S20 As Integer, ByVal OCLM1 As String, ByVal OCLM2 As String, ByVal OCLM3 As String, ByVal OCLM4 As String, ByVal OCLM5 As String, ByVal OCLM6 As String, ByVal OCLM7 As String, ByVal OCLM8 As String, ByVal OCLM9 As String, ByVal OCLM10 As String, ByVal OCLM11 As String, ByVal OCLM12 As String, ByVal OCLM13 As String, ByVal OCLM14 As String, ByVal OCLM15 As String, ByVal OCLM16 As String, ByVal OCLM17 As String, ByVal OCLM18 As String, ByVal OCLM19 As String, ByVal OCLM20 As String)
            Me.Processo = Processo
            Me.NumeroOrdemTurma = NumeroOrdemTurma
            Me.Nome = Nome
            Me.NomeAbreviado = NomeAbreviado
            Me.Idade = Idade
            ' Assignments follow the parameter order, T before S within each slot. Adding a slot
            ' means extending the parameter list, the properties and this block together.
            Me.T1 = T1
            Me.S1 = S1
            Me.T2 = T2
            Me.S2 = S2
            Me.T3 = T3
            Me.S3 = S3
            Me.T4 = T4
            Me.S4 = S4
            Me.T5 = T5
            Me.S5 = S5
            Me.T6 = T6
            Me.S6 = S6
            Me.T7 = T7
            Me.S7 = S7
            Me.T8 = T8
            Me.S8 = S8
            Me.T9 = T9
            Me.S9 = S9
            Me.T10 = T10
            Me.S10 = S10
            Me.T11 = T11
            Me.S11 = S11
            Me.T12 = T12
            Me.S12 = S12
            Me.T13 = T13
            Me.S13 = S13
            Me.T14 = T14
            Me.S14 = S14
            Me.T15 = T15
            Me.S15 = S15
            Me.T16 = T16
            Me.S16 = S16
            Me.T17 = T17
            Me.S17 = S17
            Me.T18 = T18
            Me.S18 = S18
            Me.T19 = T19
            Me.S19 = S19
            Me.T20 = T20
            Me.S20 = S20
            ' The OCLM strings are stored exactly as passed, including Nothing.
            Me.OCLM1 = OCLM1
            Me.OCLM2 = OCLM2
            Me.OCLM3 = OCLM3
            Me.OCLM4 = OCLM4
            Me.OCLM5 = OCLM5
            Me.OCLM6 = OCLM6
            Me.OCLM7 = OCLM7
            Me.OCLM8 = OCLM8
            Me.OCLM9 = OCLM9
            Me.OCLM10 = OCLM10
            Me.OCLM11 = OCLM11
            Me.OCLM12 = OCLM12
            Me.OCLM13 = OCLM13
            Me.OCLM14 = OCLM14
            Me.OCLM15 = OCLM15
            Me.OCLM16 = OCLM16
            Me.OCLM17 = OCLM17
            Me.OCLM18 = OCLM18
            Me.OCLM19 = OCLM19
            Me.OCLM20 = OCLM20
        End Sub

    End Class
End Namespace
