' Loads every new summary limit for a date range into an in-memory dictionary once, at
' construction. Lookups then rebuild the same composite key from eight fields and read the stored
' limit and absence-marking flag. Both construction and lookup build keys through GetKey, so any
' change to the key format must stay identical on both sides.
Imports InovarDal

Namespace GLOBAL_.MonitorizacaoSumarios
Public Class LookupLimitesSumarios

    'Chave -> IdTurma&IdDisciplina&Turno&Inicio&Termo&Professor&Tipo&ModalidadeEnsino, Valor -> Novo Limite e PodeMarcarFaltas
    Private _hash As Dictionary(Of String, Tuple(Of Date, Boolean))
    Sub New(inicioComHoras As Date, fimComHoras As Date)
        _hash = New Dictionary(Of String, Tuple(Of Date, Boolean))
        Dim lista = New EnsinoBasico.NovosLimitesParaSumarioService().GetLimites(inicioComHoras, fimComHoras, Nothing)
        ' Records that produce the same key are collapsed, and only the first one's values are
        ' kept. When PodeMarcarFaltas has no value, the flag defaults to True.
        Me._hash = lista.GroupBy(Function(x) GetKey(x.Fk_Turma, x.Fk_Disciplina, x.Turno, x.Inicio, x.Termo, x.Fk_Professor, x.Fk_Tipo, CType(x.ModalidadeEnsino, ModalidadeDeEnsino))).ToDictionary(Function(x) x.Key, Function(z) Tuple.Create(Of Date, Boolean)(z.First().NovoLimite, If(z.First().PodeMarcarFaltasHasValue, z.First().PodeMarcarFaltas, True)))
    End Sub

    Private Function GetKey(idTurma As Integer, idDisciplina As Integer, turno As Integer, inicio As Date, termo As Date, idProf As Integer, idTipo As Integer, ModalidadeEnsino As ModalidadeDeEnsino) As String
        ' Dates enter the key as Ticks, so a start or end that differs by even one tick gives a
        ' different key and no match.
        Return String.Join("#", CStr(idTurma), CStr(idDisciplina), turno, inicio.Ticks, termo.Ticks, CStr(idProf), CStr(idTipo), CStr(ModalidadeEnsino))
    End Function

    Public Function GetNovoLimite(idTurma As Integer, idDisciplina As Integer, turno As Integer, inicio As Date, termo As Date, idProf As Integer, idTipo As Integer, ByVal modalidadeEnsino As ModalidadeDeEnsino) As Tuple(Of Date, Boolean)
        Dim key As String = GetKey(idTurma, idDisciplina, turno, inicio, termo, idProf, idTipo, modalidadeEnsino)
        ' Returning Nothing means no limit exists for this exact combination of class, subject,
        ' shift, period, teacher, type and modality.
        If Not _hash.ContainsKey(key) Then
            Return Nothing
        End If
        Return _hash.Item(key)
    End Function


End Class
End Namespace
