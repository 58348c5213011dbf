' Collects classes for one school year from up to four separate databases and returns them in one
' list, each with an external ID that carries its source prefix. GetTurmas checks SubSistema flags
' to choose the sources. It loads lookup lists once and passes the same result list, school finder
' and professor cache into each per-source method in a fixed order: regular, professional,
' recurrent, then EFA. Each per-source method builds SQL text, applies the optional single-class
' filter by prefix, and maps rows to objTurma. An exception stops the remaining sources and is
' reported in responseTurmas together with whatever was already appended.
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Shared

Namespace API.SIGEWeb
    Public Class Turmas

        ''' <summary>
        ''' Each prefix marks the source that an external ID came from. Every filter and ID parse
        ''' relies on StartsWith and Replace with these values, so they must stay distinct and none
        ''' may begin another. They are shared fields, so changing one at runtime changes every ID
        ''' built afterwards.
        ''' </summary>
        Public Shared PrefixoRegular As String = "REG_"
        Public Shared PrefixoProfissional As String = "PROF_"
        Public Shared PrefixoRecorrente As String = "RECOR_"
        Public Shared PrefixoEFA As String = "EFA_"

        Public Function GetTurmas(ByVal Anoletivo As Integer, ByVal ExternaIDTurmaParaFiltrar As String) As responseTurmas
            Dim ListaTurmas As New List(Of objTurma)
            Dim response As Boolean = False
            Dim message As String = ""

            Try
                ' This cache is shared by all sources, so each professor id triggers at most one
                ' NIF lookup per call. Ids from different databases share one key space, so an id
                ' found in an earlier source supplies the NIF for the same id in a later one.
                Dim DictProfessores As New Dictionary(Of Integer, String)

                ' NOME DE ANOS ESCOLARES
                Dim LAnos = (New GalmelioDal.DALIDENT.NomeAnoEscolarCollection).Load().GetList()

                ' NIVEIS DE ENSINO
                Dim LNiveis = (New GalmelioDal.DALMISI.NivelEnsinoCollection).Load().GetList()

                ' ESCOLAS PARA MISI
                Dim EscolasFinder As New EscolasFinder()

                ' REGULAR
                If SubSistema.TemRegular Then
                    GetTurmas_Regular(ListaTurmas, Anoletivo, ExternaIDTurmaParaFiltrar, LAnos, EscolasFinder, LNiveis, DictProfessores)
                End If

                ' PROFISSIONAL
                If SubSistema.TemProfissional Then
                    GetTurmas_Profissional(ListaTurmas, Anoletivo, ExternaIDTurmaParaFiltrar, EscolasFinder, DictProfessores)
                End If

                ' RECORRENTE
                If SubSistema.TemRecorrente Then
                    GetTurmas_Recorrente(ListaTurmas, Anoletivo, ExternaIDTurmaParaFiltrar, DictProfessores)
                End If

                ' EFA
                If SubSistema.TemEfa Then
                    ' Both dates default to today when no AnoLectivo row exists for the year or
                    ' when its dates are unset. In that case the EFA range is a single day. The
                    ' start comes from P1DataInicio and the end from P3DataFim.
                    Dim DataInicioAnoLet As DateTime = DateTime.Now.Date
                    Dim DataFimAnoLetivo As DateTime = DateTime.Now.Date
                    Dim AnoLet As New GalmelioDal.DALIDENT.AnoLectivo(GalmelioDal.DALIDENT.AnoLectivo.Columns.Ano, Anoletivo)
                    If Not AnoLet.IsNew Then
                        If AnoLet.P1DataInicioHasValue Then
                            DataInicioAnoLet = AnoLet.P1DataInicio.Date
                        End If

                        If AnoLet.P3DataFimHasValue Then
                            DataFimAnoLetivo = AnoLet.P3DataFim.Date
                        End If
                    End If

                    GetTurmas_EFA(ListaTurmas, Anoletivo, ExternaIDTurmaParaFiltrar, EscolasFinder, DictProfessores, DataInicioAnoLet, DataFimAnoLetivo)
                End If

                ' Reached only when every enabled source has finished without throwing.
                response = True
            Catch ex As Exception
                ' Message holds the full exception text, including the stack trace. ListaTurmas
                ' keeps the rows that earlier sources had already added.
                response = False
                message = ex.ToString
            End Try

            Return New responseTurmas(response, message, ListaTurmas)
        End Function

        ''' <summary>
        ''' Appends regular classes to L instead of returning them. Lookup arguments that are
        ''' Nothing are loaded here, so the method also works when called outside GetTurmas.
        ''' DictProfessores has no such fallback and must be supplied.
        ''' </summary>
        Public Sub GetTurmas_Regular(ByVal L As List(Of objTurma), ByVal AnoLetivo As Integer, ByVal ExternaIDTurmaParaFiltrar As String, ByVal LAnos As List(Of GalmelioDal.DALIDENT.NomeAnoEscolar), ByVal escolasFinder As EscolasFinder, ByVal LNiveis As List(Of GalmelioDal.DALMISI.NivelEnsino), ByVal DictProfessores As Dictionary(Of Integer, String))
            If LAnos Is Nothing Then
                LAnos = (New GalmelioDal.DALIDENT.NomeAnoEscolarCollection).Load().GetList()
            End If
            If LNiveis Is Nothing Then
                LNiveis = (New GalmelioDal.DALMISI.NivelEnsinoCollection).Load().GetList()
            End If
            If escolasFinder Is Nothing Then
                escolasFinder = New EscolasFinder()
            End If

            Dim strSql As String
            strSql = "SELECT " & Turma.Pk_TurmaColumn.QualifiedName & ", " & Turma.Fk_AnoColumn.QualifiedName & ", " & Turma.DesignacaoColumn.QualifiedName & ", " & _
                  Turma.Fk_EscolaColumn.QualifiedName & ", " & Turma.Fk_ProfessorDirectorTurmaColumn.QualifiedName & " "
            strSql &= "FROM " & Tables.Turma & " "
            strSql &= "WHERE (" & Turma.AnoLectivoColumn.QualifiedName & " = @AnoLetivo ) "

            ' When a filter is given but has another source's prefix, "= -1" forces an empty
            ' result instead of dropping the filter.
            If ExternaIDTurmaParaFiltrar <> "" Then
                If ExternaIDTurmaParaFiltrar.StartsWith(PrefixoRegular) Then
                    strSql &= "AND (" & Turma.Pk_TurmaColumn.QualifiedName & " = @idTurma) "
                Else
                    strSql &= "AND (" & Turma.Pk_TurmaColumn.QualifiedName & " = -1) "
                End If
            End If

            strSql &= "ORDER BY " & Turma.Fk_AnoColumn.QualifiedName & ", " & Turma.DesignacaoColumn.QualifiedName & " "

            Dim dt As DataTable
            ' @idTurma is always bound and is 0 when the SQL does not use it. The ID is parsed
            ' with Replace and CInt, so "REG_15" becomes 15. A non-numeric remainder throws, and
            ' GetTurmas catches it.
            dt = SQL.Q(BdItem.EnsinoBasico_Regular, strSql,
                       SQL.Parameter("AnoLetivo", AnoLetivo),
                       SQL.Parameter("idTurma", If(ExternaIDTurmaParaFiltrar <> "" AndAlso ExternaIDTurmaParaFiltrar.StartsWith(PrefixoRegular), CInt(Replace(ExternaIDTurmaParaFiltrar, PrefixoRegular, "")), 0)))

            For Each row As DataRow In dt.Rows
                ' Row.Try supplies the given default, 0 or "", in place of a missing or null
                ' column, so these locals are never Nothing.
                Dim idTurma As Integer = row.Try("PK_Turma", 0)
                Dim idAno As Integer = row.Try("FK_Ano", 0)
                Dim designacao As String = row.Try("Designacao", "")
                Dim idEscola As Integer = row.Try("FK_Escola", 0)
                Dim _idProfessor As Integer = row.Try("Fk_ProfessorDirectorTurma", 0)

                Dim anoEscolar = LAnos.FirstOrDefault(Function(x) x.Pk_NomeAnoEscolar = idAno)
                Dim anoEscolarStr As String = ""
                Dim nivelEnsinoStr As String = ""
                If anoEscolar IsNot Nothing Then
                    ' REGULAR
                    If (anoEscolar.Fk_NivelEnsino > 5) Then
                        anoEscolarStr = anoEscolar.NomeAbreviadoParaTurma
                    Else
                        anoEscolarStr = anoEscolar.Designacao
                    End If

                    ' NIVEL
                    Dim nivelEnsino = LNiveis.FirstOrDefault(Function(x) x.Pk_NivelEnsino = anoEscolar.Fk_NivelEnsino)
                    If nivelEnsino IsNot Nothing Then
                        nivelEnsinoStr = nivelEnsino.Designacao
                    End If
                End If

                ' The school's MISI code, name and abbreviation all come from this finder lookup
                ' by FK_Escola.
                Dim escola = escolasFinder.GetEscola(idEscola)

                Dim ProfessorNif As String = ""
                ' Ids of 0 or less skip the lookup and leave the NIF empty. A lookup result is
                ' cached even when it is empty, so the same id is never fetched twice.
                If _idProfessor > 0 Then
                    If Not DictProfessores.ContainsKey(_idProfessor) Then
                        Dim profNif = TalroZo.EnsinoBasico.ProfessorServiceNovoLayout.GetNifProfessor(_idProfessor)
                        DictProfessores.Add(_idProfessor, profNif)
                    End If

                    ProfessorNif = DictProfessores(_idProfessor)
                End If

                ' The ID is rebuilt as prefix plus primary key, for example "REG_37". This is the
                ' exact form the filter parsing above expects back from callers.
                Dim externalID As String = PrefixoRegular & idTurma
                L.Add(New objTurma(externalID, designacao, anoEscolarStr, "NORMAL", AnoLetivo, nivelEnsinoStr, ProfessorNif, escola.CodMisi, escola.Nome, escola.Abreviatura))
            Next
        End Sub

        ''' <summary>
        ''' Works the same way as the regular path. The school comes from Fk_EscolaAgrupamento, and
        ''' no year or level lookup lists are used.
        ''' </summary>
        Public Sub GetTurmas_Profissional(ByVal L As List(Of objTurma), ByVal AnoLetivo As Integer, ByVal ExternaIDTurmaParaFiltrar As String, ByVal escolasFinder As EscolasFinder, ByVal DictProfessores As Dictionary(Of Integer, String))
            If escolasFinder Is Nothing Then
                escolasFinder = New EscolasFinder()
            End If

            Dim strSql As String
            strSql = "SELECT " & BriteRix.DAL.Turma.Pk_TurmaColumn.QualifiedName & ", " & BriteRix.DAL.Turma.Fk_AnoColumn.QualifiedName _
                  & ", " & BriteRix.DAL.Turma.DesignacaoColumn.QualifiedName _
                  & ", " & BriteRix.DAL.Turma.Fk_EscolaAgrupamentoColumn.QualifiedName & ", " & BriteRix.DAL.Turma.Fk_ProfessorDirectorTurmaColumn.QualifiedName & " "
            strSql &= "FROM " & BriteRix.DAL.Tables.Turma & " "
            strSql &= "WHERE (" & BriteRix.DAL.Turma.AnoLectivoColumn.QualifiedName & " = @AnoLetivo ) "

            If ExternaIDTurmaParaFiltrar <> "" Then
                If ExternaIDTurmaParaFiltrar.StartsWith(PrefixoProfissional) Then
                    strSql &= "AND (" & BriteRix.DAL.Turma.Pk_TurmaColumn.QualifiedName & " = @idTurma) "
                Else
                    strSql &= "AND (" & BriteRix.DAL.Turma.Pk_TurmaColumn.QualifiedName & " = -1) "
                End If
            End If

            strSql &= "ORDER BY " & BriteRix.DAL.Turma.Fk_AnoColumn.QualifiedName & ", " & BriteRix.DAL.Turma.DesignacaoColumn.QualifiedName & " "

            Dim dt As DataTable
            dt = SQL.Q(BdItem.EnsinoBasico_Profissional, strSql, SQL.Parameter("AnoLetivo", AnoLetivo),
                                                              SQL.Parameter("idTurma", If(ExternaIDTurmaParaFiltrar <> "" AndAlso ExternaIDTurmaParaFiltrar.StartsWith(PrefixoProfissional), CInt(Replace(ExternaIDTurmaParaFiltrar, PrefixoProfissional, "")), 0)))

            For Each row As DataRow In dt.Rows
                Dim idTurma As Integer = row.Try("PK_Turma", 0)
                Dim idAno As Integer = row.Try("FK_Ano", 0)
                Dim designacao As String = row.Try("Designacao", "")
                Dim idEscola As Integer = row.Try("Fk_EscolaAgrupamento", 0)
                Dim _idProfessor As Integer = row.Try("Fk_ProfessorDirectorTurma", 0)

                Dim ano As String = ""
                ' Only year ids 14, 15 and 16 map to "10", "11" and "12". Any other id leaves Ano
                ' empty.
                Select Case idAno
                    Case 14
                        ano = "10"
                    Case 15
                        ano = "11"
                    Case 16
                        ano = "12"
                End Select

                ' The level text is fixed for every row from this source.
                Dim nivelEnsinoStr As String = "Ensino Profissional"

                Dim escola = escolasFinder.GetEscola(idEscola)

                Dim ProfessorNif As String = ""
                If _idProfessor > 0 Then
                    If Not DictProfessores.ContainsKey(_idProfessor) Then
                        Dim profNif = TalroZo.EnsinoBasico.ProfessorServiceNovoLayout.GetNifProfessor(_idProfessor)
                        DictProfessores.Add(_idProfessor, profNif)
                    End If

                    ProfessorNif = DictProfessores(_idProfessor)
                End If

                Dim externalID As String = PrefixoProfissional & idTurma
                L.Add(New objTurma(externalID, designacao, ano, "PROFISSIONAL", AnoLetivo, nivelEnsinoStr, ProfessorNif, escola.CodMisi, escola.Nome, escola.Abreviatura))
            Next
        End Sub

        ''' <summary>
        ''' Every recurrent class is assigned the single establishment record with id 1, so no
        ''' school finder is needed here.
        ''' </summary>
        Public Sub GetTurmas_Recorrente(ByVal L As List(Of objTurma), ByVal AnoLetivo As Integer, ByVal ExternaIDTurmaParaFiltrar As String, ByVal DictProfessores As Dictionary(Of Integer, String))
            Dim codEStabRecorrente As String = ""
            Dim NomeEStabRecorrente As String = ""

            ' When record 1 does not exist, the code stays empty. The CInt conversion in the row
            ' loop then throws on the first row, and GetTurmas's catch ends the whole call.
            Dim EStab As New GalmelioRecorrenteDAL.DAL.Escola(1)
            If Not EStab.IsNew Then
                codEStabRecorrente = EStab.CodigoEscola
                NomeEStabRecorrente = EStab.NomeImpressao
            End If

            Dim strSql As String
            strSql = "SELECT " & GalmelioRecorrenteDAL.DAL.Turma.Pk_TurmaColumn.QualifiedName & ", " & GalmelioRecorrenteDAL.DAL.Turma.Fk_AnoColumn.QualifiedName _
                  & ", " & GalmelioRecorrenteDAL.DAL.Turma.DesignacaoColumn.QualifiedName & ", " & BriteRix.DAL.Turma.Fk_ProfessorDirectorTurmaColumn.QualifiedName & " "
            strSql &= "FROM " & GalmelioRecorrenteDAL.DAL.Tables.Turma & " "
            strSql &= "WHERE (" & GalmelioRecorrenteDAL.DAL.Turma.AnoLectivoColumn.QualifiedName & " = @AnoLetivo ) "

            If ExternaIDTurmaParaFiltrar <> "" Then
                If ExternaIDTurmaParaFiltrar.StartsWith(PrefixoRecorrente) Then
                    strSql &= "AND (" & GalmelioRecorrenteDAL.DAL.Turma.Pk_TurmaColumn.QualifiedName & " = @idTurma) "
                Else
                    strSql &= "AND (" & GalmelioRecorrenteDAL.DAL.Turma.Pk_TurmaColumn.QualifiedName & " = -1) "
                End If
            End If

            strSql &= "ORDER BY " & GalmelioRecorrenteDAL.DAL.Turma.Fk_AnoColumn.QualifiedName & ", " & GalmelioRecorrenteDAL.DAL.Turma.DesignacaoColumn.QualifiedName & " "

            Dim dt As DataTable
            dt = SQL.Q(BdItem.EnsinoBasico_Recorrente, strSql, SQL.Parameter("AnoLetivo", AnoLetivo),
                                                            SQL.Parameter("idTurma", If(ExternaIDTurmaParaFiltrar <> "" AndAlso ExternaIDTurmaParaFiltrar.StartsWith(PrefixoRecorrente), CInt(Replace(ExternaIDTurmaParaFiltrar, PrefixoRecorrente, "")), 0)))

            ' No school column is read from these rows. Establishment data comes only from record
            ' 1 above.
            For Each row As DataRow In dt.Rows
                Dim idTurma As Integer = row.Try("PK_Turma", 0)
                Dim idAno As Integer = row.Try("FK_Ano", 0)
                Dim designacao As String = row.Try("Designacao", "")
                Dim _idProfessor As Integer = row.Try("Fk_ProfessorDirectorTurma", 0)

                Dim ano As String = ""
                Select Case idAno
                    Case 14
                        ano = "10"
                    Case 15
                        ano = "11"
                    Case 16
                        ano = "12"
                End Select

                Dim nivelEnsinoStr As String = "Ensino Recorrente"

                Dim ProfessorNif As String = ""
                If _idProfessor > 0 Then
                    If Not DictProfessores.ContainsKey(_idProfessor) Then
                        Dim profNif = TalroZo.EnsinoBasico.ProfessorServiceNovoLayout.GetNifProfessor(_idProfessor)
                        DictProfessores.Add(_idProfessor, profNif)
                    End If

                    ProfessorNif = DictProfessores(_idProfessor)
                End If

                Dim externalID As String = PrefixoRecorrente & idTurma
                ' Estabelecimento is the numeric value of the establishment code. NomeImpressao is
                ' used as both the name and the abbreviation.
                L.Add(New objTurma(externalID, designacao, ano, "RECORRENTE", AnoLetivo, nivelEnsinoStr, ProfessorNif, CInt(codEStabRecorrente), NomeEStabRecorrente, NomeEStabRecorrente))
            Next
        End Sub


        ''' <summary>
        ''' Unlike the other sources, this query does not filter on AnoLetivo. The rows come from
        ''' the WHERE text returned by Helpers.GetFiltroIntervaloTurmaEFA, with the two date
        ''' parameters bound below. AnoLetivo is only stamped onto each output row.
        ''' </summary>
        Public Sub GetTurmas_EFA(ByVal L As List(Of objTurma), ByVal AnoLetivo As Integer, ByVal ExternaIDTurmaParaFiltrar As String, ByVal escolasFinder As EscolasFinder,
                                 ByVal DictProfessores As Dictionary(Of Integer, String), ByVal DataInicioAnoLet As Date, ByVal DataFimAnoLetivo As Date)

            Dim UtilSrv As New TalroZo.GLOBAL_.UtilService

            If escolasFinder Is Nothing Then
                escolasFinder = New EscolasFinder()
            End If

            ' The inner join keeps only classes whose IdTipologia matches a course row. A class
            ' without a matching course is dropped.
            Dim strSql As String = "SELECT T.Id, T.Designacao, T.IdDocenteMediador, T.NomeReferencial, T.IdEscola"
            strSql &= " FROM EFA_Turma T INNER JOIN "
            strSql &= GalmelioDal.DALEducacaoFormacaoAdultos.Tables.Curso & " ON T.IdTipologia = " & GalmelioDal.DALEducacaoFormacaoAdultos.Curso.Pk_CursoColumn.QualifiedName & " "

            strSql &= "WHERE " & Helpers.GetFiltroIntervaloTurmaEFA()
            If ExternaIDTurmaParaFiltrar <> "" Then
                If ExternaIDTurmaParaFiltrar.StartsWith(PrefixoEFA) Then
                    strSql &= "AND (T.Id = @idTurma) "
                Else
                    strSql &= "AND (T.Id = -1) "
                End If
            End If


            Dim dt As DataTable
            ' DataInicioAnoLetivo and DataFimAnoLetivo are passed as dates without a time part.
            ' @idTurma is parsed from the EFA prefix in the same way as in the other sources.
            dt = SQL.Q(BdItem.EnsinoBasico_EduFormAdultos, strSql, SQL.Parameter("DataInicioAnoLetivo", DataInicioAnoLet.Date), SQL.Parameter("DataFimAnoLetivo", DataFimAnoLetivo.Date),
                                                                 SQL.Parameter("idTurma", If(ExternaIDTurmaParaFiltrar <> "" AndAlso ExternaIDTurmaParaFiltrar.StartsWith(PrefixoEFA), CInt(Replace(ExternaIDTurmaParaFiltrar, PrefixoEFA, "")), 0)))

            ' There is no ORDER BY, so rows keep the order the database returns.
            For Each row As DataRow In dt.Rows
                Dim idTurma As Integer = row.Try("Id", 0)

                Dim designacao As String = row.Try("Designacao", "")
                ' For this source, the mediator id is used in place of a class director to fill
                ' DiretorTurma.
                Dim _idProfessor As Integer = row.Try("IdDocenteMediador", 0)
                Dim idEscola As Integer = row.Try("IdEscola", 0)

                Dim nivelEnsinoStr As String = "Educacao Formacao Adultos"

                Dim ProfessorNif As String = ""
                If _idProfessor > 0 Then
                    If Not DictProfessores.ContainsKey(_idProfessor) Then
                        Dim profNif = TalroZo.EnsinoBasico.ProfessorServiceNovoLayout.GetNifProfessor(_idProfessor)
                        DictProfessores.Add(_idProfessor, profNif)
                    End If

                    ProfessorNif = DictProfessores(_idProfessor)
                End If

                Dim externalID As String = PrefixoEFA & idTurma

                Dim escola = escolasFinder.GetEscola(idEscola)

                ' Ano and Regime are both the fixed text "EFA", since no year column is read.
                L.Add(New objTurma(externalID, designacao, "EFA", "EFA", AnoLetivo, nivelEnsinoStr, ProfessorNif, escola.CodMisi, escola.Nome, escola.Abreviatura))
            Next
        End Sub


        ''' <summary>
        ''' Produces the same prefix-plus-id format as the per-source methods, keyed by application.
        ''' Example: AppItem.EnsinoProfissional with 8 gives "PROF_8". Any other AppItem returns the
        ''' bare number as text, which none of the source filters will match.
        ''' </summary>
        Friend Shared Function BuildExternalID(ByVal app As AppItem, ByVal idTurma As Integer)
            Select Case app
                Case AppItem.EnsinoBasico
                    Return PrefixoRegular & idTurma
                Case AppItem.EnsinoProfissional
                    Return PrefixoProfissional & idTurma
                Case AppItem.EnsinoRecorrente
                    Return PrefixoRecorrente & idTurma
                Case AppItem.EduFamAdultos
                    Return PrefixoEFA & idTurma
            End Select

            Return CStr(idTurma)
        End Function
    End Class

    ''' <summary>
    ''' One output row per class. Ciclo holds the level text, DiretorTurma holds the professor's NIF
    ''' (or is empty), and Estabelecimento holds the school's MISI code, or the establishment code
    ''' for recurrent classes.
    ''' </summary>
    Public Class objTurma
        Public Property ExternalID As String
        Public Property Nome As String
        Public Property Ano As String
        Public Property Regime As String
        Public Property AnoLetivo As Integer
        Public Property Ciclo As String
        Public Property DiretorTurma As String
        Public Property Estabelecimento As Integer
        Public Property NomeEstabelecimento As String
        Public Property AbrevEstabelecimento As String
        Public Sub New(ByVal ExternalID As String, ByVal Nome As String, ByVal Ano As String, ByVal Regime As String, ByVal AnoLetivo As Integer, ByVal Ciclo As String, ByVal DiretorTurma As String, ByVal Estabelecimento As Integer, ByVal nomeEstabelecimento As String, ByVal abreviaturaEstabelecimento As String)
            Me.ExternalID = ExternalID
            Me.Nome = Nome
            Me.Ano = Ano
            Me.Regime = Regime
            Me.AnoLetivo = AnoLetivo
            Me.Ciclo = Ciclo
            Me.DiretorTurma = DiretorTurma
            Me.Estabelecimento = Estabelecimento
            Me.NomeEstabelecimento = nomeEstabelecimento
            Me.AbrevEstabelecimento = abreviaturaEstabelecimento
        End Sub
    End Class

    ''' <summary>
    ''' Response is True only when every enabled source finished. Message is empty on success and
    ''' holds the exception text on failure. Turmas is never Nothing when built by GetTurmas, even
    ''' after a failure.
    ''' </summary>
    Public Class responseTurmas
        Public Property Response As Boolean
        Public Property Message As String
        Public Property Turmas As List(Of objTurma)
        Public Sub New(ByVal Response As Boolean, ByVal Message As String, ByVal Turmas As List(Of objTurma))
            Me.Response = Response
            Me.Message = Message
            Me.Turmas = Turmas
        End Sub
    End Class
End Namespace
