Option Strict On
Option Explicit On

Namespace Sige3ws36

    ''' <summary>
    ''' The base of the entities the SIGE3 3.6 service sends (WS*, EntityWrapperOf*, ...): it tells
    ''' bound views that a property changed.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>
    Partial Public MustInherit Class WSBase
        Implements System.ComponentModel.INotifyPropertyChanged

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub

    End Class
End Namespace
