' Holds one scheduled meeting: its date and start time as text, a Date copy of both used for
' ordering, the ids of the class, room, moment and the presiding and secretary teachers, their
' display names and a closed flag. The constructor fills every property. TurmaAplicacao builds one
' text key from the Regular flag and the class id.
Namespace DALDTOs
Public Class DTOCalendarioDeReunioes
    ''' <summary>
    ''' Sorting on this Date keeps meetings in time order, which sorting on the text Data and
    ''' HoraInicio would not guarantee.
    ''' </summary>
    Public Property DataParaOrdenacaoComHora As Date

    Public Property IDCalendarioReunioes As Integer
    Public Property IDMomento As Integer
    Public Property Data As String
    Public Property HoraInicio As String
    Public Property IDTurma As Integer
    Public Property Regular As Boolean
    Public Property IDProfessorPresidente As Integer
    Public Property IDSala As Integer
    Public Property IDProfessorSecretario As Integer

    Public ReadOnly Property TurmaAplicacao As String
        Get
            ' Prefix "R" when Regular is True and "P" otherwise, followed by the class id: Regular
            ' True with IDTurma 42 gives "R42", and False gives "P42".
            Return (If(_Regular, "R", "P")) & _IDTurma
        End Get
    End Property


    Public Property NomeProfessorPresidente As String
    Public Property NomeProfessorSecretario As String
    Public Property NomeSala As String
    Public Property Encerrada As Boolean

    ''' <summary>
    ''' The ids are passed presidente, sala, secretario, while the names are passed secretario
    ''' first, then presidente. Both name parameters are Strings, so swapping them positionally
    ''' compiles and silently puts each name on the wrong teacher.
    ''' </summary>
    Public Sub New(pkCalendarioReunioes As Integer, _
                    dataBloco As String, _
                    horaInicio As String, _
                    pkTurma As Integer, _
                    eRegular As Boolean, _
                    pkProfessorPresidente As Integer, _
                    pkSala As Integer,
                    pkProfessorSecretario As Integer,
                    pkMomento As Integer,
                    encerrada As Boolean,
                   nomeSecretario As String,
                   nomePresidente As String, _
                   sala As String, _
                   dataComHoraInicioParaOrdenar As Date )
        Me.DataParaOrdenacaoComHora = dataComHoraInicioParaOrdenar
        Me.IDCalendarioReunioes = pkCalendarioReunioes
        Me.Data = dataBloco
        Me.HoraInicio = horaInicio
        Me.IDTurma = pkTurma
        Me.Regular = eRegular
        Me.IDProfessorPresidente = pkProfessorPresidente
        Me.IDSala = pkSala
        Me.IDProfessorSecretario = pkProfessorSecretario
        Me.IDMomento = pkMomento
        Me.Encerrada = encerrada
        Me.NomeProfessorPresidente = nomePresidente
        Me.NomeProfessorSecretario = nomeSecretario
        Me.NomeSala = sala
    End Sub
End Class
End Namespace
