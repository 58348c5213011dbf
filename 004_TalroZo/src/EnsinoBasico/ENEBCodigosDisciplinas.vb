' Describes the table layout for discipline code rows. The constructor stores a school year and an
' Acores flag, and GetStructure builds an empty typed DataTable. The Columns structure repeats the
' column names as constants so callers can address cells without literal strings.
Namespace EnsinoBasico
    Public Class ENEBCodigosDisciplinas

#Region "Fields"

        Friend _SchoolYear As Integer
        ''' <summary>
        ''' Exposed read-only through IndexToSplitRows; nothing in this class assigns it, so it
        ''' stays 0 unless code in the same assembly sets it.
        ''' </summary>
        Friend _IndexToSplitRows As Integer
        Friend _SchoolAcores As Boolean
#End Region

#Region "Constructor"

        Public Sub New(schoolYear As Integer, schoolAcores As Boolean)
            _SchoolYear = schoolYear
            _SchoolAcores = schoolAcores
        End Sub

#End Region

#Region "Public Properties"

        Public ReadOnly Property IndexToSplitRows As Integer
            Get
                Return _IndexToSplitRows
            End Get
        End Property

#End Region

#Region "Internal Methods"

        ''' <summary>
        ''' Each call builds a new table with no rows. Its column names must match the constants in
        ''' Columns, so renaming a column means changing both places.
        ''' </summary>
        Friend Function GetStructure() As DataTable
            Dim dt As New DataTable
            dt.Columns.Add("ID", GetType(Integer))
            dt.Columns.Add("Codigo", GetType(String))
            dt.Columns.Add("FK_Disciplina", GetType(Integer))
            dt.Columns.Add("FK_GrupoOpcaoDisciplinar", GetType(Integer))
            dt.Columns.Add("Ordem", GetType(Integer))
            dt.Columns.Add("NomeOferta", GetType(String))  'Somente para envio do 3C

            dt.AcceptChanges()

            Return dt
        End Function


#End Region

#Region "Public Structs"


        Public Structure Columns
            Public Const ID As String = "ID"
            Public Const Codigo As String = "Codigo"
            Public Const FK_Disciplina As String = "FK_Disciplina"
            Public Const FK_GrupoOpcaoDisciplinar As String = "FK_GrupoOpcaoDisciplinar"
            Public Const Ordem As String = "Ordem"
            Public Const NomeOferta As String = "NomeOferta"
        End Structure

#End Region

    End Class
End Namespace
