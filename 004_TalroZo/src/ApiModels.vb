''' <summary>
''' Data shapes exchanged with the remote services: a school-search request and its result list, the
''' staff-process transfer payload, and the process-request payload. ApiService fills the request
''' classes, serializes them to JSON, and reads search replies back into ResultEscolaTransf.
''' </summary>
Public Class ApiModels

    Public Class ResultEscolaTransf
        Public Property Message As String
        Public Property Data As List(Of SchoolData)

        Public Class SchoolData
            Public Property CodMISI As String
            Public Property NIF As String
            Public Property SchoolName As String
            Public Property App As Int32
            Public Property URL As String
        End Class
    End Class

    Public Class SearchInfoEscolaTransf
        Public Property codMISI As String
        Public Property schoolName As String

        Public Property apps As List(Of Apps)

    End Class

    ''' <summary>
    ''' The numeric values are what is serialized; the searches in ApiService only ever send
    ''' Pessoal.
    ''' </summary>
    Public Enum Apps
        Alunos = 4
        Pessoal = 16
    End Enum


    Public Class ProcessTransfData
        Public Property CodMISI As String
        Public Property SchoolName As String
        Public Property Funcionario As String
        Public Property Observacaoes As String

        ''' <summary>
        ''' Only the JSON-body send path fills this; the multipart path leaves it Nothing and
        ''' attaches the file as a separate part.
        ''' </summary>
        Public Property Dados As Byte()

    End Class

    Public Class ProcessPedidoTransfData
        Public Property CodMISI As String
        Public Property SchoolName As String
        Public Property NIF As String
        Public Property Texto As String
    End Class
End Class
