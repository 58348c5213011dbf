Namespace EnsinoSecundario
    ''' <summary>The selectors of an enrolment line's MEGA parameter (ParametroMega.Selector).</summary>
    Public Enum So_Logic As Integer
        ' the only selector a file names (the advanced Portuguese language of subject 379); valued from 1 in the callers' order
        LinguasPortuguesAdvanc = 1
    End Enum
End Namespace
