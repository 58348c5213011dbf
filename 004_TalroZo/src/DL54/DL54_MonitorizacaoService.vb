' Builds the monitoring list for a school year. It produces one DTO per DL54 process whose student
' appears in the name lookup, carrying the student's class, the categories of that process's
' decided measures and a derived state text. Processes and their category ids are read on one
' connection. Names and classes come from two bulk lookups keyed by student Id.
Imports InovarDal.IdentDataConnection.DBFactory
Imports InovarDal.OrmBaseWithStatus
Imports InovarDal.IdentDataConnection
Imports InovarDal.IdentOrmModel
Imports ServiceStack.OrmLite
Imports MilaLia.Core.Extensions.StringExt
Imports MilaLia.Core.Extensions.Collections.Lists
Imports MilaLia.Core.Extensions.Collections.Dictionaries

Namespace DL54
    Public Class DL54_MonitorizacaoService


        Public Shared Function GetRegistosMonitorizacao(anoLetivo As Integer) As List(Of DL54_DTOMonitorizacao)
            Dim l As New List(Of DL54_DTOMonitorizacao)
            Dim processosSimples As New List(Of DL54_ProcessoSimples)
            Dim idsMedidasPorProcesso As New Dictionary(Of Integer, List(Of Integer))
            Using db = OpenDbConnection()
                processosSimples = DL54_Service.GetProcessosSimples(db, anoLetivo, Nothing)

                ' The IN clause needs at least one id, so the query runs only when processes
                ' exist.
                If processosSimples.Any() Then
                    Dim idsProcessos = processosSimples.Select(Function(x) x.Id)
                    ' Returns distinct (IdProcesso, IdCategoria) pairs for decided measures only.
                    ' Lookup then groups them into a category list per process. The process ids
                    ' are inserted as comma-separated text through FormatWith.
                    Dim sql = "select IdProcesso, IdCategoria from DL54_ProcessoMedidas pm join DL54_Medida m on pm.IdMedida = m.Id where pm.Decidida='True' and IdProcesso in ({0}) group by IdProcesso, IdCategoria"
                    idsMedidasPorProcesso = db.Lookup(Of Integer, Integer)(sql.FormatWith(idsProcessos.ToCsv))
                End If

            End Using

            ' With no processes, an empty list is returned before the student lookups run.
            If Not processosSimples.Any() Then
                Return l
            End If

            Dim idsAlunos As List(Of Integer) = processosSimples.Select(Function(x) x.IdAluno).ToList()
            Dim dicProcessoEDadosAluno As Dictionary(Of Integer, Tuple(Of Integer, String)) = TalroZo.EnsinoBasico.UtilService.HashProcessosENomesAlunos(idsAlunos)
            Dim dicTurmasAlunos As Dictionary(Of Integer, DL54_TurmaAluno) = DL54_Service_PorAplicacao.GetTurmasAlunos(idsAlunos, anoLetivo)

            For Each p In processosSimples
                ' Processes whose student has no entry in the name lookup are left out of the
                ' result.
                If Not dicProcessoEDadosAluno.ContainsKey(p.IdAluno) Then
                    Continue For
                End If

                Dim dadosAluno = dicProcessoEDadosAluno(p.IdAluno)

                ' A student with no class entry gets an empty DL54_Turma rather than Nothing.
                Dim turma As New DL54_Turma
                If dicTurmasAlunos.ContainsKey(p.IdAluno) Then
                    Dim ta = dicTurmasAlunos(p.IdAluno)
                    turma = ta.DadosTurma
                End If

                ' A process with no decided measures gets an empty set, which leaves its state at
                ' Submetido.
                Dim idsCategorias As New HashSet(Of Integer)
                If idsMedidasPorProcesso.ContainsKey(p.Id) Then
                    idsCategorias = New HashSet(Of Integer)(idsMedidasPorProcesso(p.Id))
                End If

                Dim estadoProcesso = "Submetido"
                ' Examples: {Universais} gives Aceite. {Universais, Seletivas} gives Aceite when
                ' Homologacao has a value. Without Homologacao, RTPAprovadoPorEE False gives
                ' Rejeitado, while True or no value keeps Submetido.
                If idsCategorias.Any() Then
                    If idsCategorias.All(Function(x) x = DL54_Medida_Categoria.Universais.Id) Then
                        estadoProcesso = "Aceite"
                    Else
                        'Homologados?
                        If p.Homologacao.HasValue Then
                            estadoProcesso = "Aceite"
                        Else
                            If p.RTPAprovadoPorEE.HasValue Then
                                estadoProcesso = If(p.RTPAprovadoPorEE.Value, "Submetido", "Rejeitado")
                            End If
                        End If
                    End If
                End If

                Dim dto As New DL54_DTOMonitorizacao(p.Id, p.IdAluno, dadosAluno.Item1, dadosAluno.Item2, turma, idsCategorias, p.NSE, p.PIT, p.PEI, estadoProcesso)
                dto.RedutorTurma = p.RTP_ReduzTurma
                l.Add(dto)
            Next
            Return l
        End Function
    End Class
End Namespace
