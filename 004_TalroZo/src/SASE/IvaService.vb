' Reads and writes rows of the Iva table through SubSonic queries, where each row pairs a key with
' a numeric rate (IvaX) and a description. Callers get lookups in three shapes: key to
' description, key to rate, and rate to key. They can also save a key-to-rate map, delete by key,
' or resolve a single key or rate. Each method runs its own query, and no state is kept between
' calls, so they can be called in any order.
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports InovarDal
Imports InovarDal.DALSASE
Imports SubSonic
Imports MilaLia.Utilizadores

Namespace SASE
Public Class IvaService


     '------------------------------------------------------------------------------------------
    Public Function GetDicionarioIva() As Dictionary(Of Integer, String)

        Dim vIVA As IvaCollection = New [Select]().From(Iva.Schema).OrderDesc(Iva.Columns.IvaX).ExecuteAsCollection(Of IvaCollection)
        ' ToDictionary throws if two rows share a Pk_Iva value.
        Return vIVA.ToDictionary(Function(k) k.Pk_Iva, Function(v) v.DescricaoIVA)

    End Function

    '------------------------------------------------------------------------------------------
    Public Function GetDicionarioIvaValores() As Dictionary(Of Integer, Double)

        Dim dIVAValores As New Dictionary(Of Integer, Double)

        ' The " IvaX" alias names the result column, so the "IvaX" lookup below finds it.
        Dim dt As DataTable = DB.Select(Iva.Columns.Pk_Iva, Iva.Columns.IvaX + " IvaX").From(Iva.Schema).OrderDesc(Iva.Columns.IvaX).ExecuteDataSet.Tables(0)
        For Each dr As DataRow In dt.Rows

            ' Both fields are read through DataRows.Try with 0 as the fallback. Dictionary.Add
            ' throws if a key repeats.
            dIVAValores.Add(DataRows.Try(Of Integer)(dr, "Pk_Iva", 0), DataRows.Try(Of Double)(dr, "IvaX", 0))

        Next

        Return dIVAValores

    End Function


    Public Function GetDicionarioTaxaIdIva() As IDictionary(Of Double, Integer)

        ' DISTINCT applies to the rate and key pair together, so one rate stored under two keys
        ' still returns two rows.
        Return DB.Select("DISTINCT " & Iva.Columns.IvaX, Iva.Columns.Pk_Iva).From(Iva.Schema).OrderDesc(Iva.Columns.IvaX).ExecuteDataSet.Tables(0).ToDictionary(Of Double, Integer)(Iva.Columns.IvaX, Iva.Columns.Pk_Iva)

    End Function


    '------------------------------------------------------------------------------------------
    Public Function CheckPodeApagarIva(IDIva As Integer) As Boolean
        Return False
    End Function

    '------------------------------------------------------------------------------------------
    Public Sub DelIVA(pk As Integer)

        Call ActiveRecord(Of Iva).Delete(pk)

    End Sub

    '------------------------------------------------------------------------------------------
    Public Sub SaveIVA(dIVA As Dictionary(Of Integer, Double))

        Dim vIVA As New IvaCollection
        Dim iva As Iva
        For Each k As KeyValuePair(Of Integer, Double) In dIVA

            ' Building the record from k.Key ties it to that primary key, so BatchSave writes all
            ' entries of the collection in one call. CStr uses the current culture, so 6.5 becomes
            ' "6,5%" under a comma-decimal culture.
            iva = New Iva(k.Key)
            iva.DescricaoIVA = CStr(k.Value) & "%"
            iva.IvaX = k.Value

            vIVA.Add(iva)
        Next
        Call vIVA.BatchSave()

    End Sub

    '------------------------------------------------------------------------------------------
    Public Function GetPKIva_ValorZero() As Integer
        Dim pk As Integer = 0

        Dim ds = DB.Select(Iva.Columns.Pk_Iva).From(Iva.Schema).Where(Iva.Columns.IvaX).IsEqualTo(0).ExecuteDataSet()
        ' A non-zero row count converts to True.
        If ds.Tables(0).Rows.Count Then
            If Not ds.Tables(0).Rows(0)(0) Is DBNull.Value Then
                pk = CInt(ds.Tables(0).Rows(0)(0))
            End If
        End If

        ' With no zero rate, the lowest rate is used instead. For rates 23, 13 and 6, this returns
        ' the key of 6. It stays 0 if the table is empty.
        If pk = 0 Then
            ds = DB.Select(Iva.Columns.Pk_Iva).From(Iva.Schema).OrderAsc(Iva.Columns.IvaX).ExecuteDataSet()
            If ds.Tables(0).Rows.Count Then
                If Not ds.Tables(0).Rows(0)(0) Is DBNull.Value Then
                    pk = CInt(ds.Tables(0).Rows(0)(0))
                End If
            End If
        End If

        Return pk
    End Function

    '------------------------------------------------------------------------------------------
    Public Function GetPKIvaPeloValor(Valor As Double) As Integer
        ' The match is exact equality on a Double. The method returns 0 when no row matches.
        Dim ds = DB.Select(Iva.Columns.Pk_Iva).From(Iva.Schema).Where(Iva.Columns.IvaX).IsEqualTo(Valor).ExecuteDataSet
        If ds.Tables(0).Rows.Count Then
            If Not ds.Tables(0).Rows(0)(0) Is DBNull.Value Then
                Return CInt(ds.Tables(0).Rows(0)(0))
            End If
        End If
        Return 0
    End Function

    '------------------------------------------------------------------------------------------
    Public Function GetValorIvaPeloPK(IDIva As Integer) As Double
        Dim ds = DB.Select(Iva.Columns.IvaX).From(Iva.Schema).Where(Iva.Columns.Pk_Iva).IsEqualTo(IDIva).ExecuteDataSet
        If ds.Tables(0).Rows.Count Then
            If Not ds.Tables(0).Rows(0)(0) Is DBNull.Value Then
                Return CDbl(ds.Tables(0).Rows(0)(0))
            End If
        End If
        ' 0.00 means no row was found or the rate was null.
        Return 0.00
    End Function
End Class
End Namespace
