' Loads every academic-training row from the MISI data and returns a dictionary from primary key
' to description text.
Imports InovarDal.DALMISI

Namespace GLOBAL_.MISI

Public Class FormacaoAcademicaService

    Public Function LoadAsDictionary() As Dictionary(Of Integer, String)
        Dim items As FormacaoAcademica_MisiCollection =
                DB.Select().From(FormacaoAcademica_Misi.Schema).ExecuteAsCollection(Of FormacaoAcademica_MisiCollection)()
        Return items.ToDictionary(Function(k) k.Pk_FormacaoAcademicaMISI, Function(v) v.FormacaoAcademica)
    End Function

End Class

End Namespace
