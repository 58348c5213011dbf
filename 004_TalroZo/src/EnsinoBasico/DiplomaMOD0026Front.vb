' Holds the coordinates at which each piece of text goes on the front of a diploma. The public
' properties are the working positions, which a caller may change one by one, and the private
' shared fields hold the fixed default for each. SetDefaultValues fills every property from its
' default, so a caller must run it before reading positions or they stay at the type's default
' value. In the defaults the second coordinate never rises down the list, from 725 to 218.
Namespace EnsinoBasico
    Public Class DiplomaMOD0026Front

        ''' <summary>
        ''' Each position starts at the default value of Ponto2D, not at its shared default, until
        ''' SetDefaultValues runs or a caller assigns it.
        ''' </summary>
        Public Property PosicaoNomeEscola As Ponto2D
        Public Property PosicaoNomeAdministrativo As Ponto2D
        Public Property PosicaoCargoAdministrativo As Ponto2D

        ''' <summary>
        ''' Identity-card number, place and date each get their own point, so they can be moved
        ''' apart on one row.
        ''' </summary>
        Public Property PosicaoNomeDiplomado As Ponto2D
        Public Property PosicaoNumeroBIDiploma As Ponto2D
        Public Property PosicaoLocalBIDiploma As Ponto2D
        Public Property PosicaoDataBIDiploma As Ponto2D
        Public Property PosicaoAnoConclusaoDiplomado As Ponto2D
        ''' <summary>
        ''' The course text has two points. By default Linha1 (373, 433) shares row 433 with the
        ''' completion year at 188, and Linha2 (68, 405) shares row 405 with the area at 308.
        ''' </summary>
        Public Property PosicaoCursoDiplomaLinha1 As Ponto2D
        Public Property PosicaoCursoDiplomaLinha2 As Ponto2D
        Public Property PosicaoAreaDiploma As Ponto2D
        Public Property PosicaoMediaNumericaDiploma As Ponto2D
        Public Property PosicaoMediaTextoDiploma As Ponto2D
        Public Property PosicaoLivro As Ponto2D
        Public Property PosicaoFolha As Ponto2D
        ''' <summary>
        ''' Day, month and year of the diploma date are placed apart. By default they sit at 310,
        ''' 362 and 493 on row 275, beside the locality at 130.
        ''' </summary>
        Public Property PosicaoDiaDataDiploma As Ponto2D
        Public Property PosicaoMesDataDiploma As Ponto2D
        Public Property PosicaoAnoDataDiploma As Ponto2D
        Public Property PosicaoLocalidadeDiploma As Ponto2D
        Public Property PosicaoCargoCertificadorDiploma As Ponto2D

        ''' <summary>
        ''' These are Shared ReadOnly, so one instance of each default serves every object and the
        ''' reference itself cannot be reassigned.
        ''' </summary>
        Private Shared ReadOnly _posicaoNomeEscolaDefault_ As Ponto2D = New Ponto2D(188F, 725F)
        Private Shared ReadOnly _posicaoNomeAdministrativoDefault_ As Ponto2D = New Ponto2D(90F, 555F)
        Private Shared ReadOnly _posicaoCargoAdministrativoDefault_ As Ponto2D = New Ponto2D(100F, 525F)
        Private Shared ReadOnly _posicaoNomeDiplomadoDefault_ As Ponto2D = New Ponto2D(100F, 500F)
        ''' <summary>
        ''' The three identity-card defaults share row 463. By first coordinate their order is
        ''' number 215, date 361, place 440, which differs from the order in which they are
        ''' declared.
        ''' </summary>
        Private Shared ReadOnly _posicaoNumeroBIDiplomaDefault_ As Ponto2D = New Ponto2D(215F, 463F)
        Private Shared ReadOnly _posicaoLocalBIDiplomaDefault_ As Ponto2D = New Ponto2D(440F, 463F)
        Private Shared ReadOnly _posicaoDataBIDiplomaDefault_ As Ponto2D = New Ponto2D(361F, 463F)
        Private Shared ReadOnly _posicaoAnoConclusaoDiplomadoDefault_ As Ponto2D = New Ponto2D(188F, 433F)
        Private Shared ReadOnly _posicaoCursoDiplomaDefaultLinha1_ As Ponto2D = New Ponto2D(373F, 433F)
        Private Shared ReadOnly _posicaoCursoDiplomaDefaultLinha2_ As Ponto2D = New Ponto2D(68F, 405F)
        Private Shared ReadOnly _posicaoAreaDiplomaDefault_ As Ponto2D = New Ponto2D(308F, 405F)
        Private Shared ReadOnly _posicaoMediaNumericaDiplomaDefault_ As Ponto2D = New Ponto2D(513F, 377F)
        Private Shared ReadOnly _posicaoMediaTextoDiplomaDefault_ As Ponto2D = New Ponto2D(68F, 355F)
        Private Shared ReadOnly _posicaoLivroDefault_ As Ponto2D = New Ponto2D(204F, 317F)
        Private Shared ReadOnly _posicaoFolhaDefault_ As Ponto2D = New Ponto2D(275F, 317F)
        Private Shared ReadOnly _posicaoLocalidadeDiplomaDefault_ As Ponto2D = New Ponto2D(130F, 275F)
        Private Shared ReadOnly _posicaoDiaDataDiplomaDefault_ As Ponto2D = New Ponto2D(310F, 275F)
        Private Shared ReadOnly _posicaoMesDataDiplomaDefault_ As Ponto2D = New Ponto2D(362F, 275F)
        Private Shared ReadOnly _posicaoAnoDataDiplomaDefault_ As Ponto2D = New Ponto2D(493F, 275F)
        Private Shared ReadOnly _posicaoCargoCertificadorDiplomaDefault_ As Ponto2D = New Ponto2D(361F, 218F)

        ''' <summary>
        ''' Resets all twenty positions to their defaults, overwriting any values a caller has set.
        ''' </summary>
        Public Sub SetDefaultValues()
            ' Each property takes Clone of its default rather than the shared instance itself. If
            ' Clone returns a separate object, later edits to this position leave the shared
            ' default unchanged.
            Me.PosicaoNomeEscola = _posicaoNomeEscolaDefault_.Clone()
            Me.PosicaoNomeAdministrativo = _posicaoNomeAdministrativoDefault_.Clone()
            Me.PosicaoCargoAdministrativo = _posicaoCargoAdministrativoDefault_.Clone()
            Me.PosicaoNomeDiplomado = _posicaoNomeDiplomadoDefault_.Clone()
            Me.PosicaoNumeroBIDiploma = _posicaoNumeroBIDiplomaDefault_.Clone()
            Me.PosicaoLocalBIDiploma = _posicaoLocalBIDiplomaDefault_.Clone()
            Me.PosicaoDataBIDiploma = _posicaoDataBIDiplomaDefault_.Clone()
            Me.PosicaoAnoConclusaoDiplomado = _posicaoAnoConclusaoDiplomadoDefault_.Clone()
            Me.PosicaoCursoDiplomaLinha1 = _posicaoCursoDiplomaDefaultLinha1_.Clone()
            Me.PosicaoCursoDiplomaLinha2 = _posicaoCursoDiplomaDefaultLinha2_.Clone()
            Me.PosicaoAreaDiploma = _posicaoAreaDiplomaDefault_.Clone()
            Me.PosicaoMediaNumericaDiploma = _posicaoMediaNumericaDiplomaDefault_.Clone()
            Me.PosicaoMediaTextoDiploma = _posicaoMediaTextoDiplomaDefault_.Clone()
            Me.PosicaoLivro = _posicaoLivroDefault_.Clone()
            Me.PosicaoFolha = _posicaoFolhaDefault_.Clone()
            Me.PosicaoDiaDataDiploma = _posicaoDiaDataDiplomaDefault_.Clone()
            Me.PosicaoMesDataDiploma = _posicaoMesDataDiplomaDefault_.Clone()
            Me.PosicaoAnoDataDiploma = _posicaoAnoDataDiplomaDefault_.Clone()
            Me.PosicaoLocalidadeDiploma = _posicaoLocalidadeDiplomaDefault_.Clone()
            Me.PosicaoCargoCertificadorDiploma = _posicaoCargoCertificadorDiplomaDefault_.Clone()
        End Sub

    End Class
End Namespace
