Imports System.ServiceModel

''' <summary>
''' The service contract of the adult-education (EFA) service; its hosts add their operations.
''' </summary>
<ServiceContract>
Public Interface IEFA
End Interface
