' Holds the layout coordinates for both faces of a diploma model. Ponto2D is a mutable X/Y point
' that can flip its Y against a page height. DiplomaMOD0026Back keeps three column X positions and
' one Y per row for three groups of components, with the defaults kept in shared read-only fields.
' DiplonaMOD0026 builds a front and a back object and fills both with defaults when constructed,
' so callers get ready-to-use positions that they may then override.
Namespace EnsinoBasico

    ''' <summary>
    ''' Plain mutable point. X and Y can be changed after construction, so share a Clone rather than
    ''' the same instance when one copy will be edited.
    ''' </summary>
    Public Class Ponto2D
        Public Property X As Single
        Public Property Y As Single

        Public Sub New(x As Single, y As Single)
            Me.X = x
            Me.Y = y
        End Sub

        ''' <summary>
        ''' Ajustar corretamente o Y independentemente da altura da página
        ''' </summary>
        Public Function [GetY](pageHeight As Single) As Single
            ' Measures Y from the opposite edge of the page. For example, with pageHeight 842 and
            ' Y 100 the result is 742; applying it again with the same height gives back 100.
            Return pageHeight - Y
        End Function

        ''' <summary>
        ''' Both fields are Single values, so the copy is fully independent and later edits to
        ''' either point do not affect the other.
        ''' </summary>
        Public Function Clone() As Ponto2D
            Return New Ponto2D(Me.X, Me.Y)
        End Function
    End Class

    ''' <summary>
    ''' A freshly constructed instance has every property at zero until SetDefaultValues is called;
    ''' only the properties can be changed per instance, the defaults cannot.
    ''' </summary>
    Public Class DiplomaMOD0026Back

        ''' <summary>
        ''' Three column X positions shared by every row below (defaults 90, 380 and 420).
        ''' </summary>
        Public Property PosicaoXUm As Single
        Public Property PosicaoXDois As Single
        Public Property PosicaoXTres As Single

        ''' <summary>
        ''' Row Y positions for the first group; the defaults fall by 20 per row, from 730 down to
        ''' 630.
        ''' </summary>
        Public Property ComponenteFormacaoGeral1 As Single
        Public Property ComponenteFormacaoGeral2 As Single
        Public Property ComponenteFormacaoGeral3 As Single
        Public Property ComponenteFormacaoGeral4 As Single
        Public Property ComponenteFormacaoGeral5 As Single
        Public Property ComponenteFormacaoGeral6 As Single

        ''' <summary>
        ''' Second group rows, from 585 down to 445 in steps of 20. This leaves a 45-unit gap after
        ''' the first group's last row at 630.
        ''' </summary>
        Public Property ComponenteFormacaoEspecifica1 As Single
        Public Property ComponenteFormacaoEspecifica2 As Single
        Public Property ComponenteFormacaoEspecifica3 As Single
        Public Property ComponenteFormacaoEspecifica4 As Single
        Public Property ComponenteFormacaoEspecifica5 As Single
        Public Property ComponenteFormacaoEspecifica6 As Single
        Public Property ComponenteFormacaoEspecifica7 As Single
        Public Property ComponenteFormacaoEspecifica8 As Single

        ''' <summary>
        ''' Third group rows, from 400 down to 180 in steps of 20, again 45 below the second group's
        ''' last row at 445.
        ''' </summary>
        Public Property ComponenteFormacaoTecnica1 As Single
        Public Property ComponenteFormacaoTecnica2 As Single
        Public Property ComponenteFormacaoTecnica3 As Single
        Public Property ComponenteFormacaoTecnica4 As Single
        Public Property ComponenteFormacaoTecnica5 As Single
        Public Property ComponenteFormacaoTecnica6 As Single
        Public Property ComponenteFormacaoTecnica7 As Single
        Public Property ComponenteFormacaoTecnica8 As Single
        Public Property ComponenteFormacaoTecnica9 As Single
        Public Property ComponenteFormacaoTecnica10 As Single
        Public Property ComponenteFormacaoTecnica11 As Single
        Public Property ComponenteFormacaoTecnica12 As Single

        ''' <summary>
        ''' Default values copied into the matching properties by SetDefaultValues. Because they are
        ''' Shared ReadOnly, every instance resets to the same numbers.
        ''' </summary>
        Private Shared ReadOnly _PosicaoXUm_ As Single = 90
        Private Shared ReadOnly _PosicaoXDois_ As Single = 380
        Private Shared ReadOnly _PosicaoXTres_ As Single = 420

        Private Shared ReadOnly _ComponenteFormacaoGeral1_ As Single = 730
        Private Shared ReadOnly _ComponenteFormacaoGeral2_ As Single = 710
        Private Shared ReadOnly _ComponenteFormacaoGeral3_ As Single = 690
        Private Shared ReadOnly _ComponenteFormacaoGeral4_ As Single = 670
        Private Shared ReadOnly _ComponenteFormacaoGeral5_ As Single = 650
        Private Shared ReadOnly _ComponenteFormacaoGeral6_ As Single = 630

        Private Shared ReadOnly _ComponenteFormacaoEspecifica1_ As Single = 585
        Private Shared ReadOnly _ComponenteFormacaoEspecifica2_ As Single = 565
        Private Shared ReadOnly _ComponenteFormacaoEspecifica3_ As Single = 545
        Private Shared ReadOnly _ComponenteFormacaoEspecifica4_ As Single = 525
        Private Shared ReadOnly _ComponenteFormacaoEspecifica5_ As Single = 505
        Private Shared ReadOnly _ComponenteFormacaoEspecifica6_ As Single = 485
        Private Shared ReadOnly _ComponenteFormacaoEspecifica7_ As Single = 465
        Private Shared ReadOnly _ComponenteFormacaoEspecifica8_ As Single = 445

        Private Shared ReadOnly _ComponenteFormacaoTecnica1_ As Single = 400
        Private Shared ReadOnly _ComponenteFormacaoTecnica2_ As Single = 380
        Private Shared ReadOnly _ComponenteFormacaoTecnica3_ As Single = 360
        Private Shared ReadOnly _ComponenteFormacaoTecnica4_ As Single = 340
        Private Shared ReadOnly _ComponenteFormacaoTecnica5_ As Single = 320
        Private Shared ReadOnly _ComponenteFormacaoTecnica6_ As Single = 300
        Private Shared ReadOnly _ComponenteFormacaoTecnica7_ As Single = 280
        Private Shared ReadOnly _ComponenteFormacaoTecnica8_ As Single = 260
        Private Shared ReadOnly _ComponenteFormacaoTecnica9_ As Single = 240
        Private Shared ReadOnly _ComponenteFormacaoTecnica10_ As Single = 220
        Private Shared ReadOnly _ComponenteFormacaoTecnica11_ As Single = 200
        Private Shared ReadOnly _ComponenteFormacaoTecnica12_ As Single = 180

        ''' <summary>
        ''' Overwrites every property with its shared default, discarding any values a caller set
        ''' earlier. Calling it twice gives the same result as calling it once.
        ''' </summary>
        Public Sub SetDefaultValues()

            PosicaoXUm = _PosicaoXUm_
            PosicaoXDois = _PosicaoXDois_
            PosicaoXTres = _PosicaoXTres_

            ComponenteFormacaoGeral1 = _ComponenteFormacaoGeral1_
            ComponenteFormacaoGeral2 = _ComponenteFormacaoGeral2_
            ComponenteFormacaoGeral3 = _ComponenteFormacaoGeral3_
            ComponenteFormacaoGeral4 = _ComponenteFormacaoGeral4_
            ComponenteFormacaoGeral5 = _ComponenteFormacaoGeral5_
            ComponenteFormacaoGeral6 = _ComponenteFormacaoGeral6_

            ComponenteFormacaoEspecifica1 = _ComponenteFormacaoEspecifica1_
            ComponenteFormacaoEspecifica2 = _ComponenteFormacaoEspecifica2_
            ComponenteFormacaoEspecifica3 = _ComponenteFormacaoEspecifica3_
            ComponenteFormacaoEspecifica4 = _ComponenteFormacaoEspecifica4_
            ComponenteFormacaoEspecifica5 = _ComponenteFormacaoEspecifica5_
            ComponenteFormacaoEspecifica6 = _ComponenteFormacaoEspecifica6_
            ComponenteFormacaoEspecifica7 = _ComponenteFormacaoEspecifica7_
            ComponenteFormacaoEspecifica8 = _ComponenteFormacaoEspecifica8_

            ComponenteFormacaoTecnica1 = _ComponenteFormacaoTecnica1_
            ComponenteFormacaoTecnica2 = _ComponenteFormacaoTecnica2_
            ComponenteFormacaoTecnica3 = _ComponenteFormacaoTecnica3_
            ComponenteFormacaoTecnica4 = _ComponenteFormacaoTecnica4_
            ComponenteFormacaoTecnica5 = _ComponenteFormacaoTecnica5_
            ComponenteFormacaoTecnica6 = _ComponenteFormacaoTecnica6_
            ComponenteFormacaoTecnica7 = _ComponenteFormacaoTecnica7_
            ComponenteFormacaoTecnica8 = _ComponenteFormacaoTecnica8_
            ComponenteFormacaoTecnica9 = _ComponenteFormacaoTecnica9_
            ComponenteFormacaoTecnica10 = _ComponenteFormacaoTecnica10_
            ComponenteFormacaoTecnica11 = _ComponenteFormacaoTecnica11_
            ComponenteFormacaoTecnica12 = _ComponenteFormacaoTecnica12_

        End Sub
    End Class

    ''' <summary>
    ''' Pairs one front and one back layout, so the whole diploma can be reset with a single call.
    ''' </summary>
    Public Class DiplonaMOD0026

        Public Property Front As DiplomaMOD0026Front
        Public Property Back As DiplomaMOD0026Back

        ''' <summary>
        ''' Shared by all instances and holds the class's own name as text.
        ''' </summary>
        Public Shared Name As String = "DiplonaMOD0026"

        Public Sub New()
            ' Both sides must exist before SetDefaultValues runs, because that method calls into
            ' Front and Back. Moving the call above these assignments would dereference Nothing.
            Me.Front = New DiplomaMOD0026Front
            Me.Back = New DiplomaMOD0026Back
            Me.SetDefaultValues()
        End Sub

        ''' <summary>
        ''' Resets the front first and then the back. Each side only writes its own properties, so
        ''' the order does not change the outcome.
        ''' </summary>
        Public Sub SetDefaultValues()
            Me.Front.SetDefaultValues()
            Me.Back.SetDefaultValues()
        End Sub

    End Class

End Namespace
