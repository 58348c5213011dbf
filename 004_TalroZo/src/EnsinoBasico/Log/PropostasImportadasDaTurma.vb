' Supplies the log entries for imports of class proposals. It reads the detailed entries of each
' log type that API.ListarTipos returns for ImportacaoPropostasDaTurma and wraps each one as a
' DTOLog whose Data is the entry's object text. When a class is requested, it keeps only the
' entries that mention that class.
Imports MilaLia.Core.Extensions

Namespace EnsinoBasico.Log
    Friend Class PropostasImportadasDaTurma
        Implements ILogType

        ''' <summary>
        ''' One log row returned to callers; FriendlyID and PrettyPrint both return the raw Data
        ''' text.
        ''' </summary>
        Public Class DTOLog

            Implements I

            Friend Property Data As String

            Private _CreatedBy As String

            Public Property CreatedBy As String Implements I.CreatedBy
                Get
                    Return _CreatedBy
                End Get
                Set(value As String)
                    _CreatedBy = value
                End Set
            End Property

            Private _CreatedOn As DateTime

            ''' <summary>
            ''' Data em que foi criada 
            ''' </summary>
            Public Property CreatedOn As DateTime Implements I.CreatedOn
                Get
                    Return _CreatedOn
                End Get
                Set(value As DateTime)
                    _CreatedOn = value
                End Set
            End Property

            Public Function FriendlyID() As String Implements I.FriendlyID
                Return Data
            End Function

            Public Function PrettyPrint() As String Implements I.PrettyPrint
                Return Data
            End Function

            Private _IP As String
            ''' <summary>
            ''' Ip de onde foi feita  a ação
            ''' </summary>
            Public Property IP As String Implements I.IP
                Get
                    Return _IP
                End Get
                Set(value As String)
                    _IP = value
                End Set
            End Property

        End Class

        Public ReadOnly Property LogType As API.Tipo
            Get
                Return API.Tipo.ImportacaoPropostasDaTurma
            End Get
        End Property

        Public ReadOnly Property Filters As API.Filtro()
            Get
                ' Turma is the only filter offered, and it is the only one GetLog applies.
                Return {API.Filtro.Turma}
            End Get
        End Property

        Public Function GetLog(query As API.Data) As System.Collections.Generic.IEnumerable(Of I) Implements ILogType.GetLog

            Dim ret As New List(Of I)

            Dim srvc As New LogService("", "") ' O Modulo não interessa já que pesquisamos por todos

            ' Juntamos todos os logs de turmas para pesquisar no seu interior
            For Each tipoLog In API.ListarTipos(LogType)

                ' Pesquisamos o log com detalhe
                For Each logItem In srvc.GetLogWithDetails(tipoLog)

                    ' Filtramos
                    Dim data As String = logItem.Obj.ToString
                    Dim item As New DTOLog With {.CreatedBy = logItem.CreatedBy, .CreatedOn = logItem.CreatedOn, .IP = logItem.IP}
                    item.Data = data

                    ' With a class given, an entry is kept only when its NormComp2 text contains
                    ' the NormComp2 of "Nome: '" followed by the class. The match is by prefix, so
                    ' class 5A also matches text holding Nome: '5A B'. Entries with empty text are
                    ' dropped when a class is given, and every entry is kept when none is.
                    If Not query.Turma.NullOrEmpty AndAlso Not data.NullOrEmpty AndAlso data.NormComp2.Contains(("Nome: '" & query.Turma).NormComp2) Then
                        ' Nada a fazer
                    ElseIf Not query.Turma.NullOrEmpty Then
                        ' Está preenchido e não coincide
                        Continue For
                    End If

                    ret.Add(item)

                Next

            Next

            ' Entries come out grouped by log type, in the order ListarTipos and GetLogWithDetails
            ' give them.
            Return ret

        End Function

    End Class
End Namespace
