' Holds one student's enrolment line for a subject together with the marks of its three periods.
' Each period is kept in a parallel set of properties: raw mark, sub-item key, mark key,
' description, positive flag and display text. The constructor fills most of them in one call from
' flat row data. SetNota and GetNota then address a period by the number 1, 2 or 3, so callers can
' loop over periods instead of naming each property.
Imports MilaLia.Core.Adapter
Imports System.Dynamic

Namespace DALDTOs
    Public Class DTODisciplinasAlunoComNotas
        Public Property PK_Disciplina As Integer
        Public Property NomeDisciplina As String
        Public Property FK_TipoAvaliacao As Integer

        Public Property Nota1P As String
        Public Property FK_Alinea1P As Integer
        Public Property Nota2P As String
        Public Property FK_Alinea2P As Integer
        Public Property Nota3P As String
        Public Property FK_Alinea3P As Integer
        Public Property PK_LinhaMatriculaNota As Integer

        Public Property PK_LinhaMatricula As Integer
        Public Property FK_SituacaoLinhaMatricula As Integer
        Public Property Descricao_SituacaoLinhaMatricula As String
        Public Property AdicaoCurricular As Boolean
        Public Property NEE As Boolean
        Public Property FK_Ano As Integer
        Public Property PIEF As Boolean
        Public Property CurriculoAlternativo As Boolean
        Public Property CEI As Boolean

        ''' <summary>
        ''' The constructor takes no parameters for these mark keys, so they stay 0 until a caller
        ''' assigns them through the property; SetNota does not touch them either.
        ''' </summary>
        Public Property FK_Nota1P As Integer
        Public Property FK_Nota2P As Integer
        Public Property FK_Nota3P As Integer

        Public Property Nota1PDescricao As String
        Public Property Nota2PDescricao As String
        Public Property Nota3PDescricao As String

        Public Property Nota1PPositiva As Boolean
        Public Property Nota2PPositiva As Boolean
        Public Property Nota3PPositiva As Boolean

        ''' <summary>
        ''' Neither the constructor nor SetNota fills these display texts, so they stay Nothing
        ''' unless set through the property.
        ''' </summary>
        Public Property Nota1PFantasia As String
        Public Property Nota2PFantasia As String
        Public Property Nota3PFantasia As String

        ''' <summary>
        ''' Starts False on every new instance, and no member of this class changes it.
        ''' </summary>
        Public Property Recalculada As Boolean = False
        Public Property Grau As Integer

        ''' <summary>
        ''' Copies each argument into its property. grau is optional and defaults to 0, so a caller
        ''' that passes only the first 25 arguments gets Grau = 0. The period mark keys, the display
        ''' texts and Recalculada are not parameters and keep their defaults.
        ''' </summary>
        Public Sub New(ByVal pkDisciplina As Integer,
                       ByVal nomeDisciplina As String,
                       ByVal fkTipoAvaliacao As Integer,
                       ByVal nota1P As String,
                       ByVal fkAlinea1P As Integer,
                       ByVal nota2P As String,
                       ByVal fkAlinea2P As Integer,
                       ByVal nota3P As String,
                       ByVal fkAlinea3P As Integer,
                       ByVal pkLinhaMatriculaNota As Integer,
                       ByVal pkLinhaMatricula As Integer,
                       ByVal fkSituacaoLinhaMatricula As Integer,
                       ByVal DescricaoSituacaoLinhaMatricula As String,
                       ByVal adicaoCurricular As Boolean,
                       ByVal nee As Boolean,
                       ByVal fkAno As Integer,
                       ByVal pief As Boolean,
                       ByVal curriculoalternativo As Boolean,
                       ByVal cei As Boolean,
                       ByVal nota1pDescricao As String,
                       ByVal nota2pDescricao As String,
                       ByVal nota3pDescricao As String,
                       ByVal nota1pPositiva As Boolean,
                       ByVal nota2pPositiva As Boolean,
                       ByVal nota3pPositiva As Boolean,
                       Optional grau As Integer = 0)
            Me.PK_Disciplina = pkDisciplina
            Me.NomeDisciplina = nomeDisciplina
            Me.FK_TipoAvaliacao = fkTipoAvaliacao

            Me.Nota1P = nota1P
            Me.FK_Alinea1P = fkAlinea1P

            Me.Nota2P = nota2P
            Me.FK_Alinea2P = fkAlinea2P

            Me.Nota3P = nota3P
            Me.FK_Alinea3P = fkAlinea3P
            Me.PK_LinhaMatriculaNota = pkLinhaMatriculaNota

            Me.PK_LinhaMatricula = pkLinhaMatricula
            Me.FK_SituacaoLinhaMatricula = fkSituacaoLinhaMatricula
            Me.Descricao_SituacaoLinhaMatricula = DescricaoSituacaoLinhaMatricula
            Me.AdicaoCurricular = adicaoCurricular
            Me.NEE = nee
            Me.FK_Ano = fkAno
            Me.PIEF = pief
            Me.CurriculoAlternativo = curriculoalternativo
            Me.CEI = cei
            Me.Nota1PDescricao = nota1pDescricao
            Me.Nota2PDescricao = nota2pDescricao
            Me.Nota3PDescricao = nota3pDescricao
            Me.Nota1PPositiva = nota1pPositiva
            Me.Nota2PPositiva = nota2pPositiva
            Me.Nota3PPositiva = nota3pPositiva

            Me.Grau = grau

        End Sub

        ''' <summary>
        ''' Overwrites the mark, description and positive flag of one period together, keeping the
        ''' three in step, and leaves that period's sub-item and mark keys unchanged. A periodo
        ''' outside 1 to 3 matches no case, so the call changes nothing and raises no error.
        ''' Example: SetNota(2, "4", d, True) sets Nota2P to "4", Nota2PDescricao to d and
        ''' Nota2PPositiva to True, after which GetNota(2) returns "4".
        ''' </summary>
        Public Sub SetNota(periodo As Integer, nota As String, notaDescricao As String, notaPositiva As Boolean)
            Select Case periodo
                Case 1
                    Me.Nota1P = nota
                    Me.Nota1PDescricao = notaDescricao
                    Me.Nota1PPositiva = notaPositiva
                Case 2
                    Me.Nota2P = nota
                    Me.Nota2PDescricao = notaDescricao
                    Me.Nota2PPositiva = notaPositiva
                Case 3
                    Me.Nota3P = nota
                    Me.Nota3PDescricao = notaDescricao
                    Me.Nota3PPositiva = notaPositiva
            End Select
        End Sub

        ''' <summary>
        ''' Reads back the raw mark for period 1, 2 or 3. Any other number returns String.Empty
        ''' rather than Nothing, so a caller cannot tell an unknown period from a mark stored as an
        ''' empty string. A period whose mark holds Nothing returns Nothing.
        ''' </summary>
        Public Function GetNota(periodo As Integer) As String
            Select Case periodo
                Case 1
                    Return Me.Nota1P
                Case 2
                    Return Me.Nota2P
                Case 3
                    Return Me.Nota3P
                Case Else
                    Return String.Empty
            End Select
        End Function


    End Class
End Namespace
