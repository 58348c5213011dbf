Imports System.Data
Imports MilaLia.Core.Extensions.Data
Imports ServiceStack.Text
Imports ServiceStack

Namespace Angola

    ''' <summary>
    ''' The first grading model (school years before 2021). Term k of a student in a subject is one
    ''' assessment whose Momento is "k": its mark CT is the NotaValor, and the components MAC and CPP,
    ''' on term 3 also CAP, CPE, CR and CF, are stored as JSON in Actividade.
    ''' </summary>
    Public Class Avaliacao
        Implements IAvaliacao

        ''' <summary>
        ''' Each component read back from the JSON passes through AvaliacaoBase's
        ''' ChangeFromDoubleToString, closed over this file's payload and result types, so
        ''' ListarAvaliacaoMatricula and GetDisciplinaAvaliar render components in one format.
        ''' </summary>
        Private Shared Function Texto(val As String) As String
            Return AvaliacaoBase(Of PorAlunoEPeriodos, ActividadeParaAvaliacao, AvaliacaoDisciplina).ChangeFromDoubleToString(val)
        End Function

        ''' <summary>
        ''' Lists one term's marks of an enrolment across the subjects of its class.
        ''' </summary>
        Public Function ListarAvaliacaoMatricula(matriculaId As Integer, periodo As Integer) As List(Of AvaliacaoDisciplina)
            ' The list gets one entry per stored record of the term, not one per subject of the
            ' class. A subject with no record for the term is left out, and two records for one
            ' subject give two entries.
            Dim toRet As New List(Of AvaliacaoDisciplina)
            ' The listing builds its API with an empty first argument, while
            ' GravarAvaliacaoMatricula builds its API from the user and ip.
            Dim api As New MilaLia.Avaliacoes.V3.API("", MilaLia.Core.[Shared].AppItem.Inovar)
            Dim matricula As New InovarDal.DALENSINOBASICO.Matricula(matriculaId)
            ' Records are matched by the enrolment's student and class, and the term is compared
            ' as text: periodo 2 keeps only records whose Momento is "2".
            For Each av In api.ListarAvaliacoesDoAlunoETurma(CStr(matricula.Fk_Aluno), CStr(matricula.Fk_Turma)).Where(Function(x) x.Momento = CStr(periodo))
                Dim parsed As ActividadeParaAvaliacao = av.Actividade.FromJson(Of ActividadeParaAvaliacao)()
                ' When the payload deserialises to Nothing, the whole record is dropped, its mark
                ' included.
                If parsed Is Nothing Then
                    Continue For
                End If
                ' CR has no place in AvaliacaoDisciplina, and CT is the raw NotaValor, not passed
                ' through Texto. CInt throws on a non-numeric Disciplina. Id keeps the stored
                ' record's id, so a list handed back to GravarAvaliacaoMatricula sends the same
                ' ids.
                toRet.Add(New AvaliacaoDisciplina With {.MAC = Texto(parsed.MAC),
                                                        .CPP = Texto(parsed.CPP),
                                                        .CAP = Texto(parsed.CAP),
                                                        .CPE = Texto(parsed.CPE),
                                                        .CF = Texto(parsed.CF),
                                                        .CT = av.NotaValor,
                                                        .DisciplinaId = CInt(av.Disciplina),
                                                        .GrupoOpcaoDisciplinarId = parsed.GrupoOpcaoDisciplinarId,
                                                        .Id = av.Id})
            Next
            Return toRet
        End Function

        ''' <summary>
        ''' Saves one term's mark for each subject of a single enrolment; each subject's Id takes the
        ''' stored record's id.
        ''' </summary>
        Public Sub GravarAvaliacaoMatricula(matriculaId As Integer, periodo As Integer, professorId As Integer, notas As List(Of AvaliacaoDisciplina), user As String, ip As String)
            Dim api As New MilaLia.Avaliacoes.V3.API(EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 255), MilaLia.Core.[Shared].AppItem.Inovar)
            Dim matricula As New InovarDal.DALENSINOBASICO.Matricula(matriculaId)
            ' The class is loaded only to stamp its AnoLectivo on each record.
            Dim turma As New InovarDal.DALENSINOBASICO.Turma(matricula.Fk_Turma)
            For Each n As AvaliacaoDisciplina In notas
                ' Terms 1 and 2 store only MAC and CPP, and CAP, CPE and CF keep the payload's
                ' empty defaults. CR is never filled here, so every term saves it as an empty
                ' string.
                Dim actividade As New ActividadeParaAvaliacao With {.GrupoOpcaoDisciplinarId = n.GrupoOpcaoDisciplinarId, .MAC = n.MAC, .CPP = n.CPP}
                If periodo = 3 Then
                    actividade.CAP = n.CAP
                    actividade.CPE = n.CPE
                    actividade.CF = n.CF
                End If
                ' CT is written to both NotaDescricao and NotaValor, Ano takes the enrolment's
                ' Fk_Nivel, and Momento is the term as text, which ListarAvaliacaoMatricula
                ' filters on.
                Dim av As New MilaLia.Avaliacoes.V3.Avaliacao With {
                    .Actividade = actividade.ToJson(),
                    .Aluno = CStr(matricula.Fk_Aluno),
                    .Ano = CStr(matricula.Fk_Nivel),
                    .AnoLectivo = turma.AnoLectivo,
                    .Disciplina = CStr(n.DisciplinaId),
                    .Id = n.Id,
                    .Momento = CStr(periodo),
                    .NotaDescricao = n.CT,
                    .NotaValor = n.CT,
                    .Professor = CStr(professorId),
                    .Turma = CStr(matricula.Fk_Turma),
                    .AplicacaoOrigem = MilaLia.Core.[Shared].AppItem.Inovar,
                    .Matricula = matricula.Pk_Matricula.ToString()}
                ' The returned id is written back into the caller's list, so saving the same list
                ' again sends the id of the record just stored.
                n.Id = api.GravarAvaliacao(av)
            Next
        End Sub

        ''' <summary>
        ''' A subject's three terms for one enrolment: each term's mark and components, and its
        ''' justified (type 4) and unjustified (type 1) absences. Any of av1 to av3 may be Nothing.
        ''' </summary>
        Public Function GetDisciplinaAvaliar(av1 As MilaLia.Avaliacoes.V3.Avaliacao, av2 As MilaLia.Avaliacoes.V3.Avaliacao, av3 As MilaLia.Avaliacoes.V3.Avaliacao, dtFaltas1 As DataTable, dtFaltas2 As DataTable, dtFaltas3 As DataTable, idMatricula As Integer, idDisciplina As Integer, idGrupo As Integer, disciplina As String, componente As String) As DisciplinaAvaliar Implements IAvaliacao.GetDisciplinaAvaliar
            Dim da As New DisciplinaAvaliar With {.DisciplinaId = idDisciplina, .GrupoId = idGrupo, .Disciplina = disciplina, .Componente = componente}
            ' The three tables are indexed by term minus one, and each needs Fk_Matricula and
            ' Fk_TipoFalta columns for the Select filters below.
            Dim faltas = {dtFaltas1, dtFaltas2, dtFaltas3}
            For periodo = 1 To 3
                Dim justificadas As DataRow() = faltas(periodo - 1).Select("Fk_Matricula = " & idMatricula & " AND Fk_TipoFalta = 4")
                Dim injustificadas As DataRow() = faltas(periodo - 1).Select("Fk_Matricula = " & idMatricula & " AND Fk_TipoFalta = 1")
                ' Only the first matching row's Faltas is read, and with no matching row the count
                ' is 0. Example: dtFaltas2 with one type-4 row for the enrolment holding Faltas 3,
                ' and no type-1 row, gives FJ2 = 3 and FI2 = 0.
                Dim fj = If(justificadas.Length > 0, justificadas(0).Try("Faltas", 0), 0)
                Dim fi = If(injustificadas.Length > 0, injustificadas(0).Try("Faltas", 0), 0)
                Select Case periodo
                    Case 1 : da.FJ1 = fj : da.FI1 = fi
                    Case 2 : da.FJ2 = fj : da.FI2 = fi
                    Case 3 : da.FJ3 = fj : da.FI3 = fi
                End Select
            Next

            ' Id and CT are set whenever the record exists, even when its payload fails to parse.
            ' Terms 1 and 2 carry only CPP and MAC.
            If av1 IsNot Nothing Then
                Dim act As ActividadeParaAvaliacao = av1.Actividade.FromJson(Of ActividadeParaAvaliacao)()
                da.AvaliacaoId1 = av1.Id
                da.CT1 = av1.NotaValor
                If act IsNot Nothing Then
                    da.CPP1 = Texto(act.CPP)
                    da.MAC1 = Texto(act.MAC)
                End If
            End If
            If av2 IsNot Nothing Then
                Dim act As ActividadeParaAvaliacao = av2.Actividade.FromJson(Of ActividadeParaAvaliacao)()
                da.AvaliacaoId2 = av2.Id
                da.CT2 = av2.NotaValor
                If act IsNot Nothing Then
                    da.CPP2 = Texto(act.CPP)
                    da.MAC2 = Texto(act.MAC)
                End If
            End If
            ' Only the third term reads the final components CAP, CPE, CR and CF.
            If av3 IsNot Nothing Then
                Dim act As ActividadeParaAvaliacao = av3.Actividade.FromJson(Of ActividadeParaAvaliacao)()
                da.AvaliacaoId3 = av3.Id
                da.CT3 = av3.NotaValor
                If act IsNot Nothing Then
                    da.CPP3 = Texto(act.CPP)
                    da.MAC3 = Texto(act.MAC)
                    da.CAP3 = Texto(act.CAP)
                    da.CPE3 = Texto(act.CPE)
                    da.CR3 = Texto(act.CR)
                    da.CF3 = Texto(act.CF)
                End If
            End If
            Return da
        End Function

        ''' <summary>
        ''' This class serves here only as the first type argument of AvaliacaoBase in Texto.
        ''' </summary>
        Public Class PorAlunoEPeriodos
            Inherits PorAlunoEPeriodosBase
        End Class

        ''' <summary>
        ''' Activity payload serialised into Avaliacao.Actividade.
        ''' </summary>
        Public Class ActividadeParaAvaliacao : Inherits ActividadeParaAvaliacaoBase
            ''' <summary>
            ''' With these empty-string defaults, components that a save does not set are empty text
            ''' rather than Nothing.
            ''' </summary>
            Public Property CPP As String = ""
            Public Property CAP As String = ""
            Public Property CPE As String = ""
            Public Property CR As String = ""
            Public Property CF As String = ""
        End Class

        ''' <summary>
        ''' One term of one subject, as ListarAvaliacaoMatricula returns it and
        ''' GravarAvaliacaoMatricula takes it. It has no CR, and CT is the term's mark as text.
        ''' </summary>
        Public Class AvaliacaoDisciplina : Inherits AvaliacaoDisciplinaBase
            Public Property CPP As String
            Public Property CAP As String
            Public Property CPE As String
            Public Property CF As String
            Public Property CT As String
        End Class

    End Class

End Namespace
