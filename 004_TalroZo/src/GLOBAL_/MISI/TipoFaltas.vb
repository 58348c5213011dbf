' Reads all absence-type rows from the DALMISI store, either as the generated collection or as a
' map from each row's key to its description.
Option Strict On

Imports InovarDal
Imports SubSonic
Imports System.Data.SqlClient

Namespace GLOBAL_.MISI
Public Class TipoFaltas

    Public Shared Function HashFaltas() As Dictionary(Of Integer, String)
        Dim lista = DALMISI.DB.Select().From(DALMISI.TipoFaltum.Schema).ExecuteAsCollection(Of DALMISI.TipoFaltumCollection)()
        ' Each key is the row's Pk_TipoFalta; ToDictionary throws if two rows share one.
        Return lista.ToDictionary(Function(x) x.Pk_TipoFalta, Function(y) y.Descricao)
    End Function

    Public Shared Function GetTiposFaltas() As DALMISI.TipoFaltumCollection
        Return DALMISI.DB.Select().From(DALMISI.TipoFaltum.Schema).ExecuteAsCollection(Of DALMISI.TipoFaltumCollection)()
    End Function

End Class
End Namespace
