' Saves and reads a typed preference object under a string key by handing serialization to
' NewModelPersistence.
Imports InovarDal.DALIDENT
Imports InovarDal.DALIDENTTableAdapters
Imports System.Transactions
Imports InovarDal.DALIDENT.Tables
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Strings
Imports MilaLia.Core.Extensions.Enums
Imports MilaLia.Core.Extensions.Numeric
Imports TalroZo.DALDTOs
Imports InovarDal.ContratacaoDocentes

Public Class PreferenceService

    Public Shared Sub Save(Of T)(key As String, obj As T)
        NewModelPersistence.SerializeModel(Of T)(obj, key)
    End Sub

    ''' <summary>
    ''' Reading back needs the same key and the same T that were used when saving.
    ''' </summary>
    Public Shared Function [Get](Of T)(key As String) As T
        Return NewModelPersistence.DeSerializeModel(Of T)(key)
    End Function
End Class
