' Holds the three per-period interim synthesis texts for one enrolment, subject and school year.
' The constructor stores the identifying ids and asks ExistsInDataBase whether a matching row is
' present. If it is, GetDBObject supplies the row's key and texts; if not, the object starts with
' key 0 and empty texts. The setters change only the in-memory texts. Save copies every held value
' onto a record object and persists it when that record reports changes, and GetDto hands out the
' current state as a transfer object.
Imports System.Data.SqlClient
Imports InovarDal.DALENSINOBASICO
Imports TalroZo.DALDTOs


Namespace CadernetaDoAluno.BusinessLayer
    Public Class SintesesDisciplinaBll
        ''' <summary>
        ''' Key of the stored row. It is 0 until a row has been loaded in the constructor or written
        ''' by Save, and Save passes it straight to the record constructor.
        ''' </summary>
        Private _idSinteseDisciplinas As Integer
        Private _idAluno As Integer
        Private _idDisciplina As Integer
        Private _idMatricula As Integer
        Private _anoLectivo As Integer

        Private _Sintese1Periodo As String
        Private _Sintese2Periodo As String
        Private _Sintese3Periodo As String


        ''' <summary>
        ''' The student id is stored but plays no part in the lookup, which matches on enrolment,
        ''' subject and year only. For example, enrolment 5, subject 3 and year 7 find the same row
        ''' whatever idAluno is passed.
        ''' </summary>
        Public Sub New(ByVal idMAtricula As Integer, ByVal idAluno As Integer, ByVal idDisciplina As Integer,
                       ByVal anoLectivo As Integer)
            _idAluno = idAluno
            _idMatricula = idMAtricula
            _idDisciplina = idDisciplina
            _anoLectivo = anoLectivo
            ' The existence check and the fetch are two separate queries that use the same filter,
            ' so GetDBObject is reached only after a matching row was reported.
            If ExistsInDataBase() Then
                Dim dbObj As SintesesDisciplinaIntercalare = GetDBObject()
                _idSinteseDisciplinas = dbObj.Pk_StinteseDisciplinaIntercalar
                _Sintese1Periodo = dbObj.SinteseDisciplinaIntercalarPeriodo1
                _Sintese2Periodo = dbObj.SinteseDisciplinaIntercalarPeriodo2
                _Sintese3Periodo = dbObj.SinteseDisciplinaIntercalarPeriodo3
            Else
                ' Key 0 is what Save hands to the record constructor when no row was loaded. The
                ' texts start as empty strings so GetDto returns text values for a new entry.
                _idSinteseDisciplinas = 0
                _Sintese1Periodo = ""
                _Sintese2Periodo = ""
                _Sintese3Periodo = ""
            End If
        End Sub



        ''' <summary>
        ''' Setters touch memory only. Nothing reaches the database until Save is called.
        ''' </summary>
        Public Sub SetDescricaoSintese1Periodo(ByVal descricao As String)
            _Sintese1Periodo = descricao
        End Sub

        Public Sub SetDescricaoSintese2Periodo(ByVal descricao As String)
            _Sintese2Periodo = descricao
        End Sub

        Public Sub SetDescricaoSintese3Periodo(ByVal descricao As String)
            _Sintese3Periodo = descricao
        End Sub

        Public Sub Save()
            Dim obj As New SintesesDisciplinaIntercalare(_idSinteseDisciplinas)

            obj.Fk_Aluno = _idAluno
            obj.Fk_Matricula = _idMatricula
            obj.AnoLectivo = _anoLectivo
            obj.Fk_Disciplina = _idDisciplina
            obj.SinteseDisciplinaIntercalarPeriodo1 = _Sintese1Periodo
            obj.SinteseDisciplinaIntercalarPeriodo2 = _Sintese2Periodo
            obj.SinteseDisciplinaIntercalarPeriodo3 = _Sintese3Periodo

            ' Only a record whose values changed is written. The key is then read back so later
            ' calls to Save and GetDto carry the stored row's key.
            If obj.IsDirty Then
                obj.Save()
                _idSinteseDisciplinas = obj.Pk_StinteseDisciplinaIntercalar
            End If
        End Sub

        Private Function ExistsInDataBase() As Boolean
            ' The query selects the matching rows, and ExecuteScalar takes the first value
            ' returned, converted to Boolean. The constructor treats True as meaning a row is
            ' present.
            Dim result As Boolean = DB.Select().From(SintesesDisciplinaIntercalare.Schema) _
                                                .Where(
                                                    SintesesDisciplinaIntercalare.Columns.Fk_Matricula).IsEqualTo(
                                                    _idMatricula) _
                                                .And(SintesesDisciplinaIntercalare.Columns.Fk_Disciplina).IsEqualTo(
                                                    _idDisciplina) _
                                                .And(SintesesDisciplinaIntercalare.Columns.AnoLectivo).IsEqualTo(
                                                    _anoLectivo) _
                                                .ExecuteScalar(Of Boolean)()
            Return result
        End Function

        Private Function GetDBObject() As SintesesDisciplinaIntercalare
            ' Uses the same three filters as ExistsInDataBase. ExecuteSingle maps the matching row
            ' onto the record type, whose key and texts the constructor then copies.
            Dim obj As SintesesDisciplinaIntercalare = DB.Select().From(SintesesDisciplinaIntercalare.Schema) _
                                                                   .Where(
                                                                       SintesesDisciplinaIntercalare.Columns.Fk_Matricula) _
                                                                   .IsEqualTo(
                                                                       _idMatricula) _
                                                                   .And(SintesesDisciplinaIntercalare.Columns.Fk_Disciplina) _
                                                                   .IsEqualTo(
                                                                       _idDisciplina) _
                                                                   .And(SintesesDisciplinaIntercalare.Columns.AnoLectivo) _
                                                                   .IsEqualTo(
                                                                       _anoLectivo) _
                                                                   .ExecuteSingle(Of SintesesDisciplinaIntercalare)()
            Return obj
        End Function

        ''' <summary>
        ''' Builds a snapshot of the current in-memory state, including setter edits not yet saved.
        ''' Its key is 0 if no row was loaded or saved.
        ''' </summary>
        Public Function GetDto() As DtoSinteseIntecalarDisciplinaCaderneta
            Dim dto As DtoSinteseIntecalarDisciplinaCaderneta = New _
                   DtoSinteseIntecalarDisciplinaCaderneta(_idSinteseDisciplinas,
                                                          _idAluno, _idDisciplina,
                                                          _idMatricula,
                                                          _anoLectivo, _Sintese1Periodo, _Sintese2Periodo,
                                                          _Sintese3Periodo)
            Return dto
        End Function
    End Class
End Namespace
