' Reads education levels from the MISI data, either as key-to-designation dictionaries or as a
' single designation or abbreviation. It also reports whether a school year is the last one of its
' level.
Imports InovarDal

Namespace GLOBAL_.MISI

Public Class NivelEnsino

    Public Function GetAll() As Dictionary(Of Integer, String)
        Dim lista As DALMISI.NivelEnsinoCollection = New DALMISI.NivelEnsinoCollection().Load()
        ' ToDictionary throws if two rows share a key.
        Return lista.ToDictionary(Function(k) k.Pk_NivelEnsino, Function(v) v.Designacao)
    End Function

    Public Function GetDescription(id As Integer) As String
        Dim ne As DALMISI.NivelEnsino = New DALMISI.NivelEnsino(id)
        Return ne.Designacao
    End Function

    Public Function GetAllIn(ids As IEnumerable(Of Integer)) As Dictionary(Of Integer, String)
        Dim lista As DALMISI.NivelEnsinoCollection = New DALMISI.NivelEnsinoCollection().Where(DALMISI.NivelEnsino.Columns.Pk_NivelEnsino, SubSonic.Comparison.IN, ids).Load()
        Return lista.ToDictionary(Function(k) k.Pk_NivelEnsino, Function(v) v.Designacao)
    End Function

    Public Function GetAbbreviation(id As Integer) As String
        Dim ne As DALMISI.NivelEnsino = New DALMISI.NivelEnsino(id)
        Return ne.Abreviatura
    End Function

    Public Function GetSeUltimoAnoDoCiclo(anoId As Integer) As Boolean
        Dim ano = New DALIDENT.NomeAnoEscolar(anoId)

        Dim niveisColl1 As DALIDENT.NomeAnoEscolarCollection = New DALIDENT.NomeAnoEscolarCollection().Where(DALIDENT.NomeAnoEscolar.Columns.Fk_NivelEnsino, ano.Fk_NivelEnsino).Load
        ' The last year is the highest OrdemNoNivel among all years of the same level, with 0
        ' passed for the empty case. For example, orders 1, 2 and 3 make a year of order 3 return
        ' True and a year of order 2 return False.
        Dim ultimoAno As Integer = TalroZoExtensions.GetMax((From n As DALIDENT.NomeAnoEscolar In niveisColl1 Select n.OrdemNoNivel), 0)
        Return ultimoAno = ano.OrdemNoNivel
    End Function

End Class

End Namespace
