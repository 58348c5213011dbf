' Loads the disciplinary option group collection with no filter and returns it.
Namespace GLOBAL_.MISI

Public Class GrupoOpcaoDisciplinar

    Public Function Load() As GalmelioDal.DALMISI.GrupoOpcaoDisciplinarCollection
        Return New GalmelioDal.DALMISI.GrupoOpcaoDisciplinarCollection().Load
    End Function

End Class

End Namespace
