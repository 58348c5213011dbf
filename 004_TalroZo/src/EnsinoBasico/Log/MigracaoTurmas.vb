' Reports every record that LogPermanenteFactory holds under one fixed key as a simple log entry
' with author, timestamp and raw value, offering no filters and ignoring the query it is given.
Imports InovarDal
Imports InovarDal.DataAcessFactorys
Imports MilaLia.Core

Namespace EnsinoBasico.Log
    Public Class MigracaoTurmas
        Implements ILogType

        Public ReadOnly Property Filters As API.Filtro()
            Get
                Return New API.Filtro() {}
            End Get
        End Property

        Public Function GetLog(query As API.Data) As IEnumerable(Of I) Implements ILogType.GetLog
            Dim toret As New List(Of I)
            For Each entry In LogPermanenteFactory.GetAll("6C71B2A215FB405F89DD75689D5848E9")
                ' CreatedOn is unwrapped with .Value, so each stored record must carry a date;
                ' entries keep the order in which GetAll returns them.
                toret.Add(New DTOLogSimples With {
                    .CreatedBy = entry.CreatedBy,
                    .CreatedOn = entry.CreatedOn.Value,
                    .Data = entry.LogValue
                })
            Next
            Return toret
        End Function

        Public ReadOnly Property LogType As API.Tipo
            Get
                Return API.Tipo.MigracaoTurmas
            End Get
        End Property
    End Class
End Namespace
