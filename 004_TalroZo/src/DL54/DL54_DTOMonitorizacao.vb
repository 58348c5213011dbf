' Flattens a student's process into one monitoring row. The constructor copies the ids, name,
' class data, plan flags and state as given. It then turns the set of measure category ids into
' three booleans and a comma-joined label. Only the Universais, Seletivas and Adicionais ids are
' checked, and any other id in the set is ignored.
Namespace DL54
    Public Class DL54_DTOMonitorizacao
        Public Property DadosTurma As DL54_Turma
        Public Property IdProcesso As Integer
        Public Property IdAluno As Integer
        Public Property Processo As Integer
        Public Property Nome As String = ""
        Public Property MedidasUniversais As Boolean
        Public Property MedidasSeletivas As Boolean
        Public Property MedidasAdicionais As Boolean
        Public Property DescricaoTiposMedidas As String = ""
        ''' <summary>
        ''' Necessidades Sociais Especificas - Plano de Saude
        ''' </summary>
        Public Property NSE As Boolean 'Necessidades Sociais Especificas
        Public Property PIT As Boolean
        Public Property PEI As Boolean
        Public Property RedutorTurma As Boolean
        Public Property Estado As String
        ''' <summary>
        ''' tiposMedidas must not be Nothing, because Contains is called on it with no check first.
        ''' </summary>
        Sub New(idProcesso As Integer, idAluno As Integer, processo As Integer, nome As String, dadosTurma As DL54_Turma, tiposMedidas As HashSet(Of Integer), ByVal nse As Boolean, pit As Boolean, pei As Boolean, estado As String)
            Me.IdProcesso = idProcesso
            Me.IdAluno = idAluno
            Me.Processo = processo
            Me.Nome = nome
            Me.DadosTurma = dadosTurma
            Me.NSE = nse
            Me.PIT = pit
            Me.PEI = pei

            Me.Estado = estado


            ' Categories are tested in the fixed order Universais, Seletivas, Adicionais, so the
            ' label keeps that order whatever the set holds. For example, a set with the
            ' Adicionais and Universais ids gives the Universais plural description, a comma, then
            ' the Adicionais one.
            Dim listaTiposMEdidas As New List(Of String)
            If tiposMedidas.Contains(DL54_Medida_Categoria.Universais.Id) Then
                Me.MedidasUniversais = True
                listaTiposMEdidas.Add(DL54_Medida_Categoria.Universais.DescricaoPlural)
            End If

            If tiposMedidas.Contains(DL54_Medida_Categoria.Seletivas.Id) Then
                Me.MedidasSeletivas = True
                listaTiposMEdidas.Add(DL54_Medida_Categoria.Seletivas.DescricaoPlural)
            End If

            If tiposMedidas.Contains(DL54_Medida_Categoria.Adicionais.Id) Then
                Me.MedidasAdicionais = True
                listaTiposMEdidas.Add(DL54_Medida_Categoria.Adicionais.DescricaoPlural)
            End If

            ' The separator is a comma with no space. An empty set, or one with only other ids,
            ' leaves all three flags False and the label an empty string.
            Me.DescricaoTiposMedidas = String.Join(",", listaTiposMEdidas.ToArray())

        End Sub

    End Class
End Namespace
