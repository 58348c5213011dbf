Namespace Sige3ws

    ''' <summary>
    ''' The entities the SIGE3 3.5 service shares with 3.6 tell bound views that a property changed,
    ''' as the 3.6 ones do.
    ''' </summary>
    Partial Public Class WSBase
        Implements System.ComponentModel.INotifyPropertyChanged

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub

    End Class
End Namespace
