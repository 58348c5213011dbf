Option Strict On

Imports InovarDal
Imports SubSonic
Imports System.Data.SqlClient

Namespace GLOBAL_.MISI
Public Class TipoFaltas

    ''' <summary>
    ''' Maps each absence type key to its description, covering every row with no filter.
    ''' </summary>
    Public Shared Function HashFaltas() As Dictionary(Of Integer, String)
        Dim lista = DALMISI.DB.Select().From(DALMISI.TipoFaltum.Schema).ExecuteAsCollection(Of DALMISI.TipoFaltumCollection)()
        Dim ret = lista.ToDictionary(Function(x) x.Pk_TipoFalta, Function(y) y.Descricao)
        Return ret
    End Function

    Public Shared Function GetTiposFaltas() As DALMISI.TipoFaltumCollection
        Dim lista = DALMISI.DB.Select().From(DALMISI.TipoFaltum.Schema).ExecuteAsCollection(Of DALMISI.TipoFaltumCollection)()
        Return lista
    End Function

End Class
End Namespace
