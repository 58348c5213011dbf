' Reads a class's curricular offerings from the database and turns each one into an OfertasDaTurma
' entry that carries its subject data and its OfertaTurno IDs. It also defines the shared data
' shapes of the evaluation module. InstrumentoParaAvaliar, Periodos and Propostas all implement
' IDataOrderable, so each exposes an ID, a date, subject, domain and module IDs, and a Notas list.
' AlunoParaResultados is the student row from which Resultados inherits, and its CriaResultado
' method makes a blank result for one student.
Imports TalroZo.Aproveitamento
Imports BriteRix.DAL
Imports MilaLia.Core.Amazon
Imports MilaLia.Core.Extensions.Arrays
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data

Partial Public Class InstrumentosDeAvaliacao

    ''' <summary>
    ''' Uses two queries instead of one per offering: the first gets the offerings with their
    ''' subject and matrix data, and the second gets every OfertaTurno ID for those offerings at
    ''' once, which the loop then filters in memory.
    ''' </summary>
    Private Shared Function DaDisciplinasDaTurmasProfissional(idTurma As Integer) As List(Of OfertasDaTurma)
        Dim l = New List(Of OfertasDaTurma)
        ' A class ID of 0 returns an empty list without touching the database.
        If idTurma = 0 Then Return l


        ' Only offerings with CargaHoraria above 0 and at least one OfertaTurno row pass the inner
        ' joins. The OfertaTurno join can repeat an offering once per turno, and DISTINCT folds
        ' those repeats back into one row.
        Dim dtTurmasDisiciplinas = DB.Select(
            "DISTINCT " & Disciplina.Columns.Pk_Disciplina,
            Disciplina.Columns.Sigla,
            Disciplina.Columns.NomeExtenso,
            MatrizCurricular.Columns.Ordem,
            OfertaCurricular.Columns.Pk_OfertaCurricular,
            MatrizCurricular.Columns.Pk_MatrizCurricular,
            MatrizCurricular.Columns.Fk_ComponenteFormacao,
            MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar) _
            .From(OfertaCurricular.Schema) _
            .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
            .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
            .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
            .InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
            .Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(idTurma) _
            .And(OfertaCurricular.Columns.CargaHoraria).IsGreaterThan(0) _
            .ExecuteDataSet.Tables(0)

        ' Stopping here keeps the second query from running with an empty In list.
        If dtTurmasDisiciplinas.Rows.Count = 0 Then Return l

        ' Gets the OfertaTurno rows only for the distinct offering IDs found above, so later
        ' per-row lookups never go back to the database.
        Dim dtOfertaTurno = DB.Select(OfertaTurno.Columns.Pk_OfertaTurno,
                        OfertaTurno.Columns.Fk_OfertaCurricular) _
                        .From(OfertaTurno.Schema) _
            .Where(OfertaTurno.Columns.Fk_OfertaCurricular).In(DataTables.Distinct(dtTurmasDisiciplinas, OfertaCurricular.Columns.Pk_OfertaCurricular)) _
                        .ExecuteDataSet.Tables(0)

        For Each row As DataRow In dtTurmasDisiciplinas.Rows
            ' A missing offering ID becomes 0, and the later filter then looks for turnos whose
            ' Fk_OfertaCurricular is 0.
            Dim idOfertaCurricular = DataRows.Try(row, OfertaCurricular.Columns.Pk_OfertaCurricular, 0)
            Dim fk_GrupoDisciplinar = 0
            Dim tipoDisciplina = ""
            ' The suffix needs both a non-null component equal to 14 and a non-null
            ' Fk_GrupoOpcaoDisciplinar. The null test on the component comes first because CInt
            ' cannot convert DBNull.
            If Not row.Item(MatrizCurricular.Columns.Fk_ComponenteFormacao) Is DBNull.Value Then
                If CInt(row.Item(MatrizCurricular.Columns.Fk_ComponenteFormacao)) = 14 And Not row.Item(MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar) Is DBNull.Value Then
                    tipoDisciplina = "F. Técnica"
                End If
            End If
            ' A null NomeExtenso becomes "n/a". With the suffix condition met, the name becomes
            ' "n/a - F. Técnica".
            Dim nome = DataRows.Try(Of String)(row, Disciplina.Columns.NomeExtenso, "n/a")
            ' For example, "Matemática" becomes "Matemática - F. Técnica". When there is no
            ' suffix, the name stays as read.
            If tipoDisciplina <> "" Then nome = nome & " - " & tipoDisciplina
            ' Null columns become 0, or "n/a" for Sigla. Every entry built here is marked as
            ' coming from the Profissional application.
            Dim d = New OfertasDaTurma With {.Abreviatura = DataRows.Try(Of String)(row, Disciplina.Columns.Sigla, "n/a"),
                                            .Disciplina = nome,
                                            .IDGrupoOpcaoDisciplinar = DataRows.Try(row, MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, 0),
                                            .IDDisciplina = DataRows.Try(row, Disciplina.Columns.Pk_Disciplina, 0),
                                            .Ordem = DataRows.Try(row, MatrizCurricular.Columns.Ordem, 0),
                                            .IDMatrizCurricular = DataRows.Try(row, MatrizCurricular.Columns.Pk_MatrizCurricular, 0),
                                            .IdOfertaCurricular = DataRows.Try(row, OfertaCurricular.Columns.Pk_OfertaCurricular, 0),
                                            .AplicacaoOrigem = MilaLia.Core.Shared.AppItem.Profissional}

            ' Builds a DataTable filter such as "Fk_OfertaCurricular = 57" from the integer ID.
            ' Distinct then drops repeated Pk_OfertaTurno values before they are stored as an
            ' array.
            Dim selec = dtOfertaTurno.Select(OfertaTurno.Columns.Fk_OfertaCurricular & " = " & idOfertaCurricular)
            d.IDsOfertaTurno = DataTables.Distinct(selec, OfertaTurno.Columns.Pk_OfertaTurno).ToArray
            l.Add(d)

        Next

        Return l

    End Function

    ''' <summary>
    ''' Copies only Descricao, Mencao and Positiva. Nota, the IDs and the student fields of the
    ''' result are not carried into the Nota.
    ''' </summary>
    Private Shared Function CriaObjectoNotaParaBaseDados(r As Resultados) As Nota
        Return New Nota() With {.Descricao = r.Descricao, .Mencao = r.Mencao, .Positiva = r.Positiva}
    End Function

    ''' <summary>
    ''' Returns True only for 1, 6 or 8, and False for any other ID, including 0.
    ''' </summary>
    Friend Shared Function SituacaoDisciplina(sitMatriculaId As Integer) As Boolean
        Return sitMatriculaId.IsIn(New Integer() {1, 6, 8})
    End Function

    Partial Public Class InstrumentoParaAvaliar
        Implements IDataOrderable

        Public Property ID As Integer Implements IDataOrderable.ID
        Public Property Data As DateTime Implements IDataOrderable.Data
        Public Property IDTipoAvaliacao As Integer
        Public Property IDProfessor As Integer
        Public Property IDTurma As Integer
        Public Property IDDisciplina As Integer Implements IDataOrderable.IDDisciplina
        Public Property IDGrupoOpcaoDisciplinar As Integer
        Public Property IDTipoDisciplina As Integer
        Public Property Observacoes As String
        Public Property Peso As Double
        Public Property Modelo As ModelosDeInstrumentosDeAvaliacao.Instrumento
        Public Property IDDominio As Integer Implements IDataOrderable.IDDominio
        ''' <summary>
        ''' Starts as an empty list, so results can be added without a null check.
        ''' </summary>
        Public Property Notas As New List(Of Resultados) Implements IDataOrderable.Notas
        Public Property PublicarObs As Boolean
        ''' <summary>
        ''' Defaults to Inovar and a module ID of 0 unless the creator sets other values.
        ''' </summary>
        Public Property AplicacaoOrigem As MilaLia.Core.Shared.AppItem = MilaLia.Core.Shared.AppItem.Inovar
        Public Property IDModulo As Integer = 0 Implements IDataOrderable.IDModulo
        Public Property IDAno As Integer
    End Class

    Partial Public Class Periodos
        Implements IDataOrderable
        Public Property Modelo As ModelosDeInstrumentosDeAvaliacao.Instrumento
        Public Property Data As DateTime Implements IDataOrderable.Data
        ''' <summary>
        ''' Like InstrumentoParaAvaliar, Periodos begins with an empty Notas list and module 0.
        ''' </summary>
        Public Property Notas As New List(Of Resultados) Implements IDataOrderable.Notas
        Public Property IDDominio As Integer Implements IDataOrderable.IDDominio
        Public Property IDDisciplina As Integer Implements IDataOrderable.IDDisciplina
        Public Property IDModulo As Integer = 0 Implements IDataOrderable.IDModulo
        Public Property ID As Integer Implements IDataOrderable.ID
    End Class

    Partial Public Class Propostas
        Implements IDataOrderable
        Public Property Data As DateTime Implements IDataOrderable.Data
        Public Property Modelo As ModelosDeInstrumentosDeAvaliacao.Instrumento
        ''' <summary>
        ''' Unlike the other two classes, no list is created here, so Notas stays Nothing until it
        ''' is assigned.
        ''' </summary>
        Public Property Notas As List(Of Resultados) Implements IDataOrderable.Notas
        Public Property IDDominio As Integer Implements IDataOrderable.IDDominio
        Public Property IDDisciplina As Integer Implements IDataOrderable.IDDisciplina
        Public Property IDModulo As Integer = 0 Implements IDataOrderable.IDModulo
        Public Property ID As Integer Implements IDataOrderable.ID
    End Class

    Partial Public Class AlunoParaResultados
        Public Property IDAluno As Integer
        Public Property Nome As String
        Public Property Processo As Integer
        Public Property Numero As Integer
        Public Property DataSituacao As DateTime
        Public Property Situacao As String
        Public Property Ordem As Integer
        Public Property TemAvaliacaoAoMomento As Boolean
        Public Property AvaliacaoAoMomento As String


        ''' <summary>
        ''' Data-contract serialization leaves this value out. CriaResultado still copies it, so it
        ''' only lasts as long as the object stays in memory.
        ''' </summary>
        <System.Runtime.Serialization.IgnoreDataMember()>
        Public Property IdAnoAluno As Integer

        ''' <summary>
        ''' Copies the student's identity, order, situation and current-evaluation fields. The
        ''' evaluation fields are reset: both IDs and both base-100 bounds are 0, the text fields
        ''' are empty strings, and Positiva is False.
        ''' </summary>
        Public Function CriaResultado() As Resultados
            Return New Resultados() With {.IDAluno = Me.IDAluno,
                                          .Ordem = Me.Ordem,
                                          .Nome = Me.Nome,
                                          .Processo = Me.Processo,
                                          .Numero = Me.Numero,
                                          .Situacao = Me.Situacao,
                                          .DataSituacao = Me.DataSituacao,
                                          .ID = 0,
                                          .IDInstrumentoAvaliar = 0,
                                          .InicioIntervaloMensaoBaseCem = 0,
                                          .FimIntervaloMensaoBaseCem = 0,
                                          .Nota = "",
                                          .Mencao = "",
                                          .Descricao = "",
                                          .Positiva = False,
                                          .TemAvaliacaoAoMomento = Me.TemAvaliacaoAoMomento,
                                          .AvaliacaoAoMomento = Me.AvaliacaoAoMomento,
                                          .IdAnoAluno = Me.IdAnoAluno}

        End Function

    End Class

End Class
