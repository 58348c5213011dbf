' Plain data holders for the SIGE API: a user's name, address, tax and contact fields, two
' entity-and-reference replies, a billing record and a reply carrying only a document id. Each
' property reads and writes its own private m_ field with no checks, so values are stored exactly
' as set. Unset values keep the type default: Nothing for String and 0 for Long, Integer and
' Decimal. No class declares methods or constructors.
Namespace API.SIGEWeb.Models

    ''' <summary>
    ''' Keyed by a Long UtilizadorID, the same 64-bit type that the client methods take as
    ''' utilizadorId.
    ''' </summary>
    Public Class ApiCarregamentosDadosUtilizador
        Public Property UtilizadorID As Long
            Get
                Return m_UtilizadorID
            End Get
            Set(value As Long)
                m_UtilizadorID = value
            End Set
        End Property
        ''' <summary>
        ''' Each backing field sits right after its property, so renaming one means changing both
        ''' its getter and its setter.
        ''' </summary>
        Private m_UtilizadorID As Long
        Public Property Nome As String
            Get
                Return m_Nome
            End Get
            Set(value As String)
                m_Nome = value
            End Set
        End Property
        Private m_Nome As String
        Public Property Morada As String
            Get
                Return m_Morada
            End Get
            Set(value As String)
                m_Morada = value
            End Set
        End Property
        Private m_Morada As String
        Public Property Localidade As String
            Get
                Return m_Localidade
            End Get
            Set(value As String)
                m_Localidade = value
            End Set
        End Property
        Private m_Localidade As String
        Public Property CodigoPostal As String
            Get
                Return m_CodigoPostal
            End Get
            Set(value As String)
                m_CodigoPostal = value
            End Set
        End Property
        Private m_CodigoPostal As String
        ''' <summary>
        ''' NIF is text, so leading zeros and any non-digit characters are kept exactly as received.
        ''' </summary>
        Public Property NIF As String
            Get
                Return m_NIF
            End Get
            Set(value As String)
                m_NIF = value
            End Set
        End Property
        Private m_NIF As String
        Public Property Email As String
            Get
                Return m_Email
            End Get
            Set(value As String)
                m_Email = value
            End Set
        End Property
        Private m_Email As String
        Public Property Telemovel As String
            Get
                Return m_Telemovel
            End Get
            Set(value As String)
                m_Telemovel = value
            End Set
        End Property
        Private m_Telemovel As String
    End Class

    ''' <summary>
    ''' Montante is a String, so the amount is kept as unparsed text. ApiRefMBResposta, by contrast,
    ''' holds its amount as a Decimal.
    ''' </summary>
    Public Class ApiCarregamentosResposta
        Public Property Entidade As String
            Get
                Return m_Entidade
            End Get
            Set(value As String)
                m_Entidade = value
            End Set
        End Property
        Private m_Entidade As String
        Public Property Referencia As String
            Get
                Return m_Referencia
            End Get
            Set(value As String)
                m_Referencia = value
            End Set
        End Property
        Private m_Referencia As String
        Public Property Montante As String
            Get
                Return m_Montante
            End Get
            Set(value As String)
                m_Montante = value
            End Set
        End Property
        Private m_Montante As String
    End Class


    ''' <summary>
    ''' Has the same Entidade and Referencia pair as ApiCarregamentosResposta, but Valor is a
    ''' Decimal, which keeps decimal amounts exact and stays 0 when never set.
    ''' </summary>
    Public Class ApiRefMBResposta
        Public Property Entidade As String
            Get
                Return m_Entidade
            End Get
            Set(value As String)
                m_Entidade = value
            End Set
        End Property
        Private m_Entidade As String
        Public Property Referencia As String
            Get
                Return m_Referencia
            End Get
            Set(value As String)
                m_Referencia = value
            End Set
        End Property
        Private m_Referencia As String
        Public Property Valor As Decimal
            Get
                Return m_Valor
            End Get
            Set(value As Decimal)
                m_Valor = value
            End Set
        End Property
        Private m_Valor As Decimal
    End Class

    ''' <summary>
    ''' Id is a 32-bit Integer, narrower than the Long UtilizadorID of
    ''' ApiCarregamentosDadosUtilizador.
    ''' </summary>
    Public Class ApiFaturarDados
        Public Property Id As Integer
            Get
                Return m_Id
            End Get
            Set(value As Integer)
                m_Id = value
            End Set
        End Property
        Private m_Id As Integer

        Public Property Nome As String
            Get
                Return m_Nome
            End Get
            Set(value As String)
                m_Nome = value
            End Set
        End Property
        Private m_Nome As String

        Public Property Nif As String
            Get
                Return m_Nif
            End Get
            Set(value As String)
                m_Nif = value
            End Set
        End Property
        Private m_Nif As String

        Public Property Morada As String
            Get
                Return m_Morada
            End Get
            Set(value As String)
                m_Morada = value
            End Set
        End Property
        Private m_Morada As String

        ''' <summary>
        ''' CodigoPostal is text, so any separator such as a hyphen is kept as sent.
        ''' </summary>
        Public Property CodigoPostal As String
            Get
                Return m_CodigoPostal
            End Get
            Set(value As String)
                m_CodigoPostal = value
            End Set
        End Property
        Private m_CodigoPostal As String

        Public Property Localidade As String
            Get
                Return m_Localidade
            End Get
            Set(value As String)
                m_Localidade = value
            End Set
        End Property
        Private m_Localidade As String

        ''' <summary>
        ''' Valor stays 0 when never set, so an unset amount cannot be told apart from a real zero.
        ''' </summary>
        Public Property Valor As Decimal
            Get
                Return m_Valor
            End Get
            Set(value As Decimal)
                m_Valor = value
            End Set
        End Property
        Private m_Valor As Decimal

        Public Property Email As String
            Get
                Return m_Email
            End Get
            Set(value As String)
                m_Email = value
            End Set
        End Property
        Private m_Email As String
    End Class

    ''' <summary>
    ''' Holds its document id as a String, whereas TryGetDetalhesMovimento and TryDownloadDocumento
    ''' in UtilizadoresApp take the document id as Int64. Passing one to the other needs a
    ''' conversion.
    ''' </summary>
    Public Class ApiFaturarResposta
        Public Property IdDocumento As String
            Get
                Return m_IdDocumento
            End Get
            Set(value As String)
                m_IdDocumento = value
            End Set
        End Property
        Private m_IdDocumento As String
    End Class

End Namespace
