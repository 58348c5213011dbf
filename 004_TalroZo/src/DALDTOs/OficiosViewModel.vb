' Serves data for ofícios to a caller. A view model tied to one school year loads a school/class
' DataTable and per-class student lists through an OficiosCon connection. It also records a sent
' ofício and fetches student and guardian identity records by id. The connection lives in a shared
' field that each loading or writing method replaces with a new instance, and the per-class
' student lookup reuses whichever instance was created last. The remaining classes only hold data:
' a store that groups ofícios, recipients and a string-to-string-list map, plus the shapes of an
' ofício, a recipient and a send record.
Imports InovarDal.COM
Imports TalroZo.OFICIOS
Imports InovarDal.DALIDENT

Namespace DALDTOs
    Public Class OficiosViewModel
        ''' <summary>
        ''' School year passed to the connection when the school/class table is built; it is set
        ''' only in the constructor.
        ''' </summary>
        Private _anoLectivo As Integer
        ''' <summary>
        ''' Starts as an empty table, so the first DaDTEscolaTurma call sees zero rows and loads it.
        ''' </summary>
        Private DTEscolaTurma As New DataTable
        ''' <summary>
        ''' Shared connection that stays Nothing until CarregaInfoGlobal or one of the recording or
        ''' lookup methods assigns it.
        ''' </summary>
        Private sbdOf As OFICIOS.IBDConOficios
        Sub New(anoLectivo As Integer)
            _anoLectivo = anoLectivo
        End Sub
        '
        ' VERIFICA SE OS DICIONÁRIOS ESTÃO NULOS, E DE SER O CASO, LIMPA/INICIALIZA
        '
        Public Function VerificaFicheirosNulos(ByVal aoficios As DALDTOs.ArmazemOficios) As DALDTOs.ArmazemOficios
            If (aoficios.LDestinatarios Is Nothing) Then
                aoficios.LDestinatarios = New List(Of Destinatario)
            End If
            If (aoficios.LOficios Is Nothing) Then
                aoficios.LOficios = New List(Of Oficio)
            End If

            If (aoficios.OficioDestinatarios Is Nothing) Then
                aoficios.OficioDestinatarios = New Dictionary(Of String, List(Of String))
            End If

            ' Returns the same instance it was given, with each null collection replaced by an
            ' empty one; collections that already exist are left untouched.
            Return aoficios
        End Function
        '-------------------------------------------------------------
        'CARREGA O DATATABLE DOS ALUNOS DE UMA ESCOLA/TURMA
        '-------------------------------------------------------------
        Public Sub CarregaInfoGlobal()
            sbdOf = New OFICIOS.OficiosCon
            ' Replaces the cached table as a whole, so a reference taken earlier from
            ' DaDTEscolaTurma still points at the old table.
            DTEscolaTurma = sbdOf.ConstroiDTEscolaTurma(_anoLectivo)

        End Sub
        Public Function DaDTEscolaTurma() As DataTable
            Dim dtEsco As DataTable
            ' Zero rows counts as not loaded, so a year whose query returns no rows triggers a
            ' fresh load on every call.
            If DTEscolaTurma.Rows.Count = 0 Then
                CarregaInfoGlobal()
            End If
            ' Hands back the cached table itself, not a copy, so changes the caller makes also
            ' change the cache.
            dtEsco = DTEscolaTurma
            Return dtEsco
        End Function
        ''' <summary>
        ''' Per-class cache of student lists, keyed by class id; entries are never removed, so later
        ''' changes at the source are not seen by this instance.
        ''' </summary>
        Private dcturmalunos As New Dictionary(Of Integer, List(Of DTOAlunoOficios))
        Public Function DaListaAlunos(idturma As Integer) As List(Of DTOAlunoOficios)
            ' A cache hit returns the same list object each time, e.g. two calls with class 12
            ' share one list.
            If dcturmalunos.ContainsKey(idturma) Then Return dcturmalunos(idturma)


            ' Needs sbdOf to be set already, so CarregaInfoGlobal or another method that creates
            ' the connection must run first on this instance.
            Dim lista As List(Of DTOAlunoOficios) = sbdOf.DaListaAlunosTurma(idturma)
            ' Whatever the connection returns is cached, even Nothing; the ContainsKey check above
            ' keeps Add from throwing on a repeated id.
            dcturmalunos.Add(idturma, lista)
            Return lista
        End Function
        Public Sub GravaRegistoEnvioOficio(registooficio As DALDTOs.RegistoOficio)
            ' Each of these methods builds a fresh connection and leaves it in sbdOf, where
            ' DaListaAlunos will use it later.
            sbdOf = New OFICIOS.OficiosCon
            Call sbdOf.GravaRegistoEnvioOficio(registooficio)
        End Sub
        Public Function GetInfoIdentAlunos(lids As List(Of Integer)) As List(Of GalmelioDal.DALIDENT.IdentAluno)
            sbdOf = New OFICIOS.OficiosCon
            Return sbdOf.DaListaIdentCollection(lids)
        End Function
        Public Function GetInfoEEs(lids As List(Of Integer)) As List(Of GalmelioDal.DALIDENT.EncarregadoEducacao)
            sbdOf = New OFICIOS.OficiosCon
            Return sbdOf.DaListaEECollection(lids)
        End Function
    End Class

    Public Class ArmazemOficios
        Public Property LOficios() As List(Of Oficio)
        Public Property LDestinatarios() As List(Of Destinatario)
        Public Property OficioDestinatarios() As Dictionary(Of String, List(Of String))

        ''' <summary>
        ''' Stores whatever it receives, nulls included; VerificaFicheirosNulos can then fill in the
        ''' missing collections.
        ''' </summary>
        Sub New(loficios As List(Of Oficio), ldestinatarios As List(Of Destinatario), oficiodestinatarios As Dictionary(Of String, List(Of String)))
            Me.LOficios = loficios
            Me.LDestinatarios = ldestinatarios
            Me.OficioDestinatarios = oficiodestinatarios
        End Sub
    End Class

    Public Class Destinatario
        Public Property AbvDest() As String
        Public Property DescDestinatario() As String
        Public Property Tipo() As String
        Public Property Email() As String
        Sub New(abvDest As String, DescDestinatario As String, tipo As String, email As String)
            Me.AbvDest = abvDest
            Me.DescDestinatario = DescDestinatario
            Me.Tipo = tipo
            Me.Email = email
        End Sub
    End Class

    Public Class Oficio
        Public Property TituloOficio() As String
        Public Property EstOficio() As String
        Public Property Assunto() As String
        Public Property Tipo() As String
        Public Property Aplicacao() As String
        Sub New(titulo As String, estOficio As String, assunto As String, tipo As String, aplicacao As String)
            Me.TituloOficio = titulo
            Me.EstOficio = estOficio
            Me.Assunto = assunto
            Me.Tipo = tipo
            Me.Aplicacao = aplicacao
        End Sub
    End Class

    Public Class RegistoOficio
        Public Property Endereco() As String
        Public Property NumeroOficio() As String
        Public Property DataOficio() As Date
        Public Property Assunto() As String
        Public Property ConteudoOficio() As String
        Public Property Tipo() As String
        Public Property Aplicacao() As String
        Public Property Autor() As String
        ''' <summary>
        ''' A Boolean flag, unlike Destinatario.Email, which holds a string.
        ''' </summary>
        Public Property Email() As Boolean

        Sub New(endereco As String, numero As String, data As Date, assunto As String, conteudo As String, tipo As String, aplicacao As String, autor As String, email As Boolean)
            Me.Endereco = endereco
            Me.NumeroOficio = numero
            Me.DataOficio = data
            Me.Assunto = assunto
            Me.ConteudoOficio = conteudo
            Me.Tipo = tipo
            Me.Aplicacao = aplicacao
            Me.Autor = autor
            Me.Email = email

        End Sub
    End Class
End Namespace
