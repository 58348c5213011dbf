' Reads and writes the extra-data string kept on an EFA Turma record. Clone hands off to
' DeepClone, which reads the source record's raw string through GetDadosExtraRaw and writes it
' unchanged onto the target with SaveDadosExtraRaw. SaveToBD instead serializes a key/value
' dictionary to JSON, replacing the stored value. Reads go through EFAFactory, while each write
' opens its own connection, loads the Turma by id and saves it.
Imports MilaLia.Core.Shared
Imports InovarDal
Imports InovarDal.DataAcessFactorys
Imports InovarDal.EFAOrmModel
Imports ServiceStack.OrmLite
Imports ServiceStack.Text
Imports ServiceStack
Imports System.Data

Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections

Namespace EducacaoFormacaoAdultos

    Public Class DadosExtraTurmaEFAService
        Inherits IDadosExtraTurmaService

        Public Overrides ReadOnly Property AppItem() As AppItem
            Get
                Return AppItem.EFA
            End Get
        End Property

        Public Overrides Sub Clone(fromTurmaId As Integer, toTurmaId As Integer, user As String, ip As String)
            ' Clone and DeepClone behave the same, so both copy the stored string as is.
            DeepClone(fromTurmaId, toTurmaId, user, ip)
        End Sub

        Public Overrides Sub DeepClone(fromTurmaId As Integer, toTurmaId As Integer, user As String, ip As String)
            Dim value = GetDadosExtraRaw(fromTurmaId)
            ' An id of 0, a missing record or a blank value all arrive here as empty, so the
            ' target keeps whatever it already holds.
            If (String.IsNullOrWhiteSpace(value)) Then Exit Sub
            SaveDadosExtraRaw(toTurmaId, value)
        End Sub

        Public Overrides Function GetDadosExtraRaw(idTurma As Integer) As String
            ' Id 0 skips the lookup, and a missing record or a null field also gives "", so
            ' callers never receive Nothing.
            If (idTurma = 0) Then Return ""
            Dim obj = EFAFactory.GetTurmaById(idTurma)
            If (obj Is Nothing) Then Return ""
            Return If(obj.DadosExtra, "")
        End Function

        ''' <summary>
        ''' The extra data of each class given, by id; ids with no class are left out.
        ''' </summary>
        Public Overrides Function GetDadosExtraRaw(idsTurmas As IEnumerable(Of Integer)) As Dictionary(Of Integer, String)
            Dim data As New Dictionary(Of Integer, String)
            If Not idsTurmas.HasItems() Then Return data
            ' Distinct means each id is looked up once: for ids {3, 3, 7} where 7 has no record,
            ' the result is {3: value}.
            For Each idTurma In idsTurmas.Distinct()
                Dim obj = EFAFactory.GetTurmaById(idTurma)
                If obj IsNot Nothing Then data(idTurma) = If(obj.DadosExtra, "")
            Next
            Return data
        End Function

        Protected Overrides Function GetKey(t As Type) As String
            ' The map is rebuilt on every call and holds one entry, so any other type falls back
            ' to "" through Try.
            Dim keys = New Dictionary(Of Type, String)
            keys.Add(GetType(ConfigTurmaEFASumario), IDadosExtraTurmaService.Key.SUMARIOS.GetDescription())
            Return keys.Try(t, "")
        End Function

        Protected Overrides Sub SaveToBD(idTurma As Integer, dic As Dictionary(Of String, String), user As String, ip As String)
            If (idTurma = 0) Then Exit Sub
            Using db As IDbConnection = EFADataConnection.DBFactory.OpenDbConnection()
                ' FirstOrDefault gives Nothing when no row has this id, and then nothing is saved.
                Dim obj = db.SelectParam(Of Turma)(Function(x) x.Id = idTurma).FirstOrDefault
                If (obj Is Nothing) Then Exit Sub
                ' The whole field is overwritten with the dictionary's JSON, so keys missing from
                ' dic are not kept.
                obj.DadosExtra = dic.ToJson()
                db.Save(obj)
            End Using
        End Sub

        Private Sub SaveDadosExtraRaw(idTurma As Integer, dadosExtra As String)
            Using db As IDbConnection = EFADataConnection.DBFactory.OpenDbConnection()
                Dim obj = db.SelectParam(Of Turma)(Function(x) x.Id = idTurma).FirstOrDefault
                If (obj Is Nothing) Then Exit Sub
                ' The string is stored without serialization, so a cloned value stays identical to
                ' the source.
                obj.DadosExtra = dadosExtra
                db.Save(obj)
            End Using
        End Sub

    End Class

    Public Class ConfigTurmaGrelhaHoraria
        ''' <summary>
        ''' The list starts empty rather than Nothing.
        ''' </summary>
        Public Property Grelha As New List(Of RegistoHorario)
    End Class

    Public Class RegistoHorario
        Public Property Ordem As Integer
        Public Property Inicio As String
        Public Property Fim As String
    End Class

End Namespace
