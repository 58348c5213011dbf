' Adds the FaseS03Ex enumeration to the partial ImpressoesService class, nested inside it, with
' three explicitly numbered members.
Imports Newtonsoft.Json.Linq
Imports InovarDal
Imports TalroZo.DALDTOs
Imports DAL = InovarDal.DALENSINOBASICO
Imports InovarDal.DALSISCAF
Imports MilaLia.Avaliacoes.V2
Imports TalroZo.Semestres
Imports DAL_P = BriteRix.DALPROFISSIONAL
Imports BriteRix.DALPROFISSIONAL
Imports TalroZo.Profissional
Imports InovarDal.DALIDENT
Imports MilaLia.Avaliacoes

Namespace EnsinoSecundario
    Partial Public Class ImpressoesService

        ''' <summary>
        ''' Todas is 0, so it is what an uninitialized FaseS03Ex variable or field holds.
        ''' </summary>
        Public Enum FaseS03Ex
            Todas = 0
            Fase1 = 1
            Fase2 = 2
        End Enum


    End Class

End Namespace
