' Plain data holder with no logic, pairing SMTP connection settings (host, login, password, port,
' SSL flag) with one occurrence record keyed by class, enrolment, subject and professor integers,
' plus an AppItem reference.
Imports InovarDal.DataStructRegular
Imports MilaLia.Core.Shared

Namespace GLOBAL_
Public Class DTOComportamentoEmailDirecao

    Property EmailSMTP As String
    Property EmailLoginSMTP As String
    Property EmailPasswSMTP As String
    Property EmailPortaSMTP As Integer
    Property EmailEnableSSL As Boolean

    Property PkTurma As Integer
    Property PkMatricula As Integer
    Property PkDisciplina As Integer
    Property NomeDisciplina As String
    Property CComportamento As ConfigTurmaComportamento
    Property DataOcorrencia As Date
    ''' <summary>
    ''' Start and end times are free-form strings, kept apart from the Date in DataOcorrencia, and
    ''' nothing here parses or orders them.
    ''' </summary>
    Property HoraInicio As String
    Property HoraFim As String
    Property Grau As Integer
    Property Comportamento As String
    Property PkProfessor As Integer
    Property NomeUser As String
    ''' <summary>
    ''' IsNew and IsDeleted are independent flags; nothing in this class stops both from being set.
    ''' </summary>
    Property IsNew As Boolean
    Property IsDeleted As Boolean

    Property AppItem As AppItem

End Class
End Namespace
