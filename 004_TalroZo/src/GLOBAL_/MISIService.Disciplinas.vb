Namespace GLOBAL_
Partial Public Class MISIService

    ''' <summary>
    ''' The MISI subject catalogue (DisciplinasMISI), not yet loaded: callers Load it.
    ''' </summary>
    Public Function DaListaDisciplinasMISI_Collection() As InovarDal.DALMISI.DisciplinasMISICollection
        Return New InovarDal.DALMISI.DisciplinasMISICollection()
    End Function

End Class
End Namespace
