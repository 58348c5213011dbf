Namespace GLOBAL_
    Partial Public Class SalasService

        ''' <summary>
        ''' The rooms of pksSalas by id (those not found are left out).
        ''' </summary>
        Public Shared Function HashSalas(pksSalas As IEnumerable(Of Integer)) As Dictionary(Of Integer, InovarDal.DALIDENT.Sala)
            Dim ids = If(pksSalas, Enumerable.Empty(Of Integer)()).Distinct().ToList()
            If ids.Count = 0 Then Return New Dictionary(Of Integer, InovarDal.DALIDENT.Sala)
            Return ids.Select(Function(id) New InovarDal.DALIDENT.Sala(id)).Where(Function(s) Not s.IsNew).ToDictionary(Function(s) s.Pk_Sala)
        End Function

    End Class
End Namespace
