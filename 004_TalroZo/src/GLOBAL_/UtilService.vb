Namespace GLOBAL_
    ''' <summary>
    ''' The services' shared helpers under their most used name. It is one class with
    ''' EnsinoBasico.UtilService: its members stand there (the EnsinoBasico/UtilService*.vb pieces),
    ''' and those that 009 shares come from BriteRix.DAL.UtilService, which that class inherits.
    ''' </summary>
    Public Class UtilService
        Inherits EnsinoBasico.UtilService

    End Class
End Namespace

''' <summary>
''' The same class for the files that name UtilService while importing both TalroZo.GLOBAL_ and
''' TalroZo.EnsinoBasico (or BriteRix.DAL, InovarDal.Utils): VB finds a type of the root namespace
''' before the imported ones, so the name means this one class there instead of being ambiguous.
''' </summary>
Public Class UtilService
    Inherits EnsinoBasico.UtilService

End Class
