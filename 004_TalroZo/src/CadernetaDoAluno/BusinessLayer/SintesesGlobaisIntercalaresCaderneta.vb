' Holds the three per-period interim global synthesis texts and a configuration id for one
' enrolment and school year. The constructor records the ids and queries for a matching row by
' enrolment and year. If a row is present, its key, configuration id and texts are loaded via
' GetDBObject; otherwise key and configuration start at 0 and the texts empty. Setters change
' memory only. Save pushes all held values through a record object, writes it if that record
' reports changes, and keeps the resulting key. GetDto exposes the current state.
Imports InovarDal.DALENSINOBASICO
Imports TalroZo.DALDTOs

Namespace CadernetaDoAluno.BusinessLayer
    Public Class SintesesGlobaisIntercalaresCaderneta
        ''' <summary>
        ''' Key of the stored row. It is 0 until one is loaded at construction or written by Save.
        ''' </summary>
        Private _idSinteseIntecalarGlobal As Integer
        Private _idAluno As Integer
        Private _idMatricula As Integer
        Private _anoLectivo As Integer
        ''' <summary>
        ''' Value for the record's configuration foreign key. It is loaded from an existing row, set
        ''' via SetIDConfiguracoes, or 0.
        ''' </summary>
        Private _IdConfiguracoes As Integer
        Private _Sintese1Periodo As String
        Private _Sintese2Periodo As String
        Private _Sintese3Periodo As String

        ''' <summary>
        ''' The lookup uses enrolment and year but not the student id. For example, enrolment 5 in
        ''' year 7 resolves to the same row for any idAluno passed.
        ''' </summary>
        Public Sub New(ByVal idMAtricula As Integer, ByVal idAluno As Integer, ByVal anolectivo As Integer)
            _idAluno = idAluno
            _idMatricula = idMAtricula
            _anoLectivo = anolectivo
            ' The fetch runs only after the existence query has reported a match, so the record
            ' read here belongs to that enrolment and year.
            If ExistsInDataBase() Then
                Dim dbObj As SintesesGlobaisIntercalarCadernetum = GetDBObject()
                _idSinteseIntecalarGlobal = dbObj.Pk_StinteseGlobaisIntercalar
                _IdConfiguracoes = dbObj.Fk_ConfiguracoesSintesesCaderneta
                _Sintese1Periodo = dbObj.SinteseGlobalIntercalarPeriodo1
                _Sintese2Periodo = dbObj.SinteseGlobalIntercalarPeriodo2
                _Sintese3Periodo = dbObj.SinteseGlobalIntercalarPeriodo3
                _IdConfiguracoes = dbObj.Fk_ConfiguracoesSintesesCaderneta
            Else
                ' Defaults for a missing row: key 0, configuration 0 and empty texts, which Save
                ' later sends to a record built with key 0.
                _idSinteseIntecalarGlobal = 0
                _IdConfiguracoes = 0
                _Sintese1Periodo = ""
                _Sintese2Periodo = ""
                _Sintese3Periodo = ""
            End If
        End Sub


        Public Sub SetDescricaoSintese1Periodo(ByVal descricao As String)
            _Sintese1Periodo = descricao
        End Sub

        Public Sub SetDescricaoSintese2Periodo(ByVal descricao As String)
            _Sintese2Periodo = descricao
        End Sub

        Public Sub SetDescricaoSintese3Periodo(ByVal descricao As String)
            _Sintese3Periodo = descricao
        End Sub

        ''' <summary>
        ''' Updates only the in-memory configuration id. The database sees it after the next Save.
        ''' </summary>
        Public Sub SetIDConfiguracoes(ByVal idConfiguracoes As Integer)
            _IdConfiguracoes = idConfiguracoes
        End Sub

        ''' <summary>
        ''' Fields are copied onto the record for the held id. An id of 0 means no stored row
        ''' exists yet for this object.
        ''' </summary>
        Public Sub Save()
            Dim obj As New SintesesGlobaisIntercalarCadernetum(_idSinteseIntecalarGlobal)
            obj.Fk_Aluno = _idAluno
            obj.Fk_Matricula = _idMatricula
            obj.AnoLectivo = _anoLectivo
            obj.Fk_ConfiguracoesSintesesCaderneta = _IdConfiguracoes
            obj.SinteseGlobalIntercalarPeriodo1 = _Sintese1Periodo
            obj.SinteseGlobalIntercalarPeriodo2 = _Sintese2Periodo
            obj.SinteseGlobalIntercalarPeriodo3 = _Sintese3Periodo
            obj.AnoLectivo = _anoLectivo
            ' Only a record with changed values is written. The key is copied back afterwards so
            ' subsequent Save and GetDto calls carry the stored row's key.
            If obj.IsDirty Then
                obj.Save()
                _idSinteseIntecalarGlobal = obj.Pk_StinteseGlobaisIntercalar
            End If
        End Sub

        Private Function ExistsInDataBase() As Boolean
            ' The query matches on enrolment and year. ExecuteScalar returns the first value
            ' converted to Boolean, and the constructor takes True as meaning a row is there.
            Dim result As Boolean = DB.Select().From(SintesesGlobaisIntercalarCadernetum.Schema) _
                                                .Where(SintesesGlobaisIntercalarCadernetum.Columns.Fk_Matricula) _
                                                .IsEqualTo(_idMatricula) _
                                                .And(SintesesGlobaisIntercalarCadernetum.Columns.AnoLectivo) _
                                                .IsEqualTo(_anoLectivo) _
                                                .ExecuteScalar(Of Boolean)()
            Return result
        End Function

        Private Function GetDBObject() As SintesesGlobaisIntercalarCadernetum
            ' Uses the same filter as ExistsInDataBase. ExecuteSingle maps the matching row onto
            ' the record type for the constructor to copy from.
            Dim obj As SintesesGlobaisIntercalarCadernetum = DB.Select().From(SintesesGlobaisIntercalarCadernetum.Schema) _
                                                                         .Where(
                                                                             SintesesGlobaisIntercalarCadernetum.Columns.Fk_Matricula) _
                                                                         .IsEqualTo(
                                                                             _idMatricula) _
                                                                         .And(
                                                                             SintesesGlobaisIntercalarCadernetum.Columns.AnoLectivo) _
                                                                         .IsEqualTo(
                                                                             _anoLectivo) _
                                                                         .ExecuteSingle(
                                                                             Of SintesesGlobaisIntercalarCadernetum)()
            Return obj
        End Function


        ''' <summary>
        ''' Snapshot of the current values, unsaved edits included. The configuration id is passed
        ''' before the enrolment id, and the key is 0 if no row was loaded or saved.
        ''' </summary>
        Public Function GetDto() As DtoSintesesItercalarGlobal
            Dim dto As DtoSintesesItercalarGlobal = New DtoSintesesItercalarGlobal(_idSinteseIntecalarGlobal, _idAluno,
                                                                                   _IdConfiguracoes, _idMatricula,
                                                                                   _anoLectivo, _Sintese1Periodo,
                                                                                   _Sintese2Periodo, _Sintese3Periodo)
            Return dto
        End Function
    End Class
End Namespace
