' Loads, edits and saves three kinds of record-book syntheses: final texts per subject with one
' per period, one global text per domain, and a per-class-and-year configuration of which
' syntheses are active and their dates. Each class follows one cycle. The constructor checks for a
' row by its key columns, then either copies it into fields or falls back to empty defaults with
' key 0. Setter methods change only fields, and Save copies every field onto an object built from
' the held key, saving it only when dirty. The configuration class also maps a 1900-01-01 date to
' an empty string on load and to a cleared date on save.
Imports InovarDal.DALENSINOBASICO
Imports TalroZo.DALDTOs

Namespace CadernetaDoAluno.BusinessLayer

    ''' <summary>
    ''' Final synthesis texts for one subject, one per period, stored in SintesesDisciplinaFinal and
    ''' identified by enrolment, subject and school year.
    ''' </summary>
    Public Class SintesesFinalDisciplinaBll
        Private _idSinteseDisciplina As Integer
        Private _idAluno As Integer
        Private _idDisciplina As Integer
        Private _idMatricula As Integer
        Private _anoLectivo As Integer
        ''' <summary>
        ''' Set to "" when no row exists, while the setters store whatever they receive.
        ''' </summary>
        Private _Sintese1Periodo As String
        Private _Sintese2Periodo As String
        Private _Sintese3Periodo As String

        ''' <summary>
        ''' Changes only the in-memory text, which reaches the table on the next Save.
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

        ''' <summary>
        ''' The row lookup uses enrolment, subject and year only, and idAluno is written only by
        ''' Save.
        ''' </summary>
        Public Sub New(ByVal idMAtricula As Integer, ByVal idAluno As Integer, ByVal idDisciplina As Integer, ByVal anoLectivo As Integer)
            _idAluno = idAluno
            _idMatricula = idMAtricula
            _idDisciplina = idDisciplina
            _anoLectivo = anoLectivo

            If existsInDataBase() = True Then
                Dim dbObject As SintesesDisciplinaFinal = getDBObject()
                ' Holding the stored key makes Save update this row, while key 0 in the Else
                ' branch makes it insert.
                _idSinteseDisciplina = dbObject.Pk_StinteseDisciplinaFinal
                _Sintese1Periodo = dbObject.SinteseDisciplinaFinalPeriodo1
                _Sintese2Periodo = dbObject.SinteseDisciplinaFinalPeriodo2
                _Sintese3Periodo = dbObject.SinteseDisciplinaFinalPeriodo3
            Else
                _idSinteseDisciplina = 0
                _Sintese1Periodo = ""
                _Sintese2Periodo = ""
                _Sintese3Periodo = ""
            End If
        End Sub

        Public Sub Save()
            ' Every field is reassigned from memory, so the saved row reflects this object's
            ' state, including empty texts.
            Dim sinteseDisciplina As New SintesesDisciplinaFinal(_idSinteseDisciplina)
            sinteseDisciplina.Fk_Aluno = _idAluno
            sinteseDisciplina.Fk_Matricula = _idMatricula
            sinteseDisciplina.AnoLectivo = _anoLectivo
            sinteseDisciplina.Fk_Disciplina = _idDisciplina
            sinteseDisciplina.SinteseDisciplinaFinalPeriodo1 = _Sintese1Periodo
            sinteseDisciplina.SinteseDisciplinaFinalPeriodo2 = _Sintese2Periodo
            sinteseDisciplina.SinteseDisciplinaFinalPeriodo3 = _Sintese3Periodo

            ' The write happens only when something differs, and the key is read back so a second
            ' Save updates the new row.
            If sinteseDisciplina.IsDirty Then
                sinteseDisciplina.Save()
                _idSinteseDisciplina = sinteseDisciplina.Pk_StinteseDisciplinaFinal
            End If
        End Sub

        ''' <summary>
        ''' Checks for a row matching all three key columns and converts the scalar result to
        ''' Boolean.
        ''' </summary>
        Private Function existsInDataBase() As Boolean
            Dim existeSintese As Boolean = DB.Select().From(SintesesDisciplinaFinal.Schema).
                                        Where(SintesesDisciplinaFinal.Columns.Fk_Matricula).IsEqualTo(_idMatricula).
                                        And(SintesesDisciplinaFinal.Columns.Fk_Disciplina).IsEqualTo(_idDisciplina).
                                        And(SintesesDisciplinaFinal.Columns.AnoLectivo).IsEqualTo(_anoLectivo).ExecuteScalar(Of Boolean)()
            Return existeSintese
        End Function

        ''' <summary>
        ''' Called only after existsInDataBase is True, with the same three-column filter.
        ''' </summary>
        Private Function getDBObject() As SintesesDisciplinaFinal
            Dim dbObject As SintesesDisciplinaFinal = DB.Select().From(SintesesDisciplinaFinal.Schema).
                    Where(SintesesDisciplinaFinal.Columns.Fk_Matricula).IsEqualTo(_idMatricula).
                    And(SintesesDisciplinaFinal.Columns.Fk_Disciplina).IsEqualTo(_idDisciplina).
                    And(SintesesDisciplinaFinal.Columns.AnoLectivo).IsEqualTo(_anoLectivo).ExecuteSingle(Of SintesesDisciplinaFinal)()

            Return dbObject
        End Function

        ''' <summary>
        ''' Copies the key, identity columns and the three period texts in constructor order.
        ''' </summary>
        Public Function GetDto() As DtoSinteseFinalDisciplinaCaderneta
            Return New DtoSinteseFinalDisciplinaCaderneta(_idSinteseDisciplina, _idAluno, _idDisciplina, _idMatricula, _anoLectivo, _Sintese1Periodo, _Sintese2Periodo, _Sintese3Periodo)
        End Function

    End Class

    ''' <summary>
    ''' Single global synthesis text per domain, stored in SintesesDominiosFinal under enrolment,
    ''' domain and school year.
    ''' </summary>
    Public Class SintesesFinalDominioBll
        Private _idSinteseDominio As Integer
        Private _idAluno As Integer
        Private _idDominio As Integer
        Private _idMatricula As Integer
        Private _anoLectivo As Integer
        Private _SinteseGlobal As String

        ''' <summary>
        ''' Changes only memory, and the text is stored on the next Save.
        ''' </summary>
        Public Sub SetDescricaoSinteseGlobal(ByVal descricao As String)
            _SinteseGlobal = descricao

        End Sub

        ''' <summary>
        ''' Lookup uses enrolment, domain and year, and idAluno is only written on Save.
        ''' </summary>
        Public Sub New(ByVal idMAtricula As Integer, ByVal idAluno As Integer, ByVal idDominio As Integer, ByVal anoLectivo As Integer)
            _idAluno = idAluno
            _idMatricula = idMAtricula
            _idDominio = idDominio
            _anoLectivo = anoLectivo

            If existsInDataBase() = True Then
                Dim dbObject As SintesesDominiosFinal = getDBObject()
                _idSinteseDominio = dbObject.Pk_StinteseDominiosFinal
                ' The stored key is kept so Save updates rather than inserts.
                _SinteseGlobal = dbObject.SinteseDominiosFinal
            Else
                _idSinteseDominio = 0
                _SinteseGlobal = ""
            End If
        End Sub

        Public Sub Save()
            ' Built from the held key, so key 0 gives a new row and a stored key targets the
            ' existing one.
            Dim sinteseDominio As New SintesesDominiosFinal(_idSinteseDominio)
            sinteseDominio.Fk_Aluno = _idAluno
            sinteseDominio.Fk_Matricula = _idMatricula
            sinteseDominio.AnoLectivo = _anoLectivo
            sinteseDominio.Fk_Dominio = _idDominio
            sinteseDominio.SinteseDominiosFinal = _SinteseGlobal

            ' Saved only when dirty, and the key is read back so repeated saves hit the same row.
            If sinteseDominio.IsDirty Then
                sinteseDominio.Save()
                _idSinteseDominio = sinteseDominio.Pk_StinteseDominiosFinal
            End If
        End Sub

        ''' <summary>
        ''' Three-column existence check converted to Boolean, matching getDBObject's filter.
        ''' </summary>
        Private Function existsInDataBase() As Boolean
            Dim existeSintese As Boolean = DB.Select().From(SintesesDominiosFinal.Schema).
                                        Where(SintesesDominiosFinal.Columns.Fk_Matricula).IsEqualTo(_idMatricula).
                                        And(SintesesDominiosFinal.Columns.Fk_Dominio).IsEqualTo(_idDominio).
                                        And(SintesesDominiosFinal.Columns.AnoLectivo).IsEqualTo(_anoLectivo).ExecuteScalar(Of Boolean)()
            Return existeSintese
        End Function

        ''' <summary>
        ''' Reached only after existsInDataBase returns True.
        ''' </summary>
        Private Function getDBObject() As SintesesDominiosFinal
            Dim dbObject As SintesesDominiosFinal = DB.Select().From(SintesesDominiosFinal.Schema).
                    Where(SintesesDominiosFinal.Columns.Fk_Matricula).IsEqualTo(_idMatricula).
                    And(SintesesDominiosFinal.Columns.Fk_Dominio).IsEqualTo(_idDominio).
                    And(SintesesDominiosFinal.Columns.AnoLectivo).IsEqualTo(_anoLectivo).ExecuteSingle(Of SintesesDominiosFinal)()

            Return dbObject
        End Function

        Public Function GetDto() As DtoSinteseDominioCaderneta
            Return New DtoSinteseDominioCaderneta(_idSinteseDominio, _idAluno, _idDominio, _idMatricula, _anoLectivo, _SinteseGlobal)
        End Function
    End Class

    ''' <summary>
    ''' Synthesis settings for one class and school year, stored in ConfiguracoesSintesesCadernetum:
    ''' final and interim active flags plus three final and three interim dates, with all dates held
    ''' as strings.
    ''' </summary>
    Public Class SintesesConfigsBll
        Private _IDConfiguracaoSintese As Integer
        Private _FKTurma As Integer
        Private _AnoLectivo As Integer
        Private _Data As String
        Private _SintesesIntercalaresActivas As Boolean
        Private _SintesesFinaisActivas As Boolean
        ''' <summary>
        ''' A date string is "" when the date is absent, and otherwise the Date.ToString text in the
        ''' current culture.
        ''' </summary>
        Private _Data1PeriodoFinal As String
        Private _Data2PeriodoFinal As String
        Private _DAta3PeriodoFinal As String
        Private _Data1PeriodoIntercalar As String
        Private _Data2PeriodoIntercalar As String
        Private _DAta3PeriodoIntercalar As String

        ''' <summary>
        ''' The date setters accept any string, which is converted to a date only in Save.
        ''' </summary>
        Public Sub SetDataIntercalar1Periodo(ByVal data As String)
            _Data1PeriodoIntercalar = data
        End Sub
        Public Sub SetDataIntercalar2Periodo(ByVal data As String)
            _Data2PeriodoIntercalar = data
        End Sub
        Public Sub SetDataIntercalar3Periodo(ByVal data As String)
            _DAta3PeriodoIntercalar = data
        End Sub
        Public Sub SetDataFinal1Periodo(ByVal data As String)
            _Data1PeriodoFinal = data
        End Sub
        Public Sub SetDataFinal2Periodo(ByVal data As String)
            _Data2PeriodoFinal = data
        End Sub
        Public Sub SetDataFinal3Periodo(ByVal data As String)
            _DAta3PeriodoFinal = data
        End Sub
        ''' <summary>
        ''' The flags change memory only and are written on Save.
        ''' </summary>
        Public Sub SetEstadoFinal(ByVal estado As Boolean)
            _SintesesFinaisActivas = estado
        End Sub
        Public Sub SetEstadoIntercalar(ByVal estado As Boolean)
            _SintesesIntercalaresActivas = estado
        End Sub

        ''' <summary>
        ''' Identified by class and school year, with no reference to enrolment.
        ''' </summary>
        Public Sub New(ByVal idTurma As Integer, ByVal anoLectivo As Integer)
            _FKTurma = idTurma
            _AnoLectivo = anoLectivo

            If existsInDataBase() = True Then
                Dim dbObject As ConfiguracoesSintesesCadernetum = getDBObject()
                _IDConfiguracaoSintese = dbObject.Pk_ConfiguracoesSintesesCaderneta
                _SintesesIntercalaresActivas = dbObject.SintesesesIntercalaresActivas
                _SintesesFinaisActivas = dbObject.SintesesesFinaisActivas
                ' A stored 1900-01-01 counts as no date and becomes "", and any other date gives
                ' its ToString text. Day and month are both 01, so CDate yields the same value
                ' whichever day-month order the culture uses.
                _Data1PeriodoFinal = If(dbObject.DataFinal1 <> CDate("01-01-1900"), dbObject.DataFinal1.ToString, "")
                _Data2PeriodoFinal = If(dbObject.DataFinal2 <> CDate("01-01-1900"), dbObject.DataFinal2.ToString, "")
                _DAta3PeriodoFinal = If(dbObject.DataFinal3 <> CDate("01-01-1900"), dbObject.DataFinal3.ToString, "")
                _Data1PeriodoIntercalar = If(dbObject.DataIntercalar1 <> CDate("01-01-1900"), dbObject.DataIntercalar1.ToString, "")
                _Data2PeriodoIntercalar = If(dbObject.DataIntercalar2 <> CDate("01-01-1900"), dbObject.DataIntercalar2.ToString, "")
                _DAta3PeriodoIntercalar = If(dbObject.DataIntercalar3 <> CDate("01-01-1900"), dbObject.DataIntercalar3.ToString, "")
            Else
                ' Defaults for a class with no row: both kinds inactive, no dates, and key 0 so
                ' Save inserts.
                _IDConfiguracaoSintese = 0
                _SintesesIntercalaresActivas = False
                _SintesesFinaisActivas = False
                _Data1PeriodoFinal = ""
                _Data2PeriodoFinal = ""
                _DAta3PeriodoFinal = ""
                _Data1PeriodoIntercalar = ""
                _Data2PeriodoIntercalar = ""
                _DAta3PeriodoIntercalar = ""
            End If
        End Sub

        ''' <summary>
        ''' Checks for a row by class and year, converting the scalar result to Boolean.
        ''' </summary>
        Private Function existsInDataBase() As Boolean
            Dim existeSintese As Boolean = DB.Select().From(ConfiguracoesSintesesCadernetum.Schema).
                                        Where(ConfiguracoesSintesesCadernetum.Columns.Fk_Turma).IsEqualTo(_FKTurma).
                                        And(ConfiguracoesSintesesCadernetum.Columns.AnoLectivo).IsEqualTo(_AnoLectivo).ExecuteScalar(Of Boolean)()
            Return existeSintese
        End Function

        Private Function getDBObject() As ConfiguracoesSintesesCadernetum
            Dim dbObject As ConfiguracoesSintesesCadernetum = DB.Select().From(ConfiguracoesSintesesCadernetum.Schema).
                    Where(ConfiguracoesSintesesCadernetum.Columns.Fk_Turma).IsEqualTo(_FKTurma).
                    And(ConfiguracoesSintesesCadernetum.Columns.AnoLectivo).IsEqualTo(_AnoLectivo).ExecuteSingle(Of ConfiguracoesSintesesCadernetum)()

            Return dbObject
        End Function

        Public Sub Save()
            ' Built from the held key, so key 0 creates a new row.
            Dim sinteseConfig As New ConfiguracoesSintesesCadernetum(_IDConfiguracaoSintese)
            sinteseConfig.SintesesesFinaisActivas = _SintesesFinaisActivas
            sinteseConfig.SintesesesIntercalaresActivas = _SintesesIntercalaresActivas
            sinteseConfig.AnoLectivo = _AnoLectivo
            sinteseConfig.Fk_Turma = _FKTurma
            ' An empty string or the exact text "01-01-1900" clears the column by setting HasValue
            ' to False. Any other string goes through VB's implicit String-to-Date conversion,
            ' which reads it in the current culture and throws on text it cannot parse.
            If _Data1PeriodoFinal <> "" AndAlso _Data1PeriodoFinal <> "01-01-1900" Then
                sinteseConfig.DataFinal1 = _Data1PeriodoFinal
            Else
                sinteseConfig.DataFinal1HasValue = False
            End If
            ' The same clear-or-convert rule applies to each of the remaining five dates.
            If _Data2PeriodoFinal <> "" AndAlso _Data2PeriodoFinal <> "01-01-1900" Then
                sinteseConfig.DataFinal2 = _Data2PeriodoFinal
            Else
                sinteseConfig.DataFinal2HasValue = False
            End If
            If _DAta3PeriodoFinal <> "" AndAlso _DAta3PeriodoFinal <> "01-01-1900" Then
                sinteseConfig.DataFinal3 = _DAta3PeriodoFinal
            Else
                sinteseConfig.DataFinal3HasValue = False
            End If
            If _Data1PeriodoIntercalar <> "" AndAlso _Data1PeriodoIntercalar <> "01-01-1900" Then
                sinteseConfig.DataIntercalar1 = _Data1PeriodoIntercalar
            Else
                sinteseConfig.DataIntercalar1HasValue = False
            End If
            If _Data2PeriodoIntercalar <> "" AndAlso _Data2PeriodoIntercalar <> "01-01-1900" Then
                sinteseConfig.DataIntercalar2 = _Data2PeriodoIntercalar
            Else
                sinteseConfig.DataIntercalar2HasValue = False
            End If
            If _DAta3PeriodoIntercalar <> "" AndAlso _DAta3PeriodoIntercalar <> "01-01-1900" Then
                sinteseConfig.DataIntercalar3 = _DAta3PeriodoIntercalar
            Else
                sinteseConfig.DataIntercalar3HasValue = False
            End If
            ' Written only when something changed, and the key is read back so later saves update
            ' the same row.
            If sinteseConfig.IsDirty Then
                sinteseConfig.Save()
                _IDConfiguracaoSintese = sinteseConfig.Pk_ConfiguracoesSintesesCaderneta
            End If
        End Sub

        ''' <summary>
        ''' The arguments follow the DTO constructor order: key, class, year, _Data, interim flag,
        ''' final flag, then final dates before interim ones.
        ''' </summary>
        Public Function GetDto() As DtoConfiguracoesSintesesCaderneta
            Dim dto As DtoConfiguracoesSintesesCaderneta = New DtoConfiguracoesSintesesCaderneta(_IDConfiguracaoSintese,
                                                                                                 _FKTurma,
                                                                                                 _AnoLectivo,
                                                                                                 _Data,
                                                                                                 _SintesesIntercalaresActivas,
                                                                                                 _SintesesFinaisActivas,
                                                                                                 _Data1PeriodoFinal,
                                                                                                 _Data2PeriodoFinal,
                                                                                                 _DAta3PeriodoFinal,
                                                                                                 _Data1PeriodoIntercalar,
                                                                                                 _Data2PeriodoIntercalar,
                                                                                                 _DAta3PeriodoIntercalar)

            Return dto
        End Function
    End Class
End Namespace
