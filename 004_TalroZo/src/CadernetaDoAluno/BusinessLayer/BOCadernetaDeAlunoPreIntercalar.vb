' Builds the planned, given and attended lesson counts for one enrolment and period, in a final
' variant (PrevistasEDadasFinais) and an interim variant (PrevistasEDadasIntercalares). Each
' constructor does all of the loading. It asks AulasPrevistaEDadasIntercalaresCaderneta for two
' computed tallies, one for each summary mode, then looks for a stored row keyed by enrolment and
' period and merges the sources according to the summaries flags. Save writes the planned count
' back to that row, and the given count only when summaries are on, then keeps the row's key.
' GetDto copies the merged values out, so callers construct, optionally change properties, then
' call Save or GetDto.
Imports InovarDal.DALENSINOBASICO
Imports TalroZo.DALDTOs

Namespace CadernetaDoAluno.BusinessLayer
    ''' <summary>
    ''' Final-period counts, with stored rows in PrevistasDadasPrePriCiclo, one per enrolment and
    ''' period.
    ''' </summary>
    Public Class PrevistasEDadasFinais
        Private _idPevistasDadas As Integer
        Private _idMatricula As Integer
        Private _periodo As Integer
        Private _aulasPrevistas As Integer
        Private _aulasDadas As Integer
        Private _aulasAssistidas As Integer
        ''' <summary>
        ''' Decides the source of the counts: when True, given and attended lessons come from the
        ''' computed tallies, and Save writes the given count.
        ''' </summary>
        Private _UsaSumarios As Boolean
        ''' <summary>
        ''' Picks which computed tally applies: True takes the per-time tally from
        ''' DaAulasEFaltasAlunoFinal, False the daily-summaries tally.
        ''' </summary>
        Private _UsaSumariosPorTempo As Boolean
        Private _AnoLectivo As Integer
        ''' <summary>
        ''' Period dates for the school year, passed unchanged to both tally calls.
        ''' </summary>
        Private _ListaDatasPeriodos As List(Of Date)

        Public Property UsaSumarios As Boolean
            Get
                Return _UsaSumarios
            End Get
            Set(value As Boolean)
                _UsaSumarios = value
            End Set
        End Property
        Public Property IDPevistasDadas As Integer
            Get
                Return _idPevistasDadas
            End Get
            Set(value As Integer)
                _idPevistasDadas = value
            End Set
        End Property
        Public Property IDMatricula As Integer
            Get
                Return _idMatricula
            End Get
            Set(value As Integer)
                _idMatricula = value
            End Set
        End Property
        Public Property Periodo As Integer
            Get
                Return _periodo
            End Get
            Set(value As Integer)
                _periodo = value
            End Set
        End Property
        ''' <summary>
        ''' Exposed as Double but held in an Integer field, so an assigned value is rounded to the
        ''' nearest whole number with halves going to the even one, e.g. 2.5 stores 2 and 3.5 stores
        ''' 4.
        ''' </summary>
        Public Property AulasPrevistas As Double
            Get
                Return _aulasPrevistas
            End Get
            Set(value As Double)
                _aulasPrevistas = value
            End Set
        End Property
        Public Property AulasDadas As Integer
            Get
                Return _aulasDadas
            End Get
            Set(value As Integer)
                _aulasDadas = value
            End Set
        End Property
        Public Property AulasAssistidas As Integer
            Get
                Return _aulasAssistidas
            End Get
            Set(value As Integer)
                _aulasAssistidas = value
            End Set
        End Property
        ''' <summary>
        ''' pdasAcumuladas keeps the computed planned count even when a stored row exists, and is
        ''' also forwarded to both tally calls.
        ''' </summary>
        Public Sub New(ByVal idMatricula As Integer, ByVal periodo As Integer, usaSumarios As Boolean, ByVal lDatasPeriodosAno As List(Of Date), ByVal anoLectivo As Integer, usaSumariosPorTempo As Boolean, Optional pdasAcumuladas As Boolean = False)
            Me._idMatricula = idMatricula
            Me._periodo = periodo
            Me._ListaDatasPeriodos = lDatasPeriodosAno
            Me._UsaSumarios = usaSumarios
            Me._AnoLectivo = anoLectivo
            Me._UsaSumariosPorTempo = usaSumariosPorTempo

            Dim DaDosBll As New AulasPrevistaEDadasIntercalaresCaderneta

            ' Both tallies are fetched up front, with zeros as the second and third arguments,
            ' before knowing which branch below will read them.
            Dim dto As DTOAulasEFaltasAlunoCaderneta = DaDosBll.DaAulasEFaltasAlunoFinal(Me._idMatricula, 0, 0, Me._periodo, Me._UsaSumarios, Me._ListaDatasPeriodos, Me._AnoLectivo, pdasAcumuladas)
            Dim dtoSumariosDiarios As DTOAulasEFaltasAluno = DaDosBll.DaAulasEFaltasAlunoFinaisSumariosDiarios(Me._idMatricula, 0, 0, Me._periodo, Me._UsaSumarios, Me._ListaDatasPeriodos, Me._AnoLectivo, pdasAcumuladas)

            ' Planned starts from the computed count and is replaced by the stored value below
            ' unless pdasAcumuladas is set. When no row exists it is reset to 0 unless
            ' pdasAcumuladas is set.
            _aulasPrevistas = dto.AulasPrevistas
            ' The stored row is fetched only after ExistsInDataBase reports a match for this
            ' enrolment and period, so GetDBObject is not reached without one.
            If ExistsInDataBase() = True Then
                Dim dbOBject As PrevistasDadasPrePriCiclo = GetDBObject()
                ' Holding the stored key makes a later Save update this row instead of inserting a
                ' second one.
                _idPevistasDadas = dbOBject.Pk_PrevistasDadasPrePriCiclo
                If Not pdasAcumuladas Then
                    _aulasPrevistas = dbOBject.AulasPrevistas
                End If

                ' Worked case: with summaries on and per-time off, given and attended both come
                ' from the daily-summaries tally, and the stored given count is not read.
                If usaSumarios = True Then
                    'Utilização de sumários - Da-se prioridade ao que é automático
                    If Me._UsaSumariosPorTempo = True Then
                        _aulasDadas = dto.AulasDadas
                        _aulasAssistidas = dto.AulasAssistidas
                    Else
                        _aulasDadas = dtoSumariosDiarios.AulasDadas
                        _aulasAssistidas = dtoSumariosDiarios.AulasAssistidas
                    End If
                Else
                    ' Without summaries, the given count is the stored manual value and attended
                    ' is set to 0, whichever the per-time flag.
                    If Me._UsaSumariosPorTempo = True Then
                        _aulasDadas = dbOBject.AulasDadas
                        _aulasAssistidas = 0
                    Else
                        _aulasDadas = dbOBject.AulasDadas
                        _aulasAssistidas = 0
                    End If
                End If
            Else
                ' Key 0 marks a record with no row yet, and Save inserts one and reads back its
                ' key.
                _idPevistasDadas = 0
                If Not pdasAcumuladas Then
                    _aulasPrevistas = 0
                End If
                If usaSumarios = True Then
                    If Me._UsaSumariosPorTempo = True Then
                        _aulasDadas = dto.AulasDadas
                        _aulasAssistidas = dto.AulasAssistidas
                    Else
                        _aulasDadas = dtoSumariosDiarios.AulasDadas
                        _aulasAssistidas = dtoSumariosDiarios.AulasAssistidas
                    End If
                Else
                    ' With no stored row and no summaries, given starts at 0 while attended still
                    ' comes from the tally picked by the per-time flag.
                    _aulasDadas = 0
                    If Me._UsaSumariosPorTempo = True Then
                        _aulasAssistidas = dto.AulasAssistidas
                    Else
                        _aulasAssistidas = dtoSumariosDiarios.AulasAssistidas
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Applies the same enrolment-and-period filter as GetDBObject and converts the scalar
        ''' result to Boolean, with True meaning a matching row was found.
        ''' </summary>
        Private Function ExistsInDataBase() As Boolean
            Dim existsInDb As Boolean = DB.Select().From(PrevistasDadasPrePriCiclo.Schema).
                                        Where(PrevistasDadasPrePriCiclo.Columns.Fk_Matricula).IsEqualTo(Me._idMatricula).
                                        And(PrevistasDadasPrePriCiclo.Columns.Periodo).IsEqualTo(Me._periodo).ExecuteScalar(Of Boolean)()
            Return existsInDb
        End Function

        Public Sub Save()
            ' Built from the held id, so a record that does not exist yet is created here.
            Dim previstasDadas As New PrevistasDadasPrePriCiclo(Me._idPevistasDadas)

            previstasDadas.Fk_Matricula = Me._idMatricula
            ' The given count is copied only in summary mode; otherwise this method leaves
            ' AulasDadas on the object built from the key as it is.
            If _UsaSumarios = True Then
                previstasDadas.AulasDadas = Me._aulasDadas
            End If
            previstasDadas.Periodo = Me._periodo
            previstasDadas.AulasPrevistas = Me._aulasPrevistas
            ' The write happens only when a field differs, and the key is read back so that
            ' repeated Save calls target the same row.
            If previstasDadas.IsDirty Then
                previstasDadas.Save()
                _idPevistasDadas = previstasDadas.Pk_PrevistasDadasPrePriCiclo
            End If
        End Sub

        ''' <summary>
        ''' Returns the single row for this enrolment and period, and the constructor calls it only
        ''' after ExistsInDataBase is True.
        ''' </summary>
        Private Function GetDBObject() As PrevistasDadasPrePriCiclo
            Dim pdas As PrevistasDadasPrePriCiclo = DB.Select().From(PrevistasDadasPrePriCiclo.Schema).
                                        Where(PrevistasDadasPrePriCiclo.Columns.Fk_Matricula).IsEqualTo(Me._idMatricula).
                                        And(PrevistasDadasPrePriCiclo.Columns.Periodo).IsEqualTo(Me._periodo).ExecuteSingle(Of PrevistasDadasPrePriCiclo)()

            Return pdas
        End Function

        ''' <summary>
        ''' The argument order puts given before planned, and the planned value passed is the
        ''' Integer field.
        ''' </summary>
        Public Function GetDto() As DtoPrevistasEDadasCadernetaFinais
            Return New DtoPrevistasEDadasCadernetaFinais(Me._idPevistasDadas, Me._idMatricula, Me._periodo, Me._aulasDadas, Me._aulasPrevistas, Me._aulasAssistidas)
        End Function
    End Class
    ''' <summary>
    ''' Interim counterpart with stored rows in PrevistasDadasPrePriCicloIntercalare; it has no
    ''' accumulated option, so planned is always the stored value or 0.
    ''' </summary>
    Public Class PrevistasEDadasIntercalares
        Private _idPevistasDadas As Integer
        Private _idMatricula As Integer
        Private _periodo As Integer
        Private _aulasPrevistas As Integer
        Private _aulasDadas As Integer
        Private _aulasAssistidas As Integer
        Private _UsaSumarios As Boolean
        Private _AnoLectivo As Integer
        Private _UsaSumariosPorTempo As Boolean
        Private _ListaDatasPeriodos As List(Of Date)

        Public Property UsaSumarios As Boolean
            Get
                Return _UsaSumarios
            End Get
            Set(value As Boolean)
                _UsaSumarios = value
            End Set
        End Property
        Public Property IDPevistasDadas As Integer
            Get
                Return _idPevistasDadas
            End Get
            Set(value As Integer)
                _idPevistasDadas = value
            End Set
        End Property
        Public Property IDMatricula As Integer
            Get
                Return _idMatricula
            End Get
            Set(value As Integer)
                _idMatricula = value
            End Set
        End Property
        Public Property Periodo As Integer
            Get
                Return _periodo
            End Get
            Set(value As Integer)
                _periodo = value
            End Set
        End Property
        Public Property AulasPrevistas As Double
            Get
                Return _aulasPrevistas
            End Get
            Set(value As Double)
                _aulasPrevistas = value
            End Set
        End Property
        Public Property AulasDadas As Integer
            Get
                Return _aulasDadas
            End Get
            Set(value As Integer)
                _aulasDadas = value
            End Set
        End Property
        Public Property AulasAssistidas As Integer
            Get
                Return _aulasAssistidas
            End Get
            Set(value As Integer)
                _aulasAssistidas = value
            End Set
        End Property
        ''' <summary>
        ''' planificacaoPorTempo fills the per-time flag, choosing between the interim per-time
        ''' tally and the interim daily-summaries tally.
        ''' </summary>
        Public Sub New(ByVal idMatricula As Integer, ByVal periodo As Integer, usaSumarios As Boolean, ByVal lDatasPeriodosAno As List(Of Date), ByVal anoLectivo As Integer, planificacaoPorTempo As Boolean)
            Me._idMatricula = idMatricula
            Me._periodo = periodo
            Me._ListaDatasPeriodos = lDatasPeriodosAno
            Me._UsaSumarios = usaSumarios
            Me._AnoLectivo = anoLectivo
            Me._UsaSumariosPorTempo = planificacaoPorTempo

            Dim DaDosBll As New AulasPrevistaEDadasIntercalaresCaderneta

            Dim dto As DTOAulasEFaltasAlunoCaderneta = DaDosBll.DaAulasEFaltasAlunoIntercalar(Me._idMatricula, 0, 0, Me._periodo, Me._UsaSumarios, Me._ListaDatasPeriodos, Me._AnoLectivo)
            ' lDatasPeriodosAno is the same list reference already held in _ListaDatasPeriodos.
            Dim dtoSumariosDiarios As DTOAulasEFaltasAluno = DaDosBll.DaAulasEFaltasAlunoIntercalarSumariosDiarios(Me._idMatricula, 0, 0, Me._periodo, Me._UsaSumarios, lDatasPeriodosAno, Me._AnoLectivo)

            If ExistsInDataBase() = True Then
                Dim dbOBject As PrevistasDadasPrePriCicloIntercalare = GetDBObjectPrePri()
                _idPevistasDadas = dbOBject.Pk_PrevistasDadasPrePriCicloIntercalares
                ' Unlike the final variant, planned never takes the computed tally here, only the
                ' stored value.
                _aulasPrevistas = dbOBject.AulasPrevistas
                If usaSumarios = True Then
                    'Utilização de sumários - Da-se prioridade ao que é automático
                    If Me._UsaSumariosPorTempo = True Then
                        _aulasDadas = dto.AulasDadas
                        _aulasAssistidas = dto.AulasAssistidas
                    Else
                        _aulasDadas = dtoSumariosDiarios.AulasDadas
                        _aulasAssistidas = dtoSumariosDiarios.AulasAssistidas
                    End If
                Else
                    ' Without summaries the stored given count is kept and attended is 0.
                    _aulasDadas = dbOBject.AulasDadas
                    _aulasAssistidas = 0
                End If
            Else
                _idPevistasDadas = 0
                ' With no stored row, planned starts at 0 and key 0 makes Save insert.
                _aulasPrevistas = 0
                If usaSumarios = True Then
                    If Me._UsaSumariosPorTempo = True Then
                        _aulasDadas = dto.AulasDadas
                        _aulasAssistidas = dto.AulasAssistidas
                    Else
                        _aulasDadas = dtoSumariosDiarios.AulasDadas
                        _aulasAssistidas = dtoSumariosDiarios.AulasAssistidas
                    End If
                Else
                    ' No row and no summaries: given is 0 while attended comes from the tally
                    ' chosen by the per-time flag.
                    _aulasDadas = 0
                    If Me._UsaSumariosPorTempo = True Then
                        _aulasAssistidas = dto.AulasAssistidas
                    Else
                        _aulasAssistidas = dtoSumariosDiarios.AulasAssistidas
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Same existence check as the final variant, run against the interim table.
        ''' </summary>
        Private Function ExistsInDataBase() As Boolean
            Dim existsInDb As Boolean = DB.Select().From(PrevistasDadasPrePriCicloIntercalare.Schema).
                                        Where(PrevistasDadasPrePriCicloIntercalare.Columns.Fk_Matricula).IsEqualTo(Me._idMatricula).
                                        And(PrevistasDadasPrePriCicloIntercalare.Columns.Periodo).IsEqualTo(Me._periodo).ExecuteScalar(Of Boolean)()
            Return existsInDb
        End Function

        ''' <summary>
        ''' Same write rules as the final Save: the given count is written only in summary mode, and
        ''' the key is kept after an insert.
        ''' </summary>
        Public Sub Save()
            Dim previstasDadas As New PrevistasDadasPrePriCicloIntercalare(Me._idPevistasDadas)

            previstasDadas.Fk_Matricula = Me._idMatricula
            If _UsaSumarios = True Then
                previstasDadas.AulasDadas = Me._aulasDadas
            End If
            previstasDadas.Periodo = Me._periodo
            previstasDadas.AulasPrevistas = Me._aulasPrevistas
            If previstasDadas.IsDirty Then
                previstasDadas.Save()
                _idPevistasDadas = previstasDadas.Pk_PrevistasDadasPrePriCicloIntercalares
            End If
        End Sub

        ''' <summary>
        ''' Single interim row for this enrolment and period, read after ExistsInDataBase confirms
        ''' one.
        ''' </summary>
        Private Function GetDBObjectPrePri() As PrevistasDadasPrePriCicloIntercalare
            Dim pdas As PrevistasDadasPrePriCicloIntercalare = DB.Select().From(PrevistasDadasPrePriCicloIntercalare.Schema).
                                        Where(PrevistasDadasPrePriCicloIntercalare.Columns.Fk_Matricula).IsEqualTo(Me._idMatricula).
                                        And(PrevistasDadasPrePriCicloIntercalare.Columns.Periodo).IsEqualTo(Me._periodo).ExecuteSingle(Of PrevistasDadasPrePriCicloIntercalare)()

            Return pdas
        End Function

        ''' <summary>
        ''' Reads from PrevistasDadasIntercalare instead, matching Fk_LinhaMatricula against the
        ''' held enrolment id together with the period.
        ''' </summary>
        Private Function GetDBObjectSecTre() As PrevistasDadasIntercalare
            Dim pdas As PrevistasDadasIntercalare = DB.Select().From(PrevistasDadasIntercalare.Schema).
                                        Where(PrevistasDadasIntercalare.Columns.Fk_LinhaMatricula).IsEqualTo(Me._idMatricula).
                                        And(PrevistasDadasIntercalare.Columns.Periodo).IsEqualTo(Me._periodo).ExecuteSingle(Of PrevistasDadasIntercalare)()

            Return pdas
        End Function

        ''' <summary>
        ''' The field order matches the final DTO, with given before planned.
        ''' </summary>
        Public Function GetDto() As DtoPrevistasEDadasCadernetaIntercalares
            Return New DtoPrevistasEDadasCadernetaIntercalares(Me._idPevistasDadas, Me._idMatricula, Me._periodo, Me._aulasDadas, Me._aulasPrevistas, Me._aulasAssistidas)
        End Function
    End Class
End Namespace
