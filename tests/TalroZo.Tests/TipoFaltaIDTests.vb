''' <summary>The professional absences' kinds (Profissional.TipoFaltaID, InovarProfij.TipoFalta), numbered as D_TipoFalta.</summary>
Public Class TipoFaltaIDTests

    <Fact>
    Public Sub TheAbsenceKindsAreNumberedAsTheProfessionalLibraryNumbersTheAbsenceTypes()
        ' Each professional kind must hold the integer of its TipoFaltasEnum counterpart, so a
        ' value stored under one enum reads back as the matching member of the other.
        Assert.Equal(CInt(BriteRix.DAL.TipoFaltasEnum.FaltaNaoJustificadaAoTempoLectivo), CInt(Profissional.TipoFaltaID.Injustificada))
        Assert.Equal(CInt(BriteRix.DAL.TipoFaltasEnum.FaltaMaterial), CInt(Profissional.TipoFaltaID.Participacao_ComFaltaMaterial))
        Assert.Equal(CInt(BriteRix.DAL.TipoFaltasEnum.FaltajUSTIFICADAaoDia), CInt(Profissional.TipoFaltaID.Justificada))
        Assert.Equal(CInt(BriteRix.DAL.TipoFaltasEnum.FaltaPontualidade), CInt(Profissional.TipoFaltaID.InjustificadaDeAtraso))
        ' InovarProfij.TipoFalta in turn reuses the professional numbers, Atraso sharing the
        ' number of InjustificadaDeAtraso.
        Assert.Equal(CInt(Profissional.TipoFaltaID.Justificada), CInt(InovarProfij.TipoFalta.Justificada))
        Assert.Equal(CInt(Profissional.TipoFaltaID.InjustificadaDeAtraso), CInt(InovarProfij.TipoFalta.Atraso))
        ' The kinds no file numbers take free numbers, clear of the table's.
        Assert.DoesNotContain(CInt(Profissional.TipoFaltaID.PorJustificar), [Enum].GetValues(GetType(BriteRix.DAL.TipoFaltasEnum)).Cast(Of Integer)())
        ' GetValues lists every defined member of TipoFaltasEnum, so the check covers the whole
        ' table.
        Assert.DoesNotContain(CInt(InovarProfij.TipoFalta.JaJustificada), [Enum].GetValues(GetType(BriteRix.DAL.TipoFaltasEnum)).Cast(Of Integer)())
    End Sub

End Class
