' Holds the three per-period final global synthesis texts and a configuration id for one enrolment
' and school year. The constructor stores the ids and checks for an existing row by enrolment and
' year. If one exists, its key, texts and configuration id are loaded through GetDBObject;
' otherwise the object starts with key 0, configuration 0 and empty texts. The setters edit only
' memory, Save writes the held values through a record object when that record reports changes,
' and GetDto returns the current state as a transfer object.
Imports InovarDal.DALENSINOBASICO
Imports TalroZo.DALDTOs

Namespace CadernetaDoAluno.BusinessLayer
    Public Class SintesesGlobaisFinaisCaderneta
        ''' <summary>
        ''' Key of the stored row. It is 0 when none was found at construction and stays so until
        ''' Save persists one.
        ''' </summary>
        Private _idSinteseFinalGlobal As Integer
        Private _idAluno As Integer
        Private _idMatricula As Integer
        Private _anoLectivo As Integer
        ''' <summary>
        ''' Configuration id written to the record's configuration foreign key. It is loaded from an
        ''' existing row or set through SetIDConfiguracoes, and is 0 otherwise.
        ''' </summary>
        Private _IdConfiguracoes As Integer

        Private _Sintese1Periodo As String
        Private _Sintese2Periodo As String
        Private _Sintese3Periodo As String

        ''' <summary>
        ''' No subject id is taken. A row is identified by enrolment and year only, so enrolment 5
        ''' in year 7 maps to one global entry, and idAluno is not used to find it.
        ''' </summary>
        Public Sub New(ByVal idMAtricula As Integer, ByVal idAluno As Integer, ByVal anoLectivo As Integer)
            _idAluno = idAluno
            _idMatricula = idMAtricula
            _anoLectivo = anoLectivo

            ' The row is fetched only after the existence query reports it, so GetDBObject always
            ' runs against a matching row.
            If ExistsInDataBase() Then
                Dim dbObj As SintesesGlobaisFinalCadernetum = GetDBObject()
                _idSinteseFinalGlobal = dbObj.Pk_StinteseGlobaisFinal
                _Sintese1Periodo = dbObj.SinteseGlobalFinalPeriodo1
                _Sintese2Periodo = dbObj.SinteseGlobalFinalPeriodo2
                _Sintese3Periodo = dbObj.SinteseGlobalFinalPeriodo3
                _IdConfiguracoes = dbObj.Fk_ConfiguracoesSintesesCaderneta
            Else
                ' Key 0 marks that no stored row was loaded. The texts start as empty strings.
                _idSinteseFinalGlobal = 0
                _IdConfiguracoes = 0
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
        ''' Replaces the configuration id held in memory. Like the text setters, it is persisted
        ''' only by a later Save.
        ''' </summary>
        Public Sub SetIDConfiguracoes(ByVal idConfiguracoes As Integer)
            _IdConfiguracoes = idConfiguracoes
        End Sub

        ''' <summary>
        ''' Every held value, including the configuration id, is copied onto a record built from the
        ''' held key. The record is then saved only if it reports changes.
        ''' </summary>
        Public Sub Save()
            Dim obj As New SintesesGlobaisFinalCadernetum(_idSinteseFinalGlobal)
            obj.Fk_Aluno = _idAluno
            obj.Fk_Matricula = _idMatricula
            obj.AnoLectivo = _anoLectivo
            obj.Fk_ConfiguracoesSintesesCaderneta = _IdConfiguracoes
            obj.SinteseGlobalFinalPeriodo1 = _Sintese1Periodo
            obj.SinteseGlobalFinalPeriodo2 = _Sintese2Periodo
            obj.SinteseGlobalFinalPeriodo3 = _Sintese3Periodo
            If obj.IsDirty Then
                obj.Save()
                ' Reading the key back lets later Saves and GetDto use the stored row's key
                ' instead of 0.
                _idSinteseFinalGlobal = obj.Pk_StinteseGlobaisFinal
            End If
        End Sub

        Private Function ExistsInDataBase() As Boolean
            ' The filter is enrolment plus year. ExecuteScalar converts the first value returned
            ' to Boolean, and the constructor treats True as meaning a row exists.
            Dim result As Boolean = DB.Select().From(SintesesGlobaisFinalCadernetum.Schema) _
                                                .Where(SintesesGlobaisFinalCadernetum.Columns.Fk_Matricula).IsEqualTo(
                                                    _idMatricula) _
                                                .And(SintesesGlobaisFinalCadernetum.Columns.AnoLectivo).IsEqualTo(
                                                    _anoLectivo) _
                                                .ExecuteScalar(Of Boolean)()
            Return result
        End Function

        Private Function GetDBObject() As SintesesGlobaisFinalCadernetum
            ' Uses the same enrolment-and-year filter as ExistsInDataBase. ExecuteSingle maps the
            ' matching row onto the record type.
            Dim obj As SintesesGlobaisFinalCadernetum = DB.Select().From(SintesesGlobaisFinalCadernetum.Schema) _
                                                                    .Where(
                                                                        SintesesGlobaisFinalCadernetum.Columns.Fk_Matricula) _
                                                                    .IsEqualTo(
                                                                        _idMatricula) _
                                                                    .And(
                                                                        SintesesGlobaisFinalCadernetum.Columns.AnoLectivo) _
                                                                    .IsEqualTo(
                                                                        _anoLectivo) _
                                                                    .ExecuteSingle(Of SintesesGlobaisFinalCadernetum)()
            Return obj
        End Function


        ''' <summary>
        ''' Returns the in-memory state, including unsaved setter changes. Note the argument order:
        ''' the configuration id comes before the enrolment id.
        ''' </summary>
        Public Function GetDto() As DtoSintesesFinalGlobal
            Dim dto As DtoSintesesFinalGlobal = New DtoSintesesFinalGlobal(_idSinteseFinalGlobal, _idAluno,
                                                                           _IdConfiguracoes, _idMatricula, _anoLectivo,
                                                                           _Sintese1Periodo, _Sintese2Periodo,
                                                                           _Sintese3Periodo)
            Return dto
        End Function
    End Class
End Namespace
